''' <summary>
''' Body editing, preview, JUGEM time and closing.
''' </summary>
Public Class EditorTests
    Inherits TestBase

    <Test>
    Public Sub HtmlTagsWrapTheSelectionAndClearAsks()
        OpenMain()
        Main.txtHonbun.Text = "abc"
        ' Only "b" is selected (start 1, length 1), so the strong pair must wrap that one
        ' character and leave "a" and "c" outside it.
        Main.txtHonbun.Select(1, 1)
        Main.lstHtmlTag.SelectedItem = "強調"
        Main.btnHtmlTag.PerformClick()
        Assert.That(Main.txtHonbun.Text, Iz.EqualTo("a<strong>b</strong>c"))

        ' With the whole two-line text selected, 箇条書き makes each line its own li inside one ul,
        ' and the result ends with a line break.
        Main.txtHonbun.Text = "x" & vbCrLf & "y"
        Main.txtHonbun.SelectAll()
        Main.lstHtmlTag.SelectedItem = "箇条書き"
        Main.btnHtmlTag.PerformClick()
        Assert.That(Main.txtHonbun.Text, Iz.EqualTo("<ul>" & vbCrLf & "<li>x</li>" & vbCrLf & "<li>y</li>" & vbCrLf & "</ul>" & vbCrLf))

        Main.txtHonbun.Text = "z"
        ' An empty selection at the end still inserts the list skeleton, with an empty li and no
        ' trailing break. The tag choice carries over from the step above.
        Main.txtHonbun.Select(1, 0)
        Main.btnHtmlTag.PerformClick()
        Assert.That(Main.txtHonbun.Text, Iz.EqualTo("z<ul>" & vbCrLf & "<li></li>" & vbCrLf & "</ul>"))

        Main.btnClear.PerformClick()
        Assert.That(Main.txtHonbun.Text, Iz.Empty)
        Main.btnClear.PerformClick()
        ' Messages are recorded as caption, tab, text, and only the captions are compared. The
        ' whole test, both clear clicks and every earlier step, must record just one message:
        ' クリア確認.
        Assert.That(Messages.Select(Function(m) m.Split(vbTab(0))(0)), Iz.EqualTo({"クリア確認"}))
    End Sub

    <Test>
    Public Sub PreviewWritesTestHtmlAndFollowsTyping()
        OpenMain()
        Main.txtDai.Text = "題名"
        Main.txtHonbun.Text = "広さ" & vbCrLf & "20㎡"
        Main.btnPreview.PerformClick()

        Dim html As String = File.ReadAllText(frmBlogMain.DirName & "test.html", ShiftJis)
        ' The preview file puts the title on the line after the TITLE tag, turns line breaks into
        ' br and turns ㎡ into m&sup2;.
        Assert.That(html, Does.Contain("<TITLE>" & vbCrLf & "題名").And.Contain("広さ<br>20m&sup2;"))
        Assert.That(Application.OpenForms.OfType(Of frmBrowser).Single().Visible, Iz.True)

        ' There is no second click here. Changing the body alone must rewrite test.html while the
        ' preview is open.
        Main.txtHonbun.Text = "入力中"
        Assert.That(File.ReadAllText(frmBlogMain.DirName & "test.html", ShiftJis), Does.Contain("入力中"))
    End Sub

    <Test>
    Public Sub JugemTimeIsSavedToTheIni()
        OpenMain()
        WhenShown(Of frmJugemAdjust)(Sub(j)
                                         j.numAdjust.Value = -2
                                         j.btnSave.PerformClick()
                                     End Sub)
        ' The handler is set before the click that opens the adjust dialog. The value -2 must come
        ' back from the INI as the string "-2".
        Main.btnJugemAdjust.PerformClick()
        Assert.That(frmBlogMain.GetIni("blog", "JugemAdjust", "", Ini), Iz.EqualTo("-2"))
    End Sub

    <Test>
    Public Sub ClosingKeepsGeometryAndSettingForTheNextStart()
        WriteStore(AppDir & "B_SNS\", {Setting("設定A")})
        OpenMain()
        Main.SetBounds(40, 50, 700, 500)
        Main.btnClose.PerformClick()

        Assert.That(frmBlogMain.GetIni("blog", "FormWidth", "", Ini), Iz.EqualTo("700"))
        Assert.That(frmBlogMain.GetIni("blog", "SettingName", "", Ini), Iz.EqualTo("設定A"))
        ' A second start must read the saved position and size and restore exactly the bounds set
        ' before closing.
        OpenMain()
        Assert.That(Main.Bounds, Iz.EqualTo(New Drawing.Rectangle(40, 50, 700, 500)))
    End Sub

End Class
