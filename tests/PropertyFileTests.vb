''' <summary>
''' What needs the start with a property file: property items, templates on the main window, and the
''' template settings.
''' </summary>
<Category("PropertyFile")>
Public Class PropertyFileTests
    Inherits TestBase

    <Test>
    Public Sub PropertyItemsAreInsertedAtTheCaret()
        Dim pic As String = Picture("room.png")
        ' WriteProperties takes name and value pairs. The 画像 value is the path of a real picture,
        ' so inserting that item can record it.
        WriteProperties("物件名", "青葉荘", "URL", "http://example.com/1", "画像", pic)
        OpenMain()

        Main.lstBukken.SelectedItem = "URL"
        ' Each insertion goes in at the caret and leaves the caret after the inserted text. The
        ' URL item becomes an anchor whose href and text are both the value, and 物件名 then follows
        ' it as plain text.
        Main.btnBukken.PerformClick()
        Main.lstBukken.SelectedItem = "物件名"
        Main.btnBukken.PerformClick()
        Assert.That(Main.txtHonbun.Text, Iz.EqualTo("<a href=""http://example.com/1"">http://example.com/1</a>青葉荘"))
        ' Text items leave the picture list alone. Only inserting 画像 fills picFilePath, with an
        ' array that holds just that path.
        Assert.That(frmBlogMain.picFilePath, Iz.Null)

        Main.lstBukken.SelectedItem = "画像"
        Main.btnBukken.PerformClick()
        Assert.That(frmBlogMain.picFilePath, Iz.EqualTo({pic}))

        ' With nothing selected in the list, the click inserts nothing and records one message
        ' whose caption starts with 固定キー未選択.
        Main.lstBukken.SelectedIndex = -1
        Main.btnBukken.PerformClick()
        Assert.That(Messages.Single(), Does.StartWith("固定キー未選択"))
    End Sub

    <Test>
    Public Sub ChosenTemplateFillsTheBodyWithPropertyValues()
        Dim pic As String = Picture("room.png")
        WriteProperties("物件名", "青葉荘", "画像", pic)
        ' Templates are stored with LF line ends and [[ %name% ]] placeholders. At start the first
        ' template, T1, fills the body, so its LF becomes CRLF and both placeholders take the
        ' property values.
        WriteStore(AppDir & "B_SNS\", Nothing, {"T1", "[[ %物件名% ]]です" & vbLf & "<img src=""[[ %画像% ]]"">"}, {"T2", "二つ目 [[ %物件名% ]]"})
        OpenMain()

        Assert.That(Main.txtHonbun.Text, Iz.EqualTo("青葉荘です" & vbCrLf & "<img src=""" & pic & """>"))
        ' T1 uses the 画像 placeholder, so filling it also records the picture path.
        Assert.That(frmBlogMain.picFilePath, Iz.EqualTo({pic}))
        ' Choosing T2 replaces the whole body instead of appending to it, so only the second
        ' template's text remains.
        Main.cmbTemp.SelectedItem = "T2"
        Assert.That(Main.txtHonbun.Text, Iz.EqualTo("二つ目 青葉荘"))
    End Sub

    <Test>
    Public Sub TemplateSettingsCreateCopyAndRenameRefusingNamesInUse()
        WriteProperties("物件名", "青葉荘")
        WriteStore(AppDir & "B_SNS\", Nothing, {"T1", "x"})
        OpenMain()
        Dim refused As Boolean
        ' The handlers are nested because each edit box opens from inside the template dialog.
        ' Each handler must be set before the button that opens its box.
        WhenShown(Of frmTemplate)(Sub(t)
                                      WhenShown(Of frmEditBox)(Sub(e)
                                                                   e.txtInput.Text = "T1"
                                                                   e.btnOK.PerformClick()
                                                                   ' T1 is already in use, so after OK the box must
                                                                   ' still be showing with its warning visible. The
                                                                   ' test then answers T2, which is accepted as the new
                                                                   ' template.
                                                                   refused = e.Visible And e.lblWarning.Visible
                                                                   e.txtInput.Text = "T2"
                                                                   e.btnOK.PerformClick()
                                                               End Sub)
                                      t.btnNew.PerformClick()
                                      WhenShown(Of frmEditBox)(Sub(e)
                                                                   e.txtInput.Text = "T3"
                                                                   e.btnOK.PerformClick()
                                                               End Sub)
                                      ' Copying makes T3 from the selected template, and the
                                      ' rename that follows turns T3 into T4. The store therefore
                                      ' ends with T1, T2, T4 in that order, and the main combo box
                                      ' lists the same names.
                                      t.btnSetCopy.PerformClick()
                                      WhenShown(Of frmEditBox)(Sub(e)
                                                                   e.txtInput.Text = "T4"
                                                                   e.btnOK.PerformClick()
                                                               End Sub)
                                      t.btnSetChange.PerformClick()
                                      t.Close()
                                  End Sub)
        Main.btnTempSettings.PerformClick()

        Assert.That(refused, Iz.True)
        Assert.That(XMLData.TempReader("").Select(Function(t) t.SettingName), Iz.EqualTo({"T1", "T2", "T4"}))
        Assert.That(Main.cmbTemp.Items.Cast(Of String), Iz.EqualTo({"T1", "T2", "T4"}))
    End Sub

    <Test>
    Public Sub TemplateSettingsMoveDeleteSaveInsertAndPreview()
        WriteProperties("物件名", "青葉荘", "URL", "http://example.com/1")
        WriteStore(AppDir & "B_SNS\", Nothing, {"T1", "a"}, {"T2", "b"}, {"T3", "c"})
        OpenMain()
        Dim body As String = Nothing
        Dim html As String = Nothing
        WhenShown(Of frmTemplate)(Sub(t)
                                      ' Order trace: moving T3 up gives T1, T3, T2. Moving T1 down
                                      ' gives T3, T1, T2. Deleting T2 leaves T3, T1, which is the
                                      ' order the store must hold.
                                      t.lstTemplateName.SelectedItem = "T3"
                                      t.btnUp.PerformClick()
                                      t.lstTemplateName.SelectedItem = "T1"
                                      t.btnDown.PerformClick()
                                      t.lstTemplateName.SelectedItem = "T2"
                                      t.btnDel.PerformClick()
                                      t.lstTemplateName.SelectedItem = "T1"
                                      t.txtHonbun.Text = "新[[ %物件名% ]]"
                                      ' Save stores the new T1 body with its placeholder still in
                                      ' it. The preview fills the placeholder, so test.html shows
                                      ' 新青葉荘.
                                      t.btnSave.PerformClick()
                                      t.btnPreview.PerformClick()
                                      html = File.ReadAllText(frmBlogMain.DirName & "test.html", ShiftJis)
                                      ' The caret is moved to the end so the URL item is appended.
                                      ' In this dialog the item goes in as the placeholder, not
                                      ' the value. It is never saved, so the stored T1 lacks the
                                      ' anchor.
                                      t.txtHonbun.Select(t.txtHonbun.TextLength, 0)
                                      t.lstTemplateItem.SelectedItem = "URL"
                                      t.btnAdd.PerformClick()
                                      body = t.txtHonbun.Text
                                      ' Closing the dialog writes its width to the INI as
                                      ' TempWidth.
                                      t.Width = 900
                                      t.Close()
                                  End Sub)
        Dim pic As String = Picture("room.png")
        ' A picture is attached on the main window before the dialog opens. The last check shows
        ' that closing the dialog leaves picFilePath as it was.
        ChooseFile(pic)
        Main.btnPic.PerformClick()
        Main.btnTempSettings.PerformClick()

        Assert.That(XMLData.TempReader("").Select(Function(t) t.SettingName & t.Tempcontent), Iz.EqualTo({"T3c", "T1新[[ %物件名% ]]"}))
        Assert.That(html, Does.Contain("新青葉荘"))
        Assert.That(body, Iz.EqualTo("新[[ %物件名% ]]<a href=""[[ %URL% ]]"">[[ %URL% ]]</a>"))
        Assert.That(frmBlogMain.GetIni("blog", "TempWidth", "", Ini), Iz.EqualTo("900"))
        Assert.That(frmBlogMain.picFilePath, Iz.EqualTo({pic}))
    End Sub

    <Test>
    Public Sub TemplateSettingsOfAnotherServiceRefuseItsNamesInUse()
        frmBlogMain.DirName = AppDir & "B_SNS\"
        ' There is no main window in this test. The store is written directly with a blog template
        ' T1 and an sns template S1, and the dialog is opened for sns alone.
        XMLData.TempWriter({New XMLTemplate With {.ServiceName = "blog", .SettingName = "T1"}, New XMLTemplate With {.ServiceName = "sns", .SettingName = "S1"}})
        Dim refused As New List(Of Boolean)
        Dim answer As Action(Of frmEditBox) = Sub(e)
                                                  e.txtInput.Text = "S1"
                                                  e.btnOK.PerformClick()
                                                  refused.Add(e.Visible And e.lblWarning.Visible)
                                                  ' & binds looser than +, so after the first refusal
                                                  ' the name is S2, then S3, then S4. New makes S2,
                                                  ' copy makes S3 and rename turns S3 into S4, which
                                                  ' gives the expected sns names S1, S2, S4.
                                                  e.txtInput.Text = "S" & refused.Count + 1
                                                  e.btnOK.PerformClick()
                                              End Sub
        WhenShown(Of frmTemplate)(Sub(t)
                                      WhenShown(answer)
                                      t.btnNew.PerformClick()
                                      WhenShown(answer)
                                      t.btnSetCopy.PerformClick()
                                      WhenShown(answer)
                                      t.btnSetChange.PerformClick()
                                      t.Close()
                                  End Sub)
        Using t As New frmTemplate With {.ServiceName = "sns"}
            t.ShowDialog()
        End Using

        Assert.That(refused, Iz.EqualTo({True, True, True}))
        ' The blog template T1 stays first and unchanged while the sns dialog works.
        Assert.That(XMLData.TempReader("").Select(Function(t) t.ServiceName & t.SettingName), Iz.EqualTo({"blogT1", "snsS1", "snsS2", "snsS4"}))
    End Sub

End Class
