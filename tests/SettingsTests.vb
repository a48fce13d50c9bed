''' <summary>
''' The store of settings and templates in XML, merges at start, the authentication settings, the accounts and
''' the choice of blogs.
''' </summary>
Public Class SettingsTests
    Inherits TestBase

    <Test>
    Public Sub StoreKeepsPasswordsEncryptedAndTemplatesWithLfLineEnds()
        ' There is no main window here. The store path is set directly before the writer and
        ' reader are called.
        frmBlogMain.DirName = AppDir & "B_SNS\"
        Dim d As XMLDatablg = Setting("設定A", {0, 0, "blog1", "me", "秘密pw"})

        Assert.That(XMLData.XMLWriter({d}), Iz.True)
        Assert.That(XMLData.TempWriter({New XMLTemplate With {.ServiceName = "blog", .SettingName = "T", .Tempcontent = "a" & vbCrLf & "b"}}), Iz.True)

        ' The password must not appear in the file. The object passed to the writer still holds it
        ' in plain text, and reading back returns it again.
        Assert.That(File.ReadAllText(frmBlogMain.DirName & "BlogSettings.xml"), Does.Contain("blog1").And.Not.Contain("秘密pw"))
        Assert.That(d.BlgPerData(0).Password(0), Iz.EqualTo("秘密pw"))
        Dim back As XMLDatablg() = XMLData.XMLReader("")
        Assert.That(back(0).SettingName & back(0).BlgPerData(0).Password(0), Iz.EqualTo("設定A秘密pw"))
        ' A template saved with CRLF reads back with LF only.
        Assert.That(XMLData.TempReader("")(0).Tempcontent, Iz.EqualTo("a" & vbLf & "b"))
        ' A path to a missing file makes each reader return Nothing, not an empty array.
        Assert.That(XMLData.XMLReader(AppDir & "none.xml"), Iz.Null)
        Assert.That(XMLData.TempReader(AppDir & "none.xml"), Iz.Null)
    End Sub

    <Test>
    Public Sub AccountNameListChoosesByPcUserRightAndIniSettingName()
        frmBlogMain.DirName = AppDir & "B_SNS\"
        ' The store holds three settings in this order: one marked Right with a foreign computer
        ' name, one unmarked, and one marked Right with whatever computer name Setting gives it.
        Dim other As XMLDatablg = Setting("他PC")
        other.Right = True
        other.CompName = "OTHER-PC"
        Dim mine As XMLDatablg = Setting("自分")
        mine.Right = True
        WriteStore(frmBlogMain.DirName, {other, Setting("共有"), mine})

        ' With no SettingName in the INI, the choice falls on 共有, and 他PC is passed over even
        ' though it comes first.
        cCommon.GetAccountNameList()
        Assert.That(frmBlogMain.m_SettingName.SettingName, Iz.EqualTo("共有"))

        frmBlogMain.PutIni("blog", "SettingName", "自分", Ini)
        ' An INI name that matches a usable setting wins.
        cCommon.GetAccountNameList()
        Assert.That(frmBlogMain.m_SettingName.SettingName, Iz.EqualTo("自分"))

        frmBlogMain.PutIni("blog", "SettingName", "他PC", Ini)
        ' An INI name that belongs to another computer's restricted setting is not honoured, and
        ' the choice falls back to 共有.
        cCommon.GetAccountNameList()
        Assert.That(frmBlogMain.m_SettingName.SettingName, Iz.EqualTo("共有"))
    End Sub

    ''' <summary>Starts the program with dir as the current directory, a candidate folder of the merge.</summary>
    Private Sub StartIn(dir As String)
        ' The directory is restored in Finally so that a failed start cannot leave later tests
        ' running in the candidate folder.
        Dim old As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = dir
        Try
            OpenMain()
        Finally
            Environment.CurrentDirectory = old
        End Try
    End Sub

    <Test>
    Public Sub MergeAtStartRenamesClashingNamesAndRemovesTheCandidate()
        Dim candidate As String = Path.Combine(Path.GetTempPath(), "braravik-merge") & "\"
        ' Both stores hold a setting 設定A and a template T1, so both names clash and the
        ' candidate's entries must be renamed.
        WriteStore(AppDir & "B_SNS\", {Setting("設定A")}, {"T1", "x"})
        WriteStore(candidate & "B_SNS\", {Setting("設定A")}, {"T1", "y"})

        StartIn(candidate)

        ' Clashing entries from the candidate get コピー(1) added to their names, go after the
        ' existing ones and keep their own content (y).
        Assert.That(XMLData.XMLReader("").Select(Function(d) d.SettingName), Iz.EqualTo({"設定A", "設定Aコピー(1)"}))
        Assert.That(XMLData.TempReader("").Select(Function(t) t.SettingName & t.Tempcontent), Iz.EqualTo({"T1x", "T1コピー(1)y"}))
        ' After the merge the candidate's B_SNS folder is removed, and the rename is written to a
        ' Shift JIS log ending in _blog.log in the program's store.
        Assert.That(Directory.Exists(candidate & "B_SNS"), Iz.False)
        Dim log As String = Directory.GetFiles(AppDir & "B_SNS", "*_blog.log").Single()
        Assert.That(File.ReadAllText(log, ShiftJis), Does.Contain("設定A → 設定Aコピー(1)"))
    End Sub

    <Test>
    Public Sub MergeAtStartMovesFilesAndRemovesTheCandidateFolder()
        Dim candidate As String = Path.Combine(Path.GetTempPath(), "braravik-merge") & "\"
        ' Only the candidate has entries here, so its setting and its template must become the
        ' single entries of the store.
        WriteStore(candidate & "B_SNS\", {Setting("設定A")}, {"T1", "y"})

        StartIn(candidate)

        Assert.That(XMLData.XMLReader("").Single().SettingName, Iz.EqualTo("設定A"))
        Assert.That(XMLData.TempReader("").Single().SettingName, Iz.EqualTo("T1"))
        Assert.That(Directory.Exists(candidate & "B_SNS"), Iz.False)
    End Sub

    <Test>
    Public Sub ImportMergesAChosenSettingsOrTemplateFile()
        Dim other As String = Path.Combine(Path.GetTempPath(), "braravik-import") & "\"
        WriteStore(other, {Setting("設定B")}, {"T2", "y"})
        WriteStore(AppDir & "B_SNS\", {Setting("設定A")})
        OpenMain()

        ' The chosen file decides what is merged through the same button: BlogSettings.xml adds
        ' settings, and snsTemplate.xml adds templates.
        ChooseFile(other.TrimEnd("\"c) & "/BlogSettings.xml")
        Main.btnSecret.PerformClick()
        ChooseFile(other.TrimEnd("\"c) & "/snsTemplate.xml")
        Main.btnSecret.PerformClick()

        Assert.That(XMLData.XMLReader("").Select(Function(d) d.SettingName), Iz.EqualTo({"設定A", "設定B"}))
        Assert.That(XMLData.TempReader("").Single().SettingName, Iz.EqualTo("T2"))
        ' Unlike the merge at start, import leaves the chosen files in place.
        Assert.That(File.Exists(other & "BlogSettings.xml") And File.Exists(other & "snsTemplate.xml"), Iz.True)
    End Sub

    <Test>
    Public Sub SettingsDialogCreatesChoosesAndDeletesASetting()
        OpenMain()
        WhenShown(Of frmBlogSettings)(Sub(f)
                                          WhenShown(Of frmEditBox)(Sub(e)
                                                                       e.txtInput.Text = "新設定"
                                                                       e.btnOK.PerformClick()
                                                                   End Sub)
                                          ' The Right box is ticked before New, so the new setting
                                          ' is created restricted to this computer.
                                          f.chkRight.Checked = True
                                          f.btnNew.PerformClick()
                                          f.btnOK.PerformClick()
                                      End Sub)
        Main.btnNinshoSettings.PerformClick()

        ' OK makes the new setting current, shows it in the label and writes its name to the INI
        ' as SettingName.
        Assert.That(frmBlogMain.m_SettingName.SettingName, Iz.EqualTo("新設定"))
        Assert.That(frmBlogMain.m_SettingName.Right And frmBlogMain.m_SettingName.CompName = Environment.MachineName, Iz.True)
        Assert.That(Main.lblSettingName.Text, Does.EndWith("新設定"))
        Assert.That(frmBlogMain.GetIni("blog", "SettingName", "", Ini), Iz.EqualTo("新設定"))

        WhenShown(Of frmBlogSettings)(Sub(f)
                                          ' Deleting the only setting and closing leaves no
                                          ' current setting, an empty store and a label ending in
                                          ' なし.
                                          f.btnDelete.PerformClick()
                                          f.btnClose.PerformClick()
                                      End Sub)
        Main.btnNinshoSettings.PerformClick()

        Assert.That(frmBlogMain.m_SettingName, Iz.Null)
        Assert.That(XMLData.XMLReader(""), Iz.Empty)
        Assert.That(Main.lblSettingName.Text, Does.EndWith("なし"))
    End Sub

    <Test>
    Public Sub AccountDialogSavesEachServiceAndSlot()
        WriteStore(AppDir & "B_SNS\", {Setting("設定A")})
        OpenMain()
        WhenShown(Of frmBlogSettings)(Sub(f)
                                          WhenShown(Of frmBlogSetting)(Sub(s)
                                                                           s.cmbServ.SelectedItem = "JUGEM"
                                                                           ' The details are typed while slot index 2 is
                                                                           ' selected, and slot 0 is selected before Save. The
                                                                           ' test still expects them in slot 2 of the JUGEM
                                                                           ' entry (index 4), so switching slots must keep what
                                                                           ' was typed for the earlier slot.
                                                                           s.cmbSlot.SelectedIndex = 2
                                                                           s.txtId.Text = "myjugem"
                                                                           s.txtUser.Text = "me"
                                                                           s.txtPass.Text = "pw"
                                                                           s.cmbSlot.SelectedIndex = 0
                                                                           s.btnSave.PerformClick()
                                                                           s.Close()
                                                                       End Sub)
                                          f.btnEdit.PerformClick()
                                          f.btnOK.PerformClick()
                                      End Sub)
        Main.btnNinshoSettings.PerformClick()

        Dim jugem As XMLDatablg.BlgData = XMLData.XMLReader("").Single().BlgPerData(4)
        Assert.That({jugem.Id(2), jugem.UserName(2), jugem.Password(2)}, Iz.EqualTo({"myjugem", "me", "pw"}))
        ' The current setting in memory must be updated as well, not just the file.
        Assert.That(frmBlogMain.m_SettingName.BlgPerData(4).Id(2), Iz.EqualTo("myjugem"))
        Assert.That(Messages, Has.Some.StartsWith("保存完了"))
    End Sub

    <Test>
    Public Sub ChoosingBlogsListsCompleteAccountsOfEnabledServicesAndSavesTheChoice()
        ' The service list points at port 1 and marks service 1 as disabled, so DTIブログ has no
        ' entry in BlogItems.
        WriteServices(1, disabled:=1)
        ' Account a is complete, b lacks a password, c belongs to the disabled service and d sits
        ' in JUGEM slot index 2. Only a and d are listed, d as JUGEM -3.
        WriteStore(AppDir & "B_SNS\", {Setting("設定A", {0, 0, "a", "me", "pw"}, {0, 1, "b", "me", ""}, {1, 0, "c", "me", "pw"}, {4, 2, "d", "me", "pw"})})
        OpenMain()
        Assert.That(frmBlogMain.BlogItems("DTIブログ"), Iz.Null)
        Assert.That(frmBlogMain.BlogItems("FC2ブログ"), Iz.EqualTo("http://127.0.0.1:1/xmlrpc"))

        Dim listed As String() = Nothing
        WhenShown(Of frmBlogSentaku)(Sub(f)
                                         listed = f.clbBlogItem.Items.Cast(Of String).ToArray()
                                         ' Item 1 is JUGEM -3, and saving writes only the ticked
                                         ' names to ChooseBlog.
                                         f.clbBlogItem.SetItemChecked(1, True)
                                         f.btnSave.PerformClick()
                                     End Sub)
        Main.btnChoose.PerformClick()
        Assert.That(listed, Iz.EqualTo({"FC2ブログ -1", "JUGEM -3"}))
        Assert.That(frmBlogMain.GetIni("blog", "ChooseBlog", "", Ini), Iz.EqualTo("JUGEM -3"))

        Dim ticked As String() = Nothing
        WhenShown(Of frmBlogSentaku)(Sub(f)
                                         ticked = f.clbBlogItem.CheckedItems.Cast(Of String).ToArray()
                                         ' The second dialog opens with the saved choice ticked,
                                         ' and after all-clear nothing is ticked. The combined
                                         ' array therefore holds only that one name.
                                         f.btnAllClear.PerformClick()
                                         ticked = ticked.Concat(f.clbBlogItem.CheckedItems.Cast(Of String)).ToArray()
                                         f.Close()
                                     End Sub)
        Main.btnChoose.PerformClick()
        Assert.That(ticked, Iz.EqualTo({"JUGEM -3"}))

        ' Without a current setting, the choose button records a message starting with 認証設定がありません
        ' instead of listing blogs.
        frmBlogMain.m_SettingName = Nothing
        Main.btnChoose.PerformClick()
        Assert.That(Messages.Last(), Does.StartWith("認証設定がありません"))
    End Sub

End Class
