''' <summary>
''' The start, with and without a property file; the INI functions.
''' </summary>
Public Class StartTests
    Inherits TestBase

    <Test, Category("PropertyFile")>
    Public Sub StartWithPropertyFileReadsAndDeletesIt()
        ' The property file path is the program's command line with the surrounding quotes
        ' removed. Names and values alternate line by line and are written in Shift JIS.
        Dim propFile As String = Command().Trim(""""c)
        File.WriteAllText(propFile, "物件名" & vbCrLf & "青葉荘" & vbCrLf & "URL" & vbCrLf & "http://example.com/1" & vbCrLf, ShiftJis)
        ' The store folder is removed first, so the start must create it again.
        Directory.Delete(AppDir & "B_SNS", True)

        OpenMain()

        ' Starting consumes the property file: it is deleted once read, and its names fill the
        ' item list in file order.
        Assert.That(File.Exists(propFile), Iz.False)
        Assert.That(Main.lstBukken.Items.Cast(Of String), Iz.EqualTo({"物件名", "URL"}))
        Assert.That(Directory.Exists(AppDir & "B_SNS"), Iz.True)
        Assert.That(frmBlogMain.DirName, Iz.EqualTo(AppDir & "B_SNS\"))
        Assert.That(Main.cmbTemp.Visible And Main.btnTempSettings.Enabled And Main.lstBukken.Visible, Iz.True)
    End Sub

    <Test>
    Public Sub StartWithoutPropertyFileTurnsTemplatesOff()
        OpenMain()

        Assert.That(Main.lblAttention.Text, Does.Contain("テンプレートが使用できません"))
        Assert.That(Main.cmbTemp.Visible Or Main.btnTempSettings.Enabled Or Main.lstBukken.Visible Or Main.btnBukken.Visible, Iz.False)
        Assert.That(frmBlogMain.DirName, Iz.EqualTo(AppDir & "B_SNS\"))
    End Sub

    <Test>
    Public Sub StartTellsOfAMissingServiceListOrSettingsFolder()
        Directory.Delete(AppDir & "B_SNS", True)
        ' The service list is moved aside, not deleted. Both it and the handler are put back in
        ' Finally so that later tests are unaffected.
        File.Move(AppDir & "blogStatus.xml", AppDir & "blogStatus.xml.bak")
        Dim errors As New List(Of Exception)
        Dim record As Threading.ThreadExceptionEventHandler = Sub(s, e) errors.Add(e.Exception)
        AddHandler Application.ThreadException, record
        Try
            OpenMain()
        Finally
            RemoveHandler Application.ThreadException, record
            File.Move(AppDir & "blogStatus.xml.bak", AppDir & "blogStatus.xml")
        End Try

        ' Only the message texts are compared: first the missing service list, then the missing
        ' settings folder.
        Assert.That(Messages.Select(Function(m) m.Split(vbTab(0))(1)), Iz.EqualTo({"設定ファイルがありません！", "設定ディレクトリがありません。一度＠dreamから起動してください。"}))
        Assert.That(Main.IsDisposed Or Not Main.Visible, Iz.True)
        ' After the messages the window must close without any exception reaching the thread
        ' exception event.
        Assert.That(errors, Iz.Empty, "closing after the messages raised no exception")
    End Sub

    <Test>
    Public Sub IniWritesAndReadsBackWithDefaultForMissingKey()
        Dim path As String = AppDir & "B_SNS\test.ini"
        frmBlogMain.PutIni("blog", "SettingName", "設定A", path)
        frmBlogMain.PutIni("blog", "FormTop", "30", path)
        ' Writing a key again overwrites it, and writing Nothing removes it, so reading FormLeft
        ' returns the default 99.
        frmBlogMain.PutIni("blog", "SettingName", "設定B", path)
        frmBlogMain.PutIni("blog", "FormLeft", "10", path)
        frmBlogMain.PutIni("blog", "FormLeft", Nothing, path)

        Assert.That(frmBlogMain.GetIni("blog", "SettingName", "", path), Iz.EqualTo("設定B"))
        Assert.That(frmBlogMain.GetIni("blog", "FormTop", "", path), Iz.EqualTo("30"))
        Assert.That(frmBlogMain.GetIni("blog", "FormLeft", "99", path), Iz.EqualTo("99"))
        ' A section that was never written also yields the default.
        Assert.That(frmBlogMain.GetIni("other", "FormTop", "1", path), Iz.EqualTo("1"))
    End Sub

End Class
