Imports System.Text.RegularExpressions
Imports CookComputing.XmlRpc

''' <summary>
''' The authentication check, images, sending, the post list, deleting and 選択・編集 against the blog
''' service stand-in, started here on a free loopback port.
''' </summary>
Public Class ServerTests
    Inherits TestBase

    ''' <summary>
    ''' Every test in the class shares one server process and its port. Both are set once at start,
    ''' and each test's setup reuses the port.
    ''' </summary>
    Private Shared Server As Process
    Private Shared Port As Integer

    <OneTimeSetUp>
    Public Sub StartServer()
        ' Binding to port 0 lets the system pick a free loopback port. The listener is stopped
        ' right away so the server can take that port.
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Port = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        ' Each account is blog id, user and password joined by colons, for example fc2a:me:pw, and
        ' the accounts are separated by spaces on the command line. The ids match those the tests
        ' below post to.
        Dim accounts As String = String.Join(" ", {"fc2a", "jugema", "fc2s", "goos", "fc2l", "gool", "fc2d"}.Select(Function(b) b & ":me:pw"))
        ' Standard output is redirected so the next line can read from it. The path is built by
        ' dropping the trailing backslash and adding /BlogServer.exe.
        Server = Process.Start(New ProcessStartInfo("mono", """" & AppDir.TrimEnd("\"c) & "/BlogServer.exe"" " & Port & " " & accounts) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' This blocks until the server writes its first line, so no test starts before the process
        ' has got that far.
        Server.StandardOutput.ReadLine()
    End Sub

    <OneTimeTearDown>
    Public Sub StopServer()
        Server.Kill()
    End Sub

    <SetUp>
    Public Sub PointServicesAtTheServer()
        ' Runs before each test so that the service list points at the port chosen at start.
        WriteServices(Port)
    End Sub

    ''' <summary>
    ''' Builds an XML-RPC client for the given interface, aimed at the server's xmlrpc path, so
    ''' tests can seed and check posts without the UI.
    ''' </summary>
    Private Function Proxy(Of T As IXmlRpcProxy)() As T
        Dim p As T = CType(XmlRpcProxyGen.Create(GetType(T)), T)
        p.Url = "http://127.0.0.1:" & Port & "/xmlrpc"
        Return p
    End Function

    Private Function Posts(blogId As String) As XmlRpcStruct()
        ' Asks for up to 100 posts. The response comes back as an object array, and each element
        ' is cast to a struct so callers can read fields such as title by name.
        Return CType(Proxy(Of frmBlogMain.ProxyBlogGet).getRecentPosts(blogId, "me", "pw", 100), Object()).Cast(Of XmlRpcStruct).ToArray()
    End Function

    Private Sub Post(blogId As String, title As String, description As String, dateCreated As Date)
        ' Seeds a published post directly on the server, for tests that need posts to exist before
        ' the program starts.
        Proxy(Of frmBlogMain.ProxyBlogPost).newPost(blogId, "me", "pw", New frmBlogMain.content With {.title = title, .description = description, .dateCreated = dateCreated}, True)
    End Sub

    <Test>
    Public Sub SendUploadsImagesAndPostsToEachChosenBlog()
        ' Each account tuple is service index, slot, blog id, user and password. Index 0 is the
        ' FC2 entry and index 4 the JUGEM entry, both in slot 0, which the names show as -1.
        WriteStore(AppDir & "B_SNS\", {Setting("設定A", {0, 0, "fc2a", "me", "pw"}, {4, 0, "jugema", "me", "pw"})})
        OpenMain()
        ' ChooseBlog holds the chosen blogs as display names joined by commas.
        frmBlogMain.PutIni("blog", "ChooseBlog", "FC2ブログ -1,JUGEM -1", Ini)
        frmBlogMain.PutIni("blog", "JugemAdjust", "-2", Ini)
        Main.txtDai.Text = "タイトル"
        Main.txtHonbun.Text = "20㎡" & vbCrLf
        Main.txtHonbun.Select(Main.txtHonbun.TextLength, 0)
        ' A BMP is attached, yet the checks below expect a .jpg address and JPEG bytes, so the
        ' upload must convert it.
        ChooseFile(Picture("room.bmp"))
        Main.btnPic.PerformClick()
        Main.btnSend.PerformClick()

        Assert.That(Messages.Last(), Does.Contain("『FC2ブログ -1』 送信に成功しました。" & vbCrLf & "『JUGEM -1』 送信に成功しました。"))
        Dim fc2 As XmlRpcStruct = Posts("fc2a").Single()
        Dim jugem As XmlRpcStruct = Posts("jugema").Single()
        Assert.That(fc2("title"), Iz.EqualTo("タイトル"))
        ' The expected description has ㎡ escaped, the trailing line break as br, then an img tag
        ' pointing at the uploaded file under the server's media path.
        Dim m As Match = Regex.Match(CStr(fc2("description")), "^20m&sup2;<br><img src=""(http://127\.0\.0\.1:\d+/media/.+\.jpg)"">$")
        Assert.That(m.Success, Iz.True, CStr(fc2("description")))
        Dim jpeg As Byte() = New Net.WebClient().DownloadData(m.Groups(1).Value)
        ' FF D8 is the JPEG start-of-image marker.
        Assert.That({jpeg(0), jpeg(1)}, Iz.EqualTo({&HFF, &HD8}))
        ' With JugemAdjust -2, the JUGEM date must differ from the FC2 date by seven hours. The
        ' one-minute tolerance covers the time between the two sends.
        Assert.That(CDate(jugem("dateCreated")) - CDate(fc2("dateCreated")), Iz.EqualTo(TimeSpan.FromHours(7)).Within(TimeSpan.FromMinutes(1)))
    End Sub

    <Test>
    Public Sub SendSkipsIncompleteAccountsAndRefusesWithoutChoiceSettingOrTitle()
        ' The FC2 account has an empty password and counts as incomplete, so only the goo account
        ' may receive a post.
        WriteStore(AppDir & "B_SNS\", {Setting("設定A", {0, 1, "fc2s", "me", ""}, {2, 0, "goos", "me", "pw"})})
        OpenMain()
        Main.txtHonbun.Text = "本文"
        ' There are four clicks, each missing one thing: first no ChooseBlog entry, then no title,
        ' then nothing (success), then no current setting. The captions below come in that order.
        Main.btnSend.PerformClick()
        frmBlogMain.PutIni("blog", "ChooseBlog", "FC2ブログ -2,gooブログ -1", Ini)
        Main.btnSend.PerformClick()
        Main.txtDai.Text = "件名"
        Main.btnSend.PerformClick()
        Dim chosen As XMLDatablg = frmBlogMain.m_SettingName
        ' The current setting is a shared field. It is cleared for the last click and put back
        ' afterwards.
        frmBlogMain.m_SettingName = Nothing
        Main.btnSend.PerformClick()
        frmBlogMain.m_SettingName = chosen

        Assert.That(Messages.Select(Function(s) s.Split(vbTab(0))(0)), Iz.EqualTo({"ブログ設定未選択", "件名未入力", "完了", "送信ブログ未選択"}))
        ' The success text names only the goo blog, which shows the incomplete FC2 account was
        ' skipped rather than failed.
        Assert.That(Messages(2), Does.EndWith(vbTab & "終了しました。" & vbCrLf & "『gooブログ -1』 送信に成功しました。"))
        Assert.That(Posts("goos").Single()("title"), Iz.EqualTo("件名"))
        Assert.That(Posts("fc2s"), Iz.Empty)
    End Sub

    <Test>
    Public Sub ListShowsChosenBlogsNewestFirstAndSelectingTwoWarns()
        Post("fc2l", "古い", "短い", #1/1/2026 10:00:00 AM#)
        ' A 120-character body is posted so that the list's cut to 50 characters can be seen.
        Post("gool", "新しい", New String("あ"c, 120), #1/2/2026 10:00:00 AM#)
        WriteStore(AppDir & "B_SNS\", {Setting("設定A", {0, 0, "fc2l", "me", "pw"}, {2, 0, "gool", "me", "pw"})})
        OpenMain()
        frmBlogMain.PutIni("blog", "ChooseBlog", "FC2ブログ -1,gooブログ -1", Ini)
        Main.btnEdit.PerformClick()

        Dim rows = Main.DGVBlogData.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value) & "|" & CStr(r.Cells(2).Value) & "|" & CStr(r.Cells(3).Value).Length)
        ' Rows from both blogs are merged and ordered newest first, so the goo post comes before
        ' the FC2 one. The fourth column holds at most the body's first 50 characters.
        Assert.That(rows, Iz.EqualTo({"gooブログ -1|新しい|50", "FC2ブログ -1|古い|2"}))
        ' Listing switches the window's buttons: delete is shown and send is hidden.
        Assert.That(Main.btnDelete.Visible And Not Main.btnSend.Visible, Iz.True)

        Main.DGVBlogData.Rows(0).Selected = True
        Main.DGVBlogData.Rows(1).Selected = True
        ' With two rows selected, 選択・編集 refuses with a single 複数行選択 message. Send then shows again
        ' and the choose button is disabled.
        Main.btnSentaku.PerformClick()
        Assert.That(Messages.Single(), Does.StartWith("複数行選択"))
        Assert.That(Main.btnSend.Visible And Not Main.btnChoose.Enabled, Iz.True)
    End Sub

    <Test>
    Public Sub DeleteRemovesTheSelectedPostAndReloads()
        Post("fc2d", "消す", "本文", #1/3/2026 10:00:00 AM#)
        Post("fc2d", "残す", "本文", #1/4/2026 10:00:00 AM#)
        WriteStore(AppDir & "B_SNS\", {Setting("設定A", {0, 0, "fc2d", "me", "pw"})})
        OpenMain()
        frmBlogMain.PutIni("blog", "ChooseBlog", "FC2ブログ -1", Ini)
        Main.btnEdit.PerformClick()
        ' The selection is cleared first so that only the chosen row is selected. Rows are newest
        ' first, so row 1 is the older post, 消す.
        Main.DGVBlogData.ClearSelection()
        Main.DGVBlogData.Rows(1).Selected = True
        Main.btnDelete.PerformClick()

        ' Deleting records 削除確認 and then 削除完了, and the list reloads with one row.
        Assert.That(Messages.Select(Function(s) s.Split(vbTab(0))(0)), Iz.EqualTo({"削除確認", "削除完了"}))
        Assert.That(Posts("fc2d").Select(Function(p) p("title")), Iz.EqualTo({"残す"}))
        Assert.That(Main.DGVBlogData.Rows.Count, Iz.EqualTo(1))
    End Sub

    <Test>
    Public Sub AuthenticationCheckTellsSuccessWrongPasswordAndWrongJugemBlogId()
        WriteStore(AppDir & "B_SNS\", {Setting("設定A")})
        OpenMain()
        WhenShown(Of frmBlogSettings)(Sub(f)
                                          WhenShown(Of frmBlogSetting)(Sub(s)
                                                                           ' Three checks run in one dialog: correct details, a
                                                                           ' wrong password, then an unknown JUGEM blog id.
                                                                           ' Each gives its own caption and text, compared in
                                                                           ' full below.
                                                                           s.cmbServ.SelectedItem = "JUGEM"
                                                                           s.txtId.Text = "jugema"
                                                                           s.txtUser.Text = "me"
                                                                           s.txtPass.Text = "pw"
                                                                           s.btnCheck.PerformClick()
                                                                           s.txtPass.Text = "wrong"
                                                                           s.btnCheck.PerformClick()
                                                                           s.txtPass.Text = "pw"
                                                                           s.txtId.Text = "nosuchblog"
                                                                           s.btnCheck.PerformClick()
                                                                           s.Close()
                                                                       End Sub)
                                          f.btnEdit.PerformClick()
                                          f.Close()
                                      End Sub)
        Main.btnNinshoSettings.PerformClick()

        Assert.That(Messages, Iz.EqualTo({"認証成功" & vbTab & "認証できました。", "認証エラー" & vbTab & "認証できませんでした。", "認証エラー" & vbTab & "ブログIDが間違っています。"}))
    End Sub

End Class
