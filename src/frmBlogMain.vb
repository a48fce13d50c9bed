Imports CookComputing.XmlRpc
Imports System.Drawing.Imaging
Imports System.IO

Public Class frmBlogMain
#Region " フィールドの宣言 "
    Public Const msgTitle As String = "＠dream"        'メッセージボックスのタイトル

    '認証情報を読み込む
    Public Shared BlogItems As New System.Collections.Specialized.NameValueCollection
    ''' <summary>
    ''' The credential set in use; Nothing means none is selected. The dialogs replace it, and
    ''' FormClosing stores its SettingName in the ini.
    ''' </summary>
    Public Shared m_SettingName As New XMLDatablg

    ''' <summary>
    ''' Starts as the startup path, gets a trailing backslash in Load, and StartUpCheck then
    ''' replaces it with the B_SNS\ or SNS\ subfolder. The ini file, the preview page and temporary
    ''' JPEG files are all written here, so any ini read must come after StartUpCheck.
    ''' </summary>
    Public Shared DirName As String = Application.StartupPath


    ''' <summary>
    ''' Local image paths that the body may reference, with no duplicates, added only through
    ''' FilePathAdd. CreateHonbun resets it to Nothing, and blogPicSend uploads each entry whose
    ''' path still appears in the body.
    ''' </summary>
    Public Shared picFilePath() As Object

    '物件の情報を保持する変数
    Private EachItems As New System.Collections.Specialized.NameValueCollection
    ''' <summary>
    ''' Menu label to HTML snippet. The word "test" in each snippet marks where btnHtmlTag_Click
    ''' puts the selected text.
    ''' </summary>
    Private HtmlTagItems As New System.Collections.Specialized.NameValueCollection

    ''' <summary>
    ''' The single preview window. It is created by btnPreview_Click and rewritten by blgPreview on
    ''' every body edit while it is visible.
    ''' </summary>
    Private Shared _frmBrowserInstance As frmBrowser

    ''' <summary>
    ''' Server records read by proxySet; only number, right, servName and endPoint are used in this
    ''' class.
    ''' </summary>
    Public Shared sSts() As ServStatus

    ' iniファイルの読込み
    Public Declare Function WritePrivateProfileString Lib "KERNEL32.DLL" Alias _
                            "WritePrivateProfileStringA" (ByVal lpAppName As String, ByVal lpKeyName As String, _
                                                          <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpString As String, ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' ANSI entry points, so keys and values pass through the system code page. GetIni and PutIni
    ''' wrap these two calls.
    ''' </summary>
    Public Declare Function GetPrivateProfileString Lib "KERNEL32.DLL" Alias _
                            "GetPrivateProfileStringA" (ByVal lpAppName As String, ByVal lpKeyName As String, _
                                                        ByVal lpDefault As String, ByVal lpReturnedString As String, _
                                                        ByVal nSize As Integer, ByVal lpFileName As String) As Integer

#End Region

#Region "構造体定義"

    ''' <summary>
    ''' The metaWeblog post body. XML-RPC.NET serializes the public fields as struct members with
    ''' these exact names, so renaming a field changes what the server receives.
    ''' </summary>
    Public Structure content
        Public title As String
        Public description As String
        Public dateCreated As DateTime

    End Structure
    ''' <summary>
    ''' Every proxy interface below has an empty URL attribute. Each caller sets proxy.Url at run
    ''' time from cProxy.proxyReturn before invoking a method.
    ''' </summary>
    <XmlRpcUrl("")> _
        Public Interface ProxyGetPost
        Inherits IXmlRpcProxy
        <XmlRpcMethod("metaWeblog.getPost")> _
        Function getPost(ByVal postid As String, ByVal username As String, ByVal password As String) As Object
    End Interface

    <XmlRpcUrl("")> _
        Public Interface ProxyBlogPost
        Inherits IXmlRpcProxy
        <XmlRpcMethod("metaWeblog.newPost")> _
        Function newPost(ByVal blogid As String, ByVal username As String, ByVal password As String, ByVal content As content, ByVal publish As Boolean) As Object
    End Interface

    <XmlRpcUrl("")> _
        Public Interface ProxyBlogGet
        Inherits IXmlRpcProxy
        <XmlRpcMethod("metaWeblog.getRecentPosts")> _
        Function getRecentPosts(ByVal blogid As String, ByVal username As String, ByVal password As String, ByVal number As Integer) As Object
    End Interface

    <XmlRpcUrl("")> _
        Public Interface ProxyDeletePost
        Inherits IXmlRpcProxy
        ''' <summary>
        ''' Uses the blogger API argument order, with the application key first. blogListDel passes
        ''' an empty key and publish True.
        ''' </summary>
        <XmlRpcMethod("blogger.deletePost")> _
        Function deletePost(ByVal appkey As String, ByVal postid As String, ByVal username As String, ByVal password As String, ByVal publish As Boolean) As Object
    End Interface

    <XmlRpcUrl("")> _
        Public Interface ProxyEditPost
        Inherits IXmlRpcProxy
        <XmlRpcMethod("metaWeblog.editPost")> _
        Function editPost(ByVal postid As String, ByVal username As String, ByVal password As String, ByVal content As content, ByVal publish As Boolean) As Object
    End Interface

    <XmlRpcUrl("")> _
        Public Interface ProxyGetCategories
        Inherits IXmlRpcProxy
        <XmlRpcMethod("metaWeblog.getCategories")> _
        Function getCategories(ByVal blogid As String, ByVal username As String, ByVal password As String) As Object
    End Interface

#End Region

    ''' <summary>
    ''' Adds endpoints to BlogItems in ascending order of each record's number, and only for records
    ''' whose right equals 1. Example: records numbered 2, 0, 1 are added in the order 0, 1, 2. A
    ''' number outside 0 to Length-1 is never matched, and when two records share a number only the
    ''' first one found counts.
    ''' </summary>
    Private Sub proxySet()

        sSts = XMLData.ReadServSt()

        For i = 0 To sSts.Length - 1
            For j = 0 To sSts.Length - 1

                If i = sSts(j).number Then

                    ' Exit For here ends the search for this number without adding anything, so a
                    ' record with right other than 1 is skipped.
                    If sSts(j).right <> 1 Then Exit For
                    BlogItems.Add(sSts(j).servName, sSts(j).endPoint)
                    Exit For
                End If

            Next

        Next


    End Sub


    Private Sub btnSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Opens the settings dialog modally without passing the current settings in or reading its
        ' result back.
        Dim frmSt As frmBlogSettings

        frmSt = New frmBlogSettings

        frmSt.ShowDialog()

        frmSt.Dispose()

    End Sub

    ''' <summary>
    ''' Rebuilds cmbTemp from the templates whose ServiceName is "blog" and reselects the item
    ''' chosen before. Clearing the combo and setting SelectedIndex both raise
    ''' cmbTemp_SelectedIndexChanged, which rewrites the whole body from the chosen template.
    ''' </summary>
    Private Sub templateSetting()

        '選択していた選択肢を覚えておく
        Dim sel As String = ""
        Dim selIndex As Integer = 0
        ' Taken before the Clear below, because Clear loses the selection.
        If cmbTemp.Items.Count > 0 Then sel = CType(cmbTemp.SelectedItem, String)

        ' 現在含まれる項目を消し、設定ファイルから再設定
        cmbTemp.Items.Clear()

        ' Read outside the Try, so an exception from TempReader reaches the caller rather than the
        ' message box below.
        Dim tp() As XMLTemplate = XMLData.TempReader("")

        Try

            If tp Is Nothing Then Exit Sub
            If tp.Length = 0 Or tp Is Nothing Then Exit Sub

            ' blogのみが対象
            For i = 0 To tp.Length - 1

                If tp(i).ServiceName = "blog" Then cmbTemp.Items.Add(tp(i).SettingName)
            Next

            ' 変更前に選択していた設定名があればインデックスを調べる
            For i = 0 To cmbTemp.Items.Count - 1
                ' When names repeat, the last match wins. If the old name is gone, selIndex stays
                ' 0 and the first item is chosen.
                If cmbTemp.Items(i) = sel Then selIndex = i
            Next

            ' セットする設定名がインデックスよりあればその項目を選ぶ
            If cmbTemp.Items.Count > selIndex Then
                cmbTemp.SelectedIndex = selIndex
            Else
                If cmbTemp.Items.Count > 0 Then cmbTemp.SelectedIndex = 0
            End If

        Catch ex As Exception
            MsgBox("エラーが発生しました。" & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, "エラー")
            Call cLogger.LogWrite("エラー", cLogger.MessageType.Fatal, ex)
        Finally
            If Not (tp Is Nothing) Then tp = Nothing
        End Try


    End Sub



    ''' <summary>
    ''' このフォームが閉じられる時、フォームの状態をiniファイルに保存しておく
    ''' </summary>
    Private Sub frmBlogMain_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Every window value goes to the same file, DirName plus machine name, "-", user name and
        ' "sns.ini", and Load reads it back from the same place. The integers are converted to
        ' strings by the call.
        PutIni("blog", "FormHeight", Height, DirName & Environment.MachineName & "-" & Environment.UserName & "sns.ini")
        PutIni("blog", "FormWidth", Width, DirName & Environment.MachineName & "-" & Environment.UserName & "sns.ini")
        PutIni("blog", "FormTop", Top, DirName & Environment.MachineName & "-" & Environment.UserName & "sns.ini")
        PutIni("blog", "FormLeft", Left, DirName & Environment.MachineName & "-" & Environment.UserName & "sns.ini")

        '選択した設定名を保持する
        If Not (m_SettingName Is Nothing) Then
            ' Load does not read this value. btnNinshoSettings_Click also writes it after the
            ' dialog returns OK.
            PutIni("blog", "SettingName", m_SettingName.SettingName, DirName & Environment.MachineName & "-" & Environment.UserName & "sns.ini")
        Else
            PutIni("blog", "SettingName", "", DirName & Environment.MachineName & "-" & Environment.UserName & "sns.ini")
        End If

        '選択したテンプレート名を保持する
        If cmbTemp.Visible = True Then PutIni("blog", "SettingTempName", cmbTemp.Text, DirName & Environment.MachineName & "-" & Environment.UserName & "sns.ini")

    End Sub


    ''' <summary>
    ''' 候補ディレクトリのデータを統合する
    ''' </summary>
    Private Sub MergeXML(ByVal _path As String)
        ' FilePathSet gives both paths a trailing backslash, so the equality check works with or
        ' without one. The comparison is an exact string match, and the merge always targets the
        ' B_SNS folder under the startup path, whatever DirName is.
        Dim AppPath As String = FilePathSet(Application.StartupPath)
        Dim CPath As String = FilePathSet(_path)

        '同一パスの場合はスルー
        If AppPath = CPath Then Exit Sub

        'ディレクトリなければ何もせず終了
        If Directory.Exists(CPath & "B_SNS") = False Then Exit Sub

        'XMLファイル確認
        If File.Exists(CPath & "B_SNS\BlogSettings.xml") Then MergeSettings(CPath & "B_SNS\BlogSettings.xml", AppPath & "B_SNS\BlogSettings.xml", True)
        If File.Exists(CPath & "B_SNS\snsTemplate.xml") Then MergeTemplates(CPath & "B_SNS\snsTemplate.xml", AppPath & "B_SNS\snsTemplate.xml", True)
        ' The merges delete a source once it is moved or merged. So the whole candidate B_SNS folder,
        ' with anything else in it, is removed only once both files are gone.
        If File.Exists(CPath & "B_SNS\BlogSettings.xml") = False And File.Exists(CPath & "B_SNS\snsTemplate.xml") = False Then Directory.Delete(CPath & "B_SNS", True)

    End Sub

    ''' <summary>
    ''' 認証設定をマージする
    ''' </summary>
    ''' <param name="cPath">マージする側のデータのファイルパス</param>
    ''' <param name="aPath">マージされる側のデータのファイルパス</param>
    ''' <param name="DeleteFlg">マージ成功時にマージした側のデータの削除[true:削除 false(デフォルト):残す]</param>
    Private Sub MergeSettings(ByVal cPath As String, ByVal aPath As String, Optional ByVal DeleteFlg As Boolean = False)

        ' Both files are read before the Try, so an exception from XMLReader reaches the caller;
        ' Load wraps its MergeXML calls in a Try for this reason. Inside the Try the empty Catch
        ' swallows everything, which leaves the source file in place.
        Dim CopyList() As XMLDatablg = XMLData.XMLReader(cPath)
        Dim AimList() As XMLDatablg = XMLData.XMLReader(aPath)
        Dim found As Boolean = True

        Dim num As Integer
        Dim i As Integer
        Dim name As String = String.Empty

        Try
            If CopyList Is Nothing Then Exit Sub

            'マージされる側のデータファイルがない場合、コピーするだけ
            If File.Exists(aPath) = False Then
                File.Copy(cPath, aPath)
                If DeleteFlg = True Then File.Delete(cPath)

                cLogger.LogWrite("[MachineName:" & Environment.MachineName & " UserName:" & Environment.UserName & " DirPath:" & cPath & "] ファイルコピー(認証設定)", cLogger.MessageType.Log, Nothing)
                Exit Sub
            End If

            '認証設定データ
            For Each data As XMLDatablg In CopyList

                '認証名を求める
                num = 0
                name = data.SettingName
                ' Adds a "コピー(n)" suffix until the name is unique among the target entries,
                ' counting the ones already appended. Example: if "A" and "Aコピー(1)" both exist,
                ' the search finds n=0 and n=1 and stops at "Aコピー(2)". Two imported entries both
                ' named "B" become "B" and "Bコピー(1)".
                Do
                    found = False

                    For i = 0 To AimList.Length - 1
                        If data.SettingName = AimList(i).SettingName Then found = True
                    Next

                    If found = False Then Exit Do

                    num = num + 1
                    data.SettingName = name & "コピー(" & num & ")"

                Loop

                ' ReDim with the current Length as the upper bound adds exactly one slot. Example:
                ' 3 elements become 4, and the new entry goes to index 3.
                ReDim Preserve AimList(AimList.Length)
                AimList(AimList.Length - 1) = data

                cLogger.LogWrite("[MachineName:" & Environment.MachineName & " UserName:" & Environment.UserName & " DirPath:" & cPath & "] 設定名(認証設定):" & name & " → " & data.SettingName, cLogger.MessageType.Log, Nothing)

            Next
            '認証設定データ(終)

            If XMLData.XMLWriter(AimList) = True And DeleteFlg = True Then File.Delete(cPath)

        Catch ex As Exception

        Finally
            If Not (AimList Is Nothing) Then AimList = Nothing
            If Not (CopyList Is Nothing) Then CopyList = Nothing
        End Try


    End Sub

    ''' <summary>
    ''' template情報をマージする
    ''' </summary>
    ''' <param name="cPath">マージする側のデータのファイルパス</param>
    ''' <param name="aPath">マージされる側のデータのファイルパス</param>
    ''' <param name="DeleteFlg">マージ成功時にマージした側のデータの削除[true:削除 false(デフォルト):残す]</param>
    Private Sub MergeTemplates(ByVal cPath As String, ByVal aPath As String, Optional ByVal DeleteFlg As Boolean = False)

        ' Same renaming and append scheme as MergeSettings, applied to template entries through
        ' TempReader and TempWriter.
        Dim CopyList() As XMLTemplate = XMLData.TempReader(cPath)
        Dim AimList() As XMLTemplate = XMLData.TempReader(aPath)
        Dim found As Boolean = True

        Dim num As Integer
        Dim i As Integer
        Dim name As String = String.Empty

        Try
            ' A template source that TempReader returns as Nothing is deleted when DeleteFlg is set,
            ' whereas MergeSettings keeps such a file.
            If CopyList Is Nothing Then
                If DeleteFlg = True Then File.Delete(cPath)
                Exit Sub
            End If

            'マージされる側のデータファイルがない場合、コピーするだけ
            If File.Exists(aPath) = False Then
                File.Copy(cPath, aPath)
                If DeleteFlg = True Then File.Delete(cPath)

                cLogger.LogWrite("[MachineName:" & Environment.MachineName & " UserName:" & Environment.UserName & " DirPath:" & cPath & "] ファイルコピー(Template設定)", cLogger.MessageType.Log, Nothing)
                Exit Sub
            End If

            'Template設定データ
            For Each data As XMLTemplate In CopyList

                '設定名を求める
                num = 0
                name = data.SettingName
                Do
                    found = False

                    ' Checks the candidate name against every target template, including the ones
                    ' appended in earlier passes.
                    For i = 0 To AimList.Length - 1
                        If data.SettingName = AimList(i).SettingName Then found = True
                    Next

                    If found = False Then Exit Do

                    num = num + 1
                    data.SettingName = name & "コピー(" & num & ")"

                Loop

                ReDim Preserve AimList(AimList.Length)
                AimList(AimList.Length - 1) = data

                cLogger.LogWrite("[MachineName:" & Environment.MachineName & " UserName:" & Environment.UserName & " DirPath:" & cPath & "] 設定名(Template設定):" & name & " → " & data.SettingName, cLogger.MessageType.Log, Nothing)

            Next
            'Template設定データ(終)

            If XMLData.TempWriter(AimList) = True And DeleteFlg = True Then File.Delete(cPath)

        Catch ex As Exception

        Finally
            If Not (AimList Is Nothing) Then AimList = Nothing
            If Not (CopyList Is Nothing) Then CopyList = Nothing
        End Try


    End Sub


    ''' <summary>
    ''' フォームの初期表示処理を行う
    ''' </summary>
    Private Sub frmBlogMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' Gives DirName a trailing backslash before anything builds a path from it. StartUpCheck
        ' may replace it a few lines later.
        DirName = FilePathSet(DirName)

        'JUGEMまわりの時間設定についてToolTip登録
        ToolTip1 = New ToolTip(components)
        With ToolTip1
            .InitialDelay = 500
            .ReshowDelay = 2000
            .AutoPopDelay = 20000
            .ShowAlways = True
        End With
        ToolTip1.SetToolTip(btnJugemAdjust, "JUGEMへの投稿時間がずれてしまう場合の設定です")

        '初回起動時blogStatus.xmlも含めデータ消されるとコントロール不能になるので、チェックを入れる
        If Not (System.IO.File.Exists(FilePathSet(Application.StartupPath) & "blogStatus.xml")) Then
            MsgBox("設定ファイルがありません！", MsgBoxStyle.Exclamation, "エラー")
            Me.Close()
        End If

        ' Must run before the ini reads below, because it sets DirName and therefore which ini
        ' file is used.
        StartUpCheck()

        Try
            '候補のディクトリから 認証設定 XMLファイルのデータをマージする
            Call MergeXML(System.IO.Path.GetFullPath("."))
            Call MergeXML(System.IO.Path.GetFullPath(Environment.GetFolderPath(Environment.SpecialFolder.Desktop)))
            Call MergeXML(System.IO.Path.GetFullPath(Environment.GetFolderPath(Environment.SpecialFolder.System)))
            Call MergeXML(System.IO.Path.GetFullPath(Environment.GetFolderPath(Environment.SpecialFolder.Programs)))

        Catch ex As Exception

        End Try

        'フォームの前回状態を復元。
        Dim setHeight As Long = GetIni("blog", "FormHeight", "604", DirName & Environment.MachineName & "-" & Environment.UserName & "sns.ini")
        Dim setWidth As Long = GetIni("blog", "FormWidth", "892", DirName & Environment.MachineName & "-" & Environment.UserName & "sns.ini")
        Dim setTop As Long = GetIni("blog", "FormTop", "30", DirName & Environment.MachineName & "-" & Environment.UserName & "sns.ini")
        Dim setLeft As Long = GetIni("blog", "FormLeft", "30", DirName & Environment.MachineName & "-" & Environment.UserName & "sns.ini")


        '下限内、上限内に修正する
        setTop = CLng(IIf(setTop < 0, 0, setTop))
        setLeft = CLng(IIf(setLeft < 0, 0, setLeft))
        setHeight = CLng(IIf(setHeight > Screen.GetWorkingArea(Me).Height, Screen.GetWorkingArea(Me).Height, setHeight))
        setWidth = CLng(IIf(setWidth > Screen.GetWorkingArea(Me).Width, Screen.GetWorkingArea(Me).Width, setWidth))
        setTop = CLng(IIf(setTop > Screen.GetWorkingArea(Me).Height - setHeight, Screen.GetWorkingArea(Me).Height - setHeight, setTop))
        setLeft = CLng(IIf(setLeft > Screen.GetWorkingArea(Me).Width - setWidth, Screen.GetWorkingArea(Me).Width - setWidth, setLeft))

        '修正した値をセットする
        Me.Height = CInt(setHeight)
        Me.Width = CInt(setWidth)
        Me.Top = CInt(setTop)
        Me.Left = CInt(setLeft)


        '定型文テンプレートの選択を行う
        templateSetting()
        ' Selecting index 0 raises the change event, which fills the body from the first template.
        If cmbTemp.Items.Count > 0 Then cmbTemp.SelectedIndex = 0

        Call cCommon.GetAccountNameList()

        ' Must run before any send or list call, because those look endpoints up in BlogItems.
        Call proxySet()


        'Htmlタグの設定を行う
        HtmlTagSetting()

        ' True puts the form in compose mode.
        ControlSet(True)

        'DataGridViewを編集ロック
        DGVBlogData.ReadOnly = True
        ' Restored only when the form was launched with a command-line file, because that is when
        ' cmbTemp is visible. FormClosing saves the value under the same condition.
        If cmbTemp.Visible = True Then cmbTemp.Text = GetIni("blog", "SettingTempName", "", DirName & Environment.MachineName & "-" & Environment.UserName & "sns.ini")
        If cmbTemp.Text = "指定なし" And cmbTemp.Items.Count > 0 Then cmbTemp.SelectedIndex = 0
        ' The combo is filled even while hidden, and its change event already wrote a template
        ' into the body, so the body is cleared here.
        If cmbTemp.Visible = False Then txtHonbun.Text = String.Empty

        SettingNameLabel()

    End Sub

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click

        'コントロールの可視を切り替える
        ControlSet(True)

    End Sub


    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click

        'コントロールの可視を切り替える
        ControlSet(False)
        ' ControlSet(False) hides pnlEdit, so the panel is shown again after the switch to list
        ' mode.
        pnlEdit.Visible = True

        ListPreview()

    End Sub

    ''' <summary>
    ''' Maps a service name prefix to its index in BlgPerData, from 0 to 6. A name with no known
    ''' prefix maps to 0. The order must match blgNameRe.
    ''' </summary>
    Private Function blgIndexRe(ByVal blgNm As String)

        If blgNm.StartsWith("FC2") = True Then
            Return 0
        ElseIf blgNm.StartsWith("DTI") = True Then
            Return 1
        ElseIf blgNm.StartsWith("goo") = True Then
            Return 2
        ElseIf blgNm.StartsWith("seesaa") = True Then
            Return 3
        ElseIf blgNm.StartsWith("JUGEM") = True Then
            Return 4
        ElseIf blgNm.StartsWith("ココログ") = True Then
            Return 5
        ElseIf blgNm.StartsWith("ウェブリブログ") = True Then
            Return 6

        Else 'ここに入ることはないが入ればデフォルトでFC2

            Return 0

        End If

    End Function

    ''' <summary>
    ''' Inverse of blgIndexRe for indexes 0 to 6.
    ''' </summary>
    Private Function blgNameRe(ByVal blgNm As Integer) As String

        If blgNm = 0 Then
            Return "FC2"
        ElseIf blgNm = 1 Then
            Return "DTI"
        ElseIf blgNm = 2 Then
            Return "goo"
        ElseIf blgNm = 3 Then
            Return "seesaa"
        ElseIf blgNm = 4 Then
            Return "JUGEM"
        ElseIf blgNm = 5 Then
            Return "ココログ"
        ElseIf blgNm = 6 Then
            Return "ウェブリブログ"
        Else 'ここに入ることはないが入ればデフォルトでFC2

            Return 0

        End If

    End Function
    ''' <summary>
    ''' One grid row: blogName, blogDate, blogTitle, blogHonbun, blogURL and blogNum fill columns 0
    ''' to 5 in that order. Column 0 is later read back to find credentials and column 5 to find the
    ''' post id for deletion.
    ''' </summary>
    Public Structure blogList
        Public blogName As String
        Public blogDate As String
        Public blogTitle As String
        Public blogHonbun As String
        Public blogURL As String
        Public blogNum As String
    End Structure

    ''' <summary>
    ''' Clears the grid and, for each choice in ChooseBlog that has an id, a user name and a
    ''' password, fetches up to 20 recent posts. The rows are then sorted by column 1, descending.
    ''' It stops early when nothing is chosen or no credential set is loaded.
    ''' </summary>
    Private Sub ListPreview()

        DGVBlogData.Rows.Clear()

        Dim sel As String = GetIni("blog", "ChooseBlog", "", DirName & Environment.MachineName & "-" & Environment.UserName & "sns.ini")
        If String.IsNullOrEmpty(sel) Then
            MsgBox("表示ブログ設定がありません。表示ブログ設定ボタンを押下し表示ブログを選んでください。", MsgBoxStyle.Information, "表示ブログ設定なし")
            Exit Sub
        End If

        If m_SettingName Is Nothing Then
            Exit Sub
        End If
        If m_SettingName.BlgPerData Is Nothing Then
            Exit Sub
        End If

        Dim selArr() As String = sel.Split(","c)

        Dim wdb As New WaitDialog
        wdb.Owner = Me
        wdb.MainMsg = "ブログ情報を取得しています……"
        wdb.ProgressMax = selArr.Length
        wdb.ProgressMin = 0
        wdb.ProgressStep = 1
        wdb.ProgressValue = 0
        wdb.ProgressMsg = ""
        ' The main form is disabled while the wait dialog is shown, and the Finally block enables
        ' it again whatever happens.
        Me.Enabled = False
        wdb.Show()

        Try
            Dim blg() As blogList = New blogList(selArr.Length * 20) {}
            Dim blgNum As Integer = 0
            ' Counts the rows added. Because the grid was cleared above, this equals the index of
            ' the next row.
            Dim numChanged As Integer = 0

            For i = 0 To selArr.Length - 1

                wdb.SubMsg = "『" & selArr(i) & "』 の一覧を取得中"
                ' Lets the wait dialog repaint while this loop runs on the UI thread.
                Application.DoEvents()
                wdb.PerformStep()

                ' The account slot is the last character of the choice minus 1. Example: a choice
                ' ending in "2" uses slot 1 of the BlgPerData entry chosen by its prefix. Or
                ' evaluates all three tests, so a bad slot throws and the catch below ends the
                ' whole listing.
                If String.IsNullOrEmpty(m_SettingName.BlgPerData(blgIndexRe(selArr(i))).Id(Integer.Parse(selArr(i).Substring(selArr(i).Length - 1)) - 1)) Or _
                    String.IsNullOrEmpty(m_SettingName.BlgPerData(blgIndexRe(selArr(i))).UserName(Integer.Parse(selArr(i).Substring(selArr(i).Length - 1)) - 1)) Or _
                    String.IsNullOrEmpty(m_SettingName.BlgPerData(blgIndexRe(selArr(i))).Password(Integer.Parse(selArr(i).Substring(selArr(i).Length - 1)) - 1)) = True Then
                    Continue For
                End If
                Dim res() As blogList = _
                    blogListData(selArr(i), _
                                m_SettingName.BlgPerData(blgIndexRe(selArr(i))).Id(Integer.Parse(selArr(i).Substring(selArr(i).Length - 1)) - 1), _
                                m_SettingName.BlgPerData(blgIndexRe(selArr(i))).UserName(Integer.Parse(selArr(i).Substring(selArr(i).Length - 1)) - 1), _
                                m_SettingName.BlgPerData(blgIndexRe(selArr(i))).Password(Integer.Parse(selArr(i).Substring(selArr(i).Length - 1)) - 1), _
                                20)
                If Not (res Is Nothing) Then

                    For k = 0 To res.Length - 1
                        ' Skips entries whose date is Nothing, including the spare last slot that
                        ' blogListData leaves empty.
                        If Not res(k).blogDate Is Nothing Then
                            DGVBlogData.Rows.Add()
                            DGVBlogData.Rows(numChanged).Cells(0).Value = res(k).blogName
                            DGVBlogData.Rows(numChanged).Cells(1).Value = res(k).blogDate
                            DGVBlogData.Rows(numChanged).Cells(2).Value = res(k).blogTitle
                            DGVBlogData.Rows(numChanged).Cells(3).Value = res(k).blogHonbun
                            DGVBlogData.Rows(numChanged).Cells(4).Value = res(k).blogURL
                            DGVBlogData.Rows(numChanged).Cells(5).Value = res(k).blogNum
                            numChanged = numChanged + 1
                        End If
                    Next

                End If

            Next
            ' blogDate is a String field, so the sort compares the date text rather than date
            ' values.
            DGVBlogData.Sort(DGVBlogData.Columns(1), System.ComponentModel.ListSortDirection.Descending)

        Catch ex As Exception
            MsgBox("エラーが発生しました。" & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, "エラー")
            Call cLogger.LogWrite("エラー", cLogger.MessageType.Fatal, ex)
        Finally
            Activate()
            wdb.Close()
            Enabled = True
        End Try

    End Sub


    ''' <summary>
    ''' Calls getRecentPosts and turns each post struct into a blogList. It returns Nothing when the
    ''' endpoint key is unknown, when the server returns no posts, or on any failure; only
    ''' unexpected exceptions show a message. The endpoint key is blogName minus its last three
    ''' characters.
    ''' </summary>
    Public Function blogListData(ByVal blogName As String, ByVal blogID As String, ByVal userName As String, ByVal password As String, ByVal num As Integer)

        Dim proxy As ProxyBlogGet

        proxy = XmlRpcProxyGen.Create(GetType(ProxyBlogGet))

        'プロキシ取得
        If BlogItems(blogName.Substring(0, (blogName.Length - 3))) Is Nothing Then Return Nothing

        proxy.Url = CType(cProxy.proxyReturn(BlogItems(blogName.Substring(0, (blogName.Length - 3))), blogID, ""), String)


        Dim res As Object         'レスポンス定義

        Try

            res = proxy.getRecentPosts(blogID, userName, password, num)

            ' res is late-bound, so this and the key and value access below depend on the runtime
            ' type the proxy returns.
            If res.length = 0 Then
                Return Nothing
            End If


            Dim getInd(5) As Integer

            For j As Integer = 0 To res(0).keys.count - 1

                If res(0).keys(j) = "dateCreated" Then
                    getInd(0) = j
                ElseIf res(0).keys(j) = "title" Then
                    getInd(1) = j
                ElseIf res(0).keys(j) = "description" Then
                    getInd(2) = j
                ElseIf res(0).keys(j) = "link" Then
                    getInd(3) = j
                ElseIf res(0).keys(j) = "postid" Then
                    getInd(4) = j
                End If

            Next

            ' Sized with Length as the upper bound, so the last slot is never filled and
            ' ListPreview skips it.
            Dim obj(res.Length) As blogList

            For j As Integer = 0 To res.Length - 1
                obj(j).blogName = blogName

                ' The loop bound comes from the first post's key count, and each post's keys are
                ' then matched by name.
                For k As Integer = 0 To res(0).keys.count - 1

                    If res(j).keys(k) = "dateCreated" Then
                        obj(j).blogDate = res(j).Values(k)

                    ElseIf res(j).keys(k) = "title" Then
                        obj(j).blogTitle = res(j).Values(k)

                    ElseIf res(j).keys(k) = "description" Then
                        ' Under 100 characters the description is kept whole; otherwise only its
                        ' first 50 characters are kept. Example: an 80-character text stays 80,
                        ' and a 120-character text becomes 50.
                        If res(j).Values(k).ToString.Length < 100 Then
                            obj(j).blogHonbun = res(j).Values(k).ToString
                        Else
                            obj(j).blogHonbun = res(j).Values(k).ToString.Substring(0, 50)
                        End If

                    ElseIf res(j).keys(k) = "link" Then
                        obj(j).blogURL = res(j).Values(k)

                    ElseIf res(j).keys(k) = "postid" Then
                        obj(j).blogNum = res(j).Values(k)
                    End If
                Next

            Next


            Return obj

        Catch ex As CookComputing.XmlRpc.XmlRpcFaultException
            Return Nothing
        Catch ex As CookComputing.XmlRpc.XmlRpcServerException
            Return Nothing
        Catch ex As Exception
            MsgBox("エラーが発生しました。" & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, "エラー")
            Call cLogger.LogWrite("エラー", cLogger.MessageType.Fatal, ex)
            Return Nothing
        End Try


    End Function
    '認証のチェック
    Public Function blogNinshoCheck(ByVal blogName As String, ByVal blogID As String, ByVal userName As String, ByVal password As String, ByVal num As Integer)

        ' Uses blogName as the BlogItems key unchanged, unlike the other calls, which strip three
        ' characters. It returns True on success and False on an XML-RPC server exception, after a
        ' message; a fault or any other exception shows a message and returns Nothing.
        Dim proxy As ProxyBlogGet

        proxy = XmlRpcProxyGen.Create(GetType(ProxyBlogGet))

        'プロキシ取得

        proxy.Url = CType(cProxy.proxyReturn(BlogItems(blogName), blogID, ""), String)

        Try

            proxy.getRecentPosts(blogID, userName, password, num)
            Return True

        Catch ex As CookComputing.XmlRpc.XmlRpcFaultException
            MsgBox("認証できませんでした。", MsgBoxStyle.Exclamation, "認証エラー")
            Call cLogger.LogWrite("認証エラー(RPC障害)", cLogger.MessageType.Err, Nothing)
            Return Nothing

        Catch ex As CookComputing.XmlRpc.XmlRpcServerException
            ' For names with the prefix tested here, a server exception is reported as a wrong
            ' blog id.
            If blogName.StartsWith("JUGEM") = True Then

                MsgBox("ブログIDが間違っています。", MsgBoxStyle.Exclamation, "認証エラー")
                Call cLogger.LogWrite("認証エラー(JUGEM ブログID間違い)", cLogger.MessageType.Err, Nothing)
                Return False

            Else

                MsgBox("認証できませんでした。", MsgBoxStyle.Exclamation, "認証エラー")
                Call cLogger.LogWrite("認証エラー(" & blogName & ")", cLogger.MessageType.Err, Nothing)
                Return False

            End If
        Catch ex As Exception
            MsgBox("認証できませんでした。", MsgBoxStyle.Exclamation, "認証エラー")
            Call cLogger.LogWrite("認証エラー(その他)", cLogger.MessageType.Err, Nothing)
            Return Nothing
        End Try


    End Function

    ''' <summary>
    ''' Hands the current set to the settings dialog. On OK it stores the chosen name in the ini
    ''' and, in list mode (where btnPrevBlog is visible), reloads the list.
    ''' </summary>
    Private Sub btnNinshoSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNinshoSettings.Click

        Dim frmSt As frmBlogSettings
        frmSt = New frmBlogSettings

        Try
            frmSt.setData = m_SettingName
            frmSt.StartPosition = FormStartPosition.CenterParent

            If frmSt.ShowDialog() = Windows.Forms.DialogResult.OK Then

                m_SettingName = frmSt.setData
                If Not m_SettingName Is Nothing Then
                    PutIni("blog", "SettingName", m_SettingName.SettingName, DirName & Environment.MachineName & "-" & Environment.UserName & "sns.ini")
                Else
                    PutIni("blog", "SettingName", "", DirName & Environment.MachineName & "-" & Environment.UserName & "sns.ini")
                End If
                If btnPrevBlog.Visible = True Then ListPreview()
            End If
            ' Runs whatever the dialog returned, so after Cancel the set is still whatever the
            ' dialog's setData holds.
            m_SettingName = frmSt.setData
        Catch ex As Exception
            MsgBox("認証設定画面を開けませんでした", MsgBoxStyle.Exclamation, "エラー")
            Call cLogger.LogWrite("認証設定画面表示失敗", cLogger.MessageType.Fatal, ex)
        Finally
            If Not (frmSt Is Nothing) Then
                frmSt.Dispose()
            End If
            ' In Finally, so the label is updated even after a failure.
            Call SettingNameLabel()
        End Try

    End Sub

    Private Sub btnTempSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTempSettings.Click

        ' Kept because templateSetting resets the combo, and its change event overwrites the body
        ' and the image list; both are restored at the end.
        Dim honbun As String = txtHonbun.Text
        Dim pics() As Object = picFilePath
        Dim frmSt As frmTemplate
        frmSt = New frmTemplate

        Try
            Dim res As String = ""

            With frmSt
                .Items = EachItems
                .Tags = HtmlTagItems
                .ServiceName = "blog"
                res = CStr(.ShowDialog(Me))
            End With

            ' フォームに設定を戻す
            Dim xmlAllDatas() As XMLDatablg = XMLData.XMLReader("")
            If Not xmlAllDatas Is Nothing Then
                For Each setdata As XMLDatablg In xmlAllDatas
                    If setdata.SettingName = res Then
                        m_SettingName = setdata
                        Exit For
                    End If
                Next
            End If
            Call templateSetting()
            txtHonbun.Text = honbun
            picFilePath = pics

        Catch ex As Exception
            MsgBox("テンプレート設定画面を開けませんでした", MsgBoxStyle.Exclamation, "エラー")
            Call cLogger.LogWrite("テンプレート設定画面表示失敗", cLogger.MessageType.Fatal, ex)
        Finally
            If Not (frmSt Is Nothing) Then
                frmSt.Dispose()
            End If
        End Try


    End Sub

    '閉じるボタンをクリック
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        Me.Close()

    End Sub

    'DataGridの全行選択描写
    Private Sub DGVBlogData_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles DGVBlogData.Paint

        ' Set on every paint, so full-row selection holds even if something else changes the mode.
        DGVBlogData.SelectionMode = DataGridViewSelectionMode.FullRowSelect

    End Sub

    'Datagridで複数行処理（ダブルクリック）
    Private Sub DgvDoubleClick()

        ' Records the index of the selected row. A second selected row shows a warning and stops
        ' the scan. Either way the form switches to compose mode with btnChoose disabled.
        Dim sel As Integer = -1
        For Each ro As DataGridViewRow In DGVBlogData.SelectedRows
            If sel <> -1 Then
                MsgBox("複数行選択されています", MsgBoxStyle.Exclamation, "複数行選択")
                Exit For
            End If
            sel = ro.Index
        Next

        'コントロールの可視状態を切り替える
        ControlSet(True)

        ' 選択と編集を使用不可
        btnChoose.Enabled = False


    End Sub

    'Datagridで複数行処理（削除）
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        ' Each selected row is deleted with the credentials that its column 0 choice resolves to
        ' and the post id in column 5. The list is then reloaded.
        If DGVBlogData.SelectedRows.Count < 1 Then Exit Sub
        If MsgBox(DGVBlogData.SelectedRows.Count & "件削除します。よろしいでしょうか？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "削除確認") = MsgBoxResult.No Then Exit Sub

        If DGVBlogData.SelectedRows.Count > 0 Then

            Dim wdb As New WaitDialog

            Try
                wdb.Owner = Me
                wdb.MainMsg = "選択された日記を削除中です……"
                wdb.ProgressMax = DGVBlogData.SelectedRows.Count
                wdb.ProgressMin = 0
                wdb.ProgressStep = 1
                wdb.ProgressValue = 0
                wdb.ProgressMsg = ""
                Me.Enabled = False
                wdb.Show()

                Dim idx As Integer = 1

                ' blogListDel catches its own errors, so one failed delete shows a message, the
                ' loop goes on, and the completion message still appears.
                For Each ro As DataGridViewRow In DGVBlogData.SelectedRows
                    wdb.SubMsg = idx & "件目削除中です。"
                    Application.DoEvents()
                    wdb.PerformStep()
                    idx = idx + 1
                    blogListDel(DGVBlogData(0, ro.Index).Value, m_SettingName.BlgPerData(blgIndexRe(DGVBlogData(0, ro.Index).Value)).Id(Integer.Parse(DGVBlogData(0, ro.Index).Value.ToString.Substring(DGVBlogData(0, ro.Index).Value.ToString.Length - 1) - 1)), m_SettingName.BlgPerData(blgIndexRe(DGVBlogData(0, ro.Index).Value)).UserName(Integer.Parse(DGVBlogData(0, ro.Index).Value.ToString.Substring(DGVBlogData(0, ro.Index).Value.ToString.Length - 1) - 1)), m_SettingName.BlgPerData(blgIndexRe(DGVBlogData(0, ro.Index).Value)).Password(Integer.Parse(DGVBlogData(0, ro.Index).Value.ToString.Substring(DGVBlogData(0, ro.Index).Value.ToString.Length - 1) - 1)), DGVBlogData(5, ro.Index).Value)
                Next

                MsgBox("削除しました。", MsgBoxStyle.Information, "削除完了")

            Catch ex As Exception
                MsgBox("エラーが発生しました。" & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, "削除失敗")
                Call cLogger.LogWrite("削除失敗", cLogger.MessageType.Fatal, ex)
            Finally
                Activate()
                wdb.Close()
                Enabled = True
            End Try
        End If
        ' Runs after both success and failure, so the grid shows what is actually left on the
        ' servers.
        ListPreview()
    End Sub

    '1行削除APIを利用してデータを削除
    Private Sub blogListDel(ByVal blogName As String, ByVal blogID As String, ByVal userName As String, ByVal password As String, ByVal num As String)

        ' Resolves the endpoint from the choice name minus three characters and calls deletePost
        ' with an empty application key. Errors are shown and logged here and never reach the
        ' caller.
        Dim proxy As ProxyDeletePost

        proxy = XmlRpcProxyGen.Create(GetType(ProxyDeletePost))

        'プロキシ取得
        proxy.Url = CType(cProxy.proxyReturn(BlogItems(blogName.Substring(0, (blogName.Length - 3))), blogID, ""), String)

        Try

            proxy.deletePost("", num, userName, password, True)

        Catch ex As Exception
            MsgBox("エラーが発生しました。" & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, "エラー")
            Call cLogger.LogWrite("エラー", cLogger.MessageType.Fatal, ex)
        End Try

    End Sub

    ''' <summary>
    ''' フォームのコントロールの可視を切り替える
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ControlSet(ByVal flg As Boolean)

        ' True gives compose mode: editors, tag and image tools and send controls shown, and the
        ' list grid, paging links and delete and selection buttons hidden. False gives the
        ' reverse. Controls tied to the command-line data (btnBukken, lblBukken, lstBukken) stay
        ' hidden whenever btnTempSettings is disabled. Matching uses the exact control type, so a
        ' subclass of Button or TextBox falls through untouched.
        Dim ctrl() As Control
        ctrl = GetAllControls(Me)

        For Each C As Control In ctrl

            If C.GetType Is GetType(Button) Then
                If C.Name = "btnChoose" Or C.Name = "btnClear" Or C.Name = "btnHtmlTag" Or C.Name = "btnPic" Or C.Name = "btnPreview" Or C.Name = "btnSend" Or C.Name = "btnSecret" Or C.Name = "btnJugemAdjust" Then
                    C.Visible = flg
                ElseIf C.Name = "btnBukken" Then
                    ' btnTempSettings is enabled only when StartUpCheck found a command-line file,
                    ' so it serves as the flag for that data.
                    If btnTempSettings.Enabled Then
                        C.Visible = flg
                    Else
                        C.Visible = False
                    End If
                ElseIf C.Name = "btnTemplateSentaku" Then
                    If btnTempSettings.Enabled Then
                        C.Visible = flg
                    Else
                        ' Without the command-line data this button keeps following the mode for
                        ' visibility but cannot be clicked.
                        C.Enabled = False
                        C.Visible = flg
                    End If
                ElseIf C.Name = "btnDelete" Or C.Name = "btnPrevBlog" Or C.Name = "btnSentaku" Then
                    C.Visible = Not flg
                ElseIf C.Name = "btnClose" Or C.Name = "btnEdit" Or C.Name = "btnNew" Or C.Name = "btnNinshoSettings" Or C.Name = "btnTempSettings" Then
                Else
                    ' Any other Button is hidden in both modes.
                    C.Visible = False
                End If

            ElseIf C.GetType Is GetType(TextBox) Then
                If C.Name = "txtDai" Or C.Name = "txtHonbun" Then
                    C.Visible = flg
                End If

            ElseIf C.GetType Is GetType(Label) Then

                If C.Name = "lblDai" Or C.Name = "lblHonbun" Or C.Name = "lblHtmlTag" Then
                    C.Visible = flg
                ElseIf C.Name = "lblBukken" Then
                    If btnTempSettings.Enabled Then
                        lblBukken.Visible = flg
                    Else
                        lblBukken.Visible = False
                    End If
                ElseIf C.Name = "lblKensu" Or C.Name = "lblNum" Then
                    C.Visible = Not flg
                End If

            ElseIf C.GetType Is GetType(ComboBox) Then

                If C.Name = "cmbKensu" Then
                    C.Visible = Not flg
                End If
            ElseIf C.GetType Is GetType(DataGridView) Then

                If C.Name = "DGVBlogData" Then
                    C.Visible = Not flg
                End If
            ElseIf C.GetType Is GetType(SplitContainer) Then

                C.Visible = True

            ElseIf C.GetType Is GetType(Panel) Then


                If C.Name = "pnlEdit" Then
                    C.Visible = flg
                End If

            ElseIf C.GetType Is GetType(ListBox) Then

                If C.Name = "lstHtmlTag" Then
                    C.Visible = flg
                ElseIf C.Name = "lstBukken" Then
                    If btnTempSettings.Enabled Then
                        C.Visible = flg
                    Else
                        C.Visible = False
                    End If
                End If

            ElseIf C.GetType Is GetType(LinkLabel) Then

                If C.Name = "lnkAfter" Or C.Name = "lnkBefore" Then
                    C.Visible = Not flg
                End If

            End If

        Next

    End Sub

    '全てのコントロールの配列を返す関数
    Private Function GetAllControls(ByVal top As Control) As Control()
        ' Walks the control tree depth first. Each control is followed by all of its descendants,
        ' so nested panels and split containers are covered.
        Dim allChildren As ArrayList = New ArrayList()

        Dim chctrl As Control
        For Each chctrl In top.Controls
            ' 子コントロールを追加する
            allChildren.Add(chctrl)

            ' 再帰的に子コントロールを追加する
            allChildren.AddRange(GetAllControls(chctrl))
        Next chctrl

        Return CType(allChildren.ToArray(GetType(Control)), Control())

    End Function

    Private Sub txtDai_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDai.TextChanged

    End Sub
    ''' <summary>
    ''' Every edit rewrites the preview file, but only while the preview window is open.
    ''' </summary>
    Private Sub txtHonbun_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHonbun.TextChanged
        '入力中に本文を閲覧しているブラウザに反映
        Call blgPreview()
    End Sub

    Private Sub blgPreview()

        ' Builds a small HTML page from the title and body, writes it to test.html in DirName as
        ' Shift-JIS (overwriting it), and points the preview window at it.
        If _frmBrowserInstance Is Nothing Then Exit Sub
        If _frmBrowserInstance.Visible = False Then Exit Sub

        Try
            Dim s As String = "<HEAD>" & vbNewLine
            s = s & "<TITLE>" & vbNewLine
            s = s & txtDai.Text & vbNewLine
            s = s & "</TITLE>" & vbNewLine
            s = s & "</HEAD>" & vbNewLine
            s = s & "<BODY>" & vbNewLine
            ' Same conversions as posting: CRLF becomes <br> and ㎡ becomes m&sup2;.
            s = s & specialStrRep(txtHonbun.Text.Replace(vbNewLine, "<br>") & vbNewLine)
            s = s & "</BODY>" & vbNewLine
            s = s & "</HTML>"

            Dim f As New StreamWriter(DirName & "test.html", False, System.Text.Encoding.GetEncoding("shift_jis"))
            f.Write(s)
            f.Close()

            '作ったHTMLファイルをプレビュー画面で開く
            _frmBrowserInstance.urlGet(DirName & "test.html")

        Catch ex As Exception
            MsgBox("エラーが発生し、プレビュー画面を表示できませんでした。" & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, "エラー")
            ' Dropping the reference stops later edits from retrying the preview until the button
            ' is pressed again.
            If Not (_frmBrowserInstance Is Nothing) Then _frmBrowserInstance = Nothing
            Call cLogger.LogWrite("プレビュー画面表示失敗", cLogger.MessageType.Fatal, ex)
        End Try

    End Sub

    Private Sub btnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreview.Click

        ' A visible preview window is reused as is. A hidden one is disposed and replaced.
        If Not (_frmBrowserInstance Is Nothing) Then

            If _frmBrowserInstance.Visible = False Then
                _frmBrowserInstance.Dispose()
                _frmBrowserInstance = Nothing
            Else
                Exit Sub
            End If
        End If

        _frmBrowserInstance = New frmBrowser
        _frmBrowserInstance.Visible = True
        blgPreview()

    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        '入力がないならば何もしない
        If String.IsNullOrEmpty(txtDai.Text) And String.IsNullOrEmpty(txtHonbun.Text) Then Exit Sub

        If MsgBox("件名と本文をクリアします。よろしいですか？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "クリア確認") = MsgBoxResult.Yes Then
            txtDai.Text = ""
            txtHonbun.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Each snippet is one line except the two list snippets. Those have exactly three lines, an
    ''' opening tag, an item line with "test" and a closing tag, which is the shape btnHtmlTag_Click
    ''' splits on.
    ''' </summary>
    Private Sub HtmlTagSetting()

        HtmlTagItems.Add("文字サイズ大", "<font size=""7"">test</font>")
        HtmlTagItems.Add("文字サイズ中", "<font size=""5"">test</font>")
        HtmlTagItems.Add("文字サイズ小", "<font size=""1"">test</font>")
        HtmlTagItems.Add("リンク", "<a href=""test"">test</a>")
        HtmlTagItems.Add("強調", "<strong>test</strong>")
        HtmlTagItems.Add("斜体", "<i>test</i>")
        HtmlTagItems.Add("打消", "<s>test</s>")
        HtmlTagItems.Add("下線", "<u>test</u>")
        HtmlTagItems.Add("水平線", "<hr>")
        HtmlTagItems.Add("画像表示", "<img src=""test"" alt="""">")
        HtmlTagItems.Add("箇条書き", "<ul>" & vbCrLf & "<li>test</li>" & vbCrLf & "</ul>")
        HtmlTagItems.Add("箇条書き(数字)", "<ol>" & vbCrLf & "<li>test</li>" & vbCrLf & "</ol>")
        HtmlTagItems.Add("点滅表示", "<Blink>test</Blink>")
        HtmlTagItems.Add("マーカー", "<Marquee>test</Marquee>")
        HtmlTagItems.Add("上付き文字", "<Sup>test</Sup>")
        HtmlTagItems.Add("下付き文字", "<Sub>test</Sub>")
        HtmlTagItems.Add("赤色文字", "<font Color = ""red"">test</font>")
        HtmlTagItems.Add("青色文字", "<font Color = ""blue"">test</font>")
        HtmlTagItems.Add("白色文字", "<font Color = ""white"">test</font>")

        ' The list box shows the labels in the order they were added, and btnHtmlTag_Click looks
        ' the selected label up again by name.
        For i = 0 To HtmlTagItems.Count - 1
            lstHtmlTag.Items.Add(HtmlTagItems.Keys(i))
        Next

    End Sub

    Private Sub btnChoose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChoose.Click


        ' The selection dialog needs a credential set to offer accounts from.
        If m_SettingName Is Nothing Then
            MsgBox("認証設定がありません。" & vbNewLine & "認証設定を選択してください。", MsgBoxStyle.Exclamation, "認証設定がありません")
            Exit Sub
        End If

        Dim frmSt As frmBlogSentaku
        frmSt = New frmBlogSentaku
        With frmSt
            .StartPosition = FormStartPosition.CenterParent
            .setName = m_SettingName
            .ShowDialog()
            .Dispose()
        End With

    End Sub

    ''' <summary>
    ''' Posts the title and body to each blog in ChooseBlog. It collects one result line per blog
    ''' and shows them together at the end. Any exception that escapes the helpers ends the whole
    ''' loop.
    ''' </summary>
    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click

        Dim sel As String = GetIni("blog", "ChooseBlog", "", DirName & Environment.MachineName & "-" & Environment.UserName & "sns.ini")
        If String.IsNullOrEmpty(sel) Then
            MsgBox("送信ブログ設定がありません。ブログ選択設定ボタンをクリックし送信したいブログを選んでください。", MsgBoxStyle.Information, "ブログ設定未選択")
            Exit Sub
        End If

        If m_SettingName Is Nothing OrElse m_SettingName.BlgPerData Is Nothing Then
            MsgBox("送信ブログ設定がありません。ブログ選択設定ボタンをクリックし送信したいブログを選んでください。", MsgBoxStyle.Information, "送信ブログ未選択")
            Exit Sub
        End If

        If String.IsNullOrEmpty(txtDai.Text) Then
            MsgBox("件名が入力されていません。件名を入力してから送信してください。", MsgBoxStyle.Information, "件名未入力")
            Exit Sub
        End If

        Dim wdb As New WaitDialog
        Try
            Dim selArr() As String = sel.Split(","c)
            Dim s As String
            Dim okFlg As Boolean = True
            Dim rstMsg As String = String.Empty

            wdb.Owner = Me
            wdb.MainMsg = "ブログ投稿中です……"
            wdb.ProgressMax = selArr.Length - 1
            wdb.ProgressMin = 0
            wdb.ProgressStep = 1
            wdb.ProgressValue = 0
            wdb.ProgressMsg = ""
            Me.Enabled = False
            wdb.Show()

            ' Declared and set to 0 here only.
            Dim sntDtIdx As Integer = 0

            ' A choice with a missing id, user name or password is skipped with a three-second
            ' message. A choice with no endpoint is skipped with no message and no progress step.
            For i = 0 To selArr.Length - 1
                If String.IsNullOrEmpty(m_SettingName.BlgPerData(blgIndexRe(selArr(i))).Id(Integer.Parse(selArr(i).Substring(selArr(i).Length - 1)) - 1)) Or _
                    String.IsNullOrEmpty(m_SettingName.BlgPerData(blgIndexRe(selArr(i))).UserName(Integer.Parse(selArr(i).Substring(selArr(i).Length - 1)) - 1)) Or _
                    String.IsNullOrEmpty(m_SettingName.BlgPerData(blgIndexRe(selArr(i))).Password(Integer.Parse(selArr(i).Substring(selArr(i).Length - 1)) - 1)) = True Then

                    wdb.SubMsg = "『" & selArr(i) & "』 の設定がなかったのでスキップします"
                    Application.DoEvents()
                    wdb.PerformStep()
                    ' Blocks the UI thread so that the skip message stays readable.
                    System.Threading.Thread.Sleep(3000)

                Else

                    'プロキシ取得
                    If BlogItems(selArr(i).Substring(0, (selArr(i).Length - 3))) Is Nothing Then
                        Continue For
                    End If

                    ' Reset for each blog, because blogPicSend and blogSend only ever set it to
                    ' False.
                    okFlg = True

                    wdb.SubMsg = "『" & selArr(i) & "』 に送信中"
                    Application.DoEvents()
                    wdb.PerformStep()

                    ' Returns the body with each uploaded image path replaced by its URL. When an
                    ' upload fails, okFlg turns False and this blog's post is not sent.
                    s = blogPicSend(selArr(i), _
                                    m_SettingName.BlgPerData(blgIndexRe(selArr(i))).Id(Integer.Parse(selArr(i).Substring(selArr(i).Length - 1)) - 1), _
                                    m_SettingName.BlgPerData(blgIndexRe(selArr(i))).UserName(Integer.Parse(selArr(i).Substring(selArr(i).Length - 1)) - 1), _
                                    m_SettingName.BlgPerData(blgIndexRe(selArr(i))).Password(Integer.Parse(selArr(i).Substring(selArr(i).Length - 1)) - 1), _
                                    txtHonbun.Text, okFlg)

                    If okFlg = False Then
                        If Not String.IsNullOrEmpty(rstMsg) Then rstMsg = rstMsg & vbCrLf
                        rstMsg = rstMsg & "『" & selArr(i) & "』 画像送信ができませんでした。"
                    ElseIf okFlg = True Then

                        '特殊文字置き換え
                        s = specialStrRep(s)
                        blogSend(selArr(i), _
                                    m_SettingName.BlgPerData(blgIndexRe(selArr(i))).Id(Integer.Parse(selArr(i).Substring(selArr(i).Length - 1)) - 1), _
                                    m_SettingName.BlgPerData(blgIndexRe(selArr(i))).UserName(Integer.Parse(selArr(i).Substring(selArr(i).Length - 1)) - 1), _
                                    m_SettingName.BlgPerData(blgIndexRe(selArr(i))).Password(Integer.Parse(selArr(i).Substring(selArr(i).Length - 1)) - 1), _
                                    s, okFlg)

                        If okFlg = True Then
                            If Not String.IsNullOrEmpty(rstMsg) Then rstMsg = rstMsg & vbCrLf
                            rstMsg = rstMsg & "『" & selArr(i) & "』 送信に成功しました。"
                        Else
                            If Not String.IsNullOrEmpty(rstMsg) Then rstMsg = rstMsg & vbCrLf
                            rstMsg = rstMsg & "『" & selArr(i) & "』 送信に失敗しました。"
                        End If
                    End If
                End If
            Next

            MsgBox("終了しました。" & vbCrLf & rstMsg, MsgBoxStyle.Information, "完了")

        Catch ex As Exception
            MsgBox("送信に失敗しました。", MsgBoxStyle.Exclamation, "送信失敗")
            Call cLogger.LogWrite("送信失敗", cLogger.MessageType.Fatal, ex)
        Finally
            Activate()
            wdb.Close()
            Enabled = True

        End Try


    End Sub

    ' 禁止文字を置き換える(㎡ が非表示になるため、m&sup2;に変換)
    Private Function specialStrRep(ByVal honbun As String) As String
        ' Empty and Nothing come back unchanged. Otherwise every ㎡ becomes m&sup2;.
        If String.IsNullOrEmpty(honbun) Then Return honbun
        Return honbun.Replace("㎡", "m&sup2;")
    End Function

    ''' <summary>
    ''' Builds the post, sets its time, and calls newPost with publish True. An exception sets okFlg
    ''' to False, after a message, for btnSend_Click's result list.
    ''' </summary>
    Private Sub blogSend(ByVal blogName As String, ByVal blogID As String, ByVal userName As String, ByVal password As String, ByRef honbun As String, ByRef okFlg As Boolean)

        Dim proxy As ProxyBlogPost

        proxy = XmlRpcProxyGen.Create(GetType(ProxyBlogPost))

        'プロキシ取得
        proxy.Url = CType(cProxy.proxyReturn(BlogItems(blogName.Substring(0, (blogName.Length - 3))), blogID, ""), String)

        Dim body As New content
        ' The base time comes from timeAdjust. For names with the prefix tested below, the
        ' JugemAdjust hours from the ini are added on top. Example: a JugemAdjust of -1 with a +9
        ' base gives local time plus 8 hours.
        body.dateCreated = timeAdjust(blogName)

        ' Read before the Try, so a non-numeric value throws into btnSend_Click's catch and ends
        ' the whole send loop.
        Dim tmAdjust As Long = GetIni("blog", "JugemAdjust", "0", DirName & Environment.MachineName & "-" & Environment.UserName & "sns.ini")
        If blogName.StartsWith("JUGEM") And tmAdjust <> 0 Then
            body.dateCreated = DateAdd(DateInterval.Hour, tmAdjust, body.dateCreated)
        End If

        ' CRLF becomes <br> here rather than in btnSend_Click, and the preview applies the same
        ' conversion.
        body.description = honbun.Replace(vbNewLine, "<br>")

        body.title = txtDai.Text
        Dim res As String         'レスポンス定義

        Try
            res = proxy.newPost(blogID, userName, password, body, True)
            ' An empty post id only shows a message. okFlg is not changed, so btnSend_Click still
            ' lists this blog as sent.
            If String.IsNullOrEmpty(res) Then MsgBox("送信に失敗しました。", MsgBoxStyle.Exclamation, "送信失敗")
        Catch ex As Exception
            MsgBox("エラーが発生しました。" & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, "エラー")
            okFlg = False
            Call cLogger.LogWrite("エラー", cLogger.MessageType.Fatal, ex)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Shifts the post time by +9 hours for names starting with the first prefix tested and by -9
    ''' hours for the second; every other name gets local time. Example: at 10:00 local the results
    ''' are 19:00, 01:00 and 10:00.
    ''' </summary>
    Private Function timeAdjust(ByVal blogName As String) As DateTime

        '時間補正 JUGEM 
        If blogName.StartsWith("JUGEM") Then
            Return DateAdd(DateInterval.Hour, 9, Now())
        ElseIf blogName.StartsWith("ウェブリ") Then
            Return DateAdd(DateInterval.Hour, -9, Now())
        Else
            Return Now
        End If
    End Function

    ''' <summary>
    ''' Uploads one image through newMediaObject and returns the URL field of the reply. On failure
    ''' it returns an empty string and sets okflg to False.
    ''' </summary>
    Private Function picSend(ByVal blogName As String, _
                             ByVal blogID As String, _
                             ByVal userName As String, _
                             ByVal password As String, _
                             ByVal fn As String, _
                             ByRef okflg As Boolean) As Object

        ' picFile is a structure, so its type stays Nothing for an extension not listed below.
        ' FilePathAdd admits only these five extensions.
        Dim picFile As blgfile
        Dim pro As sendPic
        Dim tmp As String

        pro = CookComputing.XmlRpc.XmlRpcProxyGen.Create(GetType(sendPic))
        tmp = String.Empty

        Try
            pro.Url = CType(cProxy.proxyReturn(BlogItems(blogName.Substring(0, (blogName.Length - 3))), blogID, ""), String)

            Dim buf As Byte()
            Dim f As FileStream
            Dim resStruct As XmlRpcStruct

            ' 画像の種類を判定(BMPはJpegに変換)
            If StrConv(Path.GetExtension(fn), VbStrConv.Lowercase) = ".jpg" Or StrConv(Path.GetExtension(fn), VbStrConv.Lowercase) = ".jpeg" Then
                picFile.type = "image/jpeg"

            ElseIf StrConv(Path.GetExtension(fn), VbStrConv.Lowercase) = ".png" Then
                picFile.type = "image/png"

            ElseIf StrConv(Path.GetExtension(fn), VbStrConv.Lowercase) = ".gif" Then
                picFile.type = "image/gif"

            ElseIf StrConv(Path.GetExtension(fn), VbStrConv.Lowercase) = ".bmp" Then

                ' A BMP file is re-encoded as a JPEG in DirName under the same base name and sent
                ' with the JPEG type. The temporary file is deleted after success and after
                ' failure alike.
                picFile.type = "image/jpeg"

                Dim bmpImg As New Bitmap(fn)
                fn = DirName & Path.GetFileNameWithoutExtension(fn) & ".jpg"
                tmp = fn
                ' Saved through a FileStream: under Mono only managed file access takes DirName's "\" as "/".
                Using jpg As New FileStream(fn, FileMode.Create)
                    bmpImg.Save(jpg, ImageFormat.Jpeg)
                End Using
                bmpImg.Dispose()
            End If

            f = New FileStream(fn, FileMode.Open, FileAccess.Read)
            ' An upper bound of Length-1 gives exactly Length bytes. Example: a 1000-byte file
            ' fills indexes 0 to 999 in a single Read.
            ReDim buf(CInt(f.Length - 1))
            f.Read(buf, 0, CInt(f.Length))

            f.Close()

            picFile.bits = buf
            picFile.name = Path.GetFileName(fn)

            resStruct = DirectCast(pro.sendPicFile(blogID, userName, password, picFile), XmlRpcStruct)

            If Not String.IsNullOrEmpty(tmp) Then File.Delete(tmp)

            Return resStruct.Item("url")

        Catch ex As Exception
            MsgBox("エラーが発生しました。" & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, "エラー")
            okflg = False
            Call cLogger.LogWrite("エラー", cLogger.MessageType.Fatal, ex)
            If Not String.IsNullOrEmpty(tmp) Then File.Delete(tmp)
            Return ""
        End Try


    End Function

#Region "画像送信用"
    <XmlRpcUrl("")> _
    Public Interface sendPic
        Inherits IXmlRpcProxy
        ' sendPic
        <XmlRpcMethod("metaWeblog.newMediaObject")> _
        Function sendPicFile(ByVal blogid As String, ByVal username As String, ByVal password As String, ByVal file As blgfile) As Object
    End Interface

    ''' <summary>
    ''' Serialized by XML-RPC.NET as a struct with members name, type and bits, where bits goes out
    ''' as base64.
    ''' </summary>
    Public Structure blgfile
        Public name As String
        Public type As String
        Public bits() As Byte
    End Structure

#End Region

#Region "ユーザー・ブログ情報取得用"

    ''' <summary>
    ''' Same pattern as the proxies above: the empty URL is replaced before each call.
    ''' </summary>
    <XmlRpcUrl("")> _
    Public Interface GetUserInfo
        Inherits IXmlRpcProxy
        ' blogger.getUserInfo
        <XmlRpcMethod("blogger.getUserInfo")> _
        Function getUserInfo(ByVal appkey As String, ByVal username As String, ByVal password As String) As Object
    End Interface

    <XmlRpcUrl("")> _
    Public Interface GetUserBlogs
        Inherits IXmlRpcProxy
        ' blogger.getUserBlogs
        <XmlRpcMethod("blogger.getUserBlogs")> _
        Function getUserBlogs(ByVal appkey As String, ByVal username As String, ByVal password As String) As Object
    End Interface

#End Region


#Region "未使用(?)XML-RPC"


    <XmlRpcUrl("")> _
    Public Interface getCommentCount
        Inherits IXmlRpcProxy
        ' blogger.getCommentCount
        <XmlRpcMethod("blogger.getCommentCount")> _
        Function getCommentCount(ByVal postid As String) As Object
    End Interface

#End Region




    Private Sub btnSentaku_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSentaku.Click

        DgvDoubleClick()

    End Sub

    '@dreamから起動されているかチェック
    Private Sub StartUpCheck()

        ' Command returns the whole argument string, which is treated as one file path. With no
        ' arguments the template features are switched off, and DirName becomes B_SNS\ if that
        ' folder exists, else SNS\; with neither, the form closes.
        If String.IsNullOrEmpty(Command) Then
            'SNSの@dreamから起動されていない
            lblAttention.Text = "＠dreamから起動されていないので" & vbNewLine & "テンプレートが使用できません。"
            cmbTemp.Visible = False
            btnTempSettings.Enabled = False
            lblBukken.Visible = False
            lstBukken.Visible = False
            btnBukken.Visible = False

            If Directory.Exists(FilePathSet(Application.StartupPath) & "B_SNS\") = True Then
                DirName = FilePathSet(Application.StartupPath) & "B_SNS\"
            ElseIf Directory.Exists(FilePathSet(Application.StartupPath) & "SNS\") = True Then
                DirName = FilePathSet(Application.StartupPath) & "SNS\"
            Else
                MsgBox("設定ディレクトリがありません。一度＠dreamから起動してください。", MsgBoxStyle.Exclamation, "エラー")
                Me.Close()
            End If

        Else

            If System.IO.File.Exists(Command) = True Then
                'SNSの@dreamから起動されている

                ' @dreamからコマンドラインで渡される一時ファイルを読み込む
                EachItems = clsDataCreate.StartUp(Command)


                ' The file name must have at least two characters. A "B_" prefix selects the B_SNS
                ' folder and anything else the SNS folder.
                If System.IO.Path.GetFileName(Command).Substring(0, 2) = "B_" Then
                    DirName = FilePathSet(Application.StartupPath) & "B_SNS\"
                Else
                    DirName = FilePathSet(Application.StartupPath) & "SNS\"

                End If

                If Directory.Exists(DirName) = False Then Directory.CreateDirectory(DirName)

                lblAttention.Text = ""

                ' 渡された項目をリストボックスに格納
                lstBukken.Items.Clear()
                For i = 0 To EachItems.Count() - 1
                    lstBukken.Items.Add(EachItems.Keys(i))
                Next

            Else
                MsgBox("ファイルが見つかりませんでした。" & vbNewLine & "再度＠dreamから起動してください。", MsgBoxStyle.Exclamation, "エラー")
                Me.Close()
            End If


        End If


    End Sub

    '定形テンプレートコンボボックス選択変更
    Private Sub cmbTemp_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTemp.SelectedIndexChanged

        ' Finds the first "blog" template whose name equals the combo text and replaces the whole
        ' body with the result of CreateHonbun. With no match, an empty template is used, and that
        ' also clears picFilePath.
        Dim tp() As XMLTemplate = XMLData.TempReader("")
        If tp Is Nothing Then Exit Sub

        Dim s As String = ""

        For Each tm As XMLTemplate In tp
            If tm.ServiceName = "blog" And tm.SettingName = cmbTemp.Text Then
                s = tm.Tempcontent
                Exit For
            End If
        Next

        txtHonbun.Text = CreateHonbun(s)

    End Sub

    ''' <summary>
    ''' Adds a path only when its extension is .jpg, .jpeg, .gif, .png or .bmp and it is not listed
    ''' yet. Example: with picFilePath Nothing, ReDim Preserve with bound 0 creates a one-element
    ''' array; with two entries, a third path is added at index 2.
    ''' </summary>
    Private Sub FilePathAdd(ByVal filePath As String)

        Dim ext As String = StrConv(Path.GetExtension(filePath), VbStrConv.Lowercase)

        '隠し画像登録（.jpg;*.jpeg;*.gif;*.png;*.bmpのみ登録）
        If ext = ".jpg" Or ext = ".jpeg" Or ext = ".gif" Or ext = ".png" Or ext = ".bmp" Then
            If picFilePath Is Nothing Then

                ReDim Preserve picFilePath(0)
                picFilePath(0) = filePath

            Else

                For q = 0 To picFilePath.Length - 1
                    If picFilePath(q) = filePath Then Exit Sub
                Next

                ReDim Preserve picFilePath(picFilePath.Length)
                picFilePath(picFilePath.Length - 1) = filePath
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces every "[[ %key% ]]" placeholder with its EachItems value, registers values that are
    ''' existing files found in the result, then turns LF into CRLF for the text box. Example: "a"
    ''' &amp; vbLf &amp; "b" becomes "a" &amp; vbCrLf &amp; "b".
    ''' </summary>
    Private Function CreateHonbun(ByVal template As String)

        '隠し画像用配列を初期化
        picFilePath = Nothing

        For i = 0 To EachItems.Count() - 1

            '本文作成
            template = template.Replace("[[ %" & EachItems.Keys(i) & "% ]]", EachItems(i))

            '遅いかもしれない
            If System.IO.File.Exists(EachItems(i)) AndAlso template.IndexOf(EachItems(i)) >= 0 Then

                ' The file check runs after the replacement, so a path counts whether it came from
                ' a placeholder or was already in the template.
                Call FilePathAdd(EachItems(i))

            End If

        Next

        ' 改行を置き換える
        Dim s As String = template.Replace(vbLf, vbNewLine)

        Return s


    End Function

    ''' <summary>
    ''' Inserts the selected snippet at the caret. A one-line snippet replaces the selection and
    ''' wraps the selected text. A multi-line snippet with no selection is inserted with "test"
    ''' removed, at the caret. With a selection, each non-empty selected line becomes its own item
    ''' line.
    ''' </summary>
    Private Sub btnHtmlTag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHtmlTag.Click

        'タグのリストが選択されていない時はメッセージを出して終了
        If lstHtmlTag.SelectedIndex < 0 Then
            MsgBox("選択してから追加してください。", MsgBoxStyle.Exclamation, "タグ未選択")
            Exit Sub
        End If

        'まず本文の現在のカーソル位置を保持
        Dim i As Integer
        i = txtHonbun.SelectionStart

        'メニューの選択項目内容を退避
        Dim tmp() As String = HtmlTagItems.GetValues(lstHtmlTag.SelectedItem)

        If tmp(0).IndexOf(vbCrLf) < 0 Then

            ' Example: body "abc" with "b" selected (i=1) and "<i>test</i>" gives "a<i>b</i>c",
            ' and the caret moves to 1+8 = 9, just after the inserted tag.
            Dim s As String = tmp(0).Replace("test", txtHonbun.SelectedText)
            ' The text after the selection starts at i plus the selection length. Its length is
            ' the remaining character count.
            txtHonbun.Text = txtHonbun.Text.Substring(0, i) & s & txtHonbun.Text.Substring(i + txtHonbun.SelectedText.Length, txtHonbun.Text.Length - i - txtHonbun.SelectedText.Length)
            txtHonbun.Focus()
            txtHonbun.Select(i + s.Length, 0)


        ElseIf txtHonbun.SelectedText.Length <= 0 Then

            ' Setting Text resets the caret, and this branch does not restore it.
            txtHonbun.Text = txtHonbun.Text.Substring(0, i) & tmp(0).Replace("test", "") & txtHonbun.Text.Substring(i, txtHonbun.Text.Length - i)

        Else
            ' Uses the three snippet lines: the first and last are kept as they are, and the
            ' middle one is repeated. Example: selecting "x", CRLF, "y" with the bullet snippet
            ' gives "<ul>", "<li>x</li>", "<li>y</li>", "</ul>", each ending in CRLF.
            Dim firstTxt() As String = Split(tmp(0), vbCrLf)
            Dim replaceText As String = firstTxt(0) & vbCrLf
            Dim txtAr() As String = Split(txtHonbun.SelectedText, vbCrLf)

            For Each s As String In txtAr
                If Not (String.IsNullOrEmpty(s)) Then
                    replaceText = replaceText & firstTxt(1).Replace("test", s) & vbCrLf
                End If
            Next
            replaceText = replaceText & firstTxt(2) & vbCrLf

            txtHonbun.Text = txtHonbun.Text.Substring(0, i) & replaceText & txtHonbun.Text.Substring(i + txtHonbun.SelectedText.Length, txtHonbun.Text.Length - i - txtHonbun.SelectedText.Length)

        End If


    End Sub

    ''' <summary>
    ''' Inserts the selected item's value at the caret without replacing any selection. The listed
    ''' URL-type keys are wrapped in an anchor whose text and href are both the value.
    ''' </summary>
    Private Sub btnBukken_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBukken.Click

        '固定キーのリストが選択されていない時はメッセージを出して終了
        If lstBukken.SelectedIndex < 0 Then
            MsgBox("選択してから追加してください。", MsgBoxStyle.Exclamation, "固定キー未選択")
            Exit Sub
        End If

        'まず本文の現在のカーソル位置を保持
        Dim i As Integer
        i = txtHonbun.SelectionStart

        Dim bkNm As String
        '選択されているメニューの選択項目内容を退避
        bkNm = EachItems.Item(lstBukken.SelectedItem).ToString

        If lstBukken.SelectedItem.ToString = "URL" Or lstBukken.SelectedItem.ToString = "動的リンク" Or lstBukken.SelectedItem.ToString = "スマートフォンリンク" Or lstBukken.SelectedItem.ToString = "棟詳細リンク" Or lstBukken.SelectedItem.ToString = "元付業者URL" Or lstBukken.SelectedItem.ToString = "客付業者URL" Or lstBukken.SelectedItem.ToString = "YoutubeURL" Then
            txtHonbun.Text = txtHonbun.Text.Substring(0, i) & "<a href=""" & bkNm & """>" & bkNm & "</a>" & txtHonbun.Text.Substring(i, txtHonbun.Text.Length - i)
        Else
            txtHonbun.Text = txtHonbun.Text.Substring(0, i) & bkNm & txtHonbun.Text.Substring(i, txtHonbun.Text.Length - i)
        End If
        txtHonbun.Focus()

        If lstBukken.SelectedItem.ToString = "URL" Or lstBukken.SelectedItem.ToString = "動的リンク" Or lstBukken.SelectedItem.ToString = "スマートフォンリンク" Or lstBukken.SelectedItem.ToString = "棟詳細リンク" Or lstBukken.SelectedItem.ToString = "元付業者URL" Or lstBukken.SelectedItem.ToString = "客付業者URL" Or lstBukken.SelectedItem.ToString = "YoutubeURL" Then
            ' The fixed anchor text adds 15 characters: 9 for the opening href part, 2 for the
            ' closing quote and bracket, 4 for the end tag. Example: a value of 10 characters
            ' moves the caret to i+35.
            txtHonbun.Select(i + bkNm.Length * 2 + 15, 0)
        Else
            txtHonbun.Select(i + bkNm.Length, 0)
        End If

        ' Registers the value as an image to upload when it has an image extension, so such values
        ' are sent like chosen pictures.
        FilePathAdd(bkNm)

    End Sub

    Public Shared Function GetIni(ByVal ApName As String,
                                   ByVal KeyName As String,
                                   ByVal Defaults As String,
                                   ByVal Filename As String) As String

        Dim strBuf As String

        ' The buffer holds 4096 characters, room for the longest blog choice list. The API writes the
        ' value plus a null, and only the text before the first null is kept, so values longer than
        ' 4095 characters come back cut.
        ' Example: "604" is followed by a null, InStr gives 4, and Left keeps 3 characters.
        strBuf = Space(4096)
        GetPrivateProfileString(ApName, KeyName, Defaults, strBuf, Len(strBuf), Filename)
        GetIni = Strings.Left(strBuf, InStr(strBuf, vbNullChar) - 1)

    End Function

    Public Shared Sub PutIni(ByVal ApName As String,
                        ByVal KeyName As String,
                        ByVal Param As String,
                        ByVal Filename As String)

        ' The call creates the file and section when they do not exist yet.
        WritePrivateProfileString(ApName, KeyName, Param, Filename)

    End Sub

    ''' <summary>
    ''' Inserts an img tag holding the local path over the current selection and registers the path.
    ''' At send time blogPicSend uploads it and replaces the path with the server URL.
    ''' </summary>
    Private Sub btnPic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPic.Click

        Dim ofp As New OpenFileDialog()
        ofp.FileName = ""
        ofp.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
        ofp.Filter = "画像ファイル(*.jpg;*.jpeg)|*.jpg;*.jpeg|画像ファイル(*.bmp)|*.bmp|画像ファイル(*.gif)|*.gif|画像ファイル(*.png)|*.png"
        ofp.FilterIndex = 1

        ofp.Title = "開くファイルを選択してください"
        ofp.RestoreDirectory = True

        ofp.CheckFileExists = True
        ofp.CheckPathExists = True

        If ofp.ShowDialog() = Windows.Forms.DialogResult.OK Then

            'まず本文の現在のカーソル位置を保持
            Dim i As Integer
            i = txtHonbun.SelectionStart

            txtHonbun.Text = txtHonbun.Text.Substring(0, i) & "<img src=""" & ofp.FileName & """>" & txtHonbun.Text.Substring((i + txtHonbun.SelectedText.Length), (txtHonbun.Text.Length - i - txtHonbun.SelectedText.Length))
            txtHonbun.Focus()
            ' Moves the caret to just after the inserted tag.
            txtHonbun.Select(i + Len("<img src=""" & ofp.FileName & """>"), 0)

            Call FilePathAdd(ofp.FileName)

        End If


    End Sub


    '表示ブログ設定ボタンをクリック
    Private Sub btnPrevBlog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevBlog.Click

        Dim frmSt As frmBlogSentaku
        frmSt = New frmBlogSentaku
        Try
            frmSt.setName = m_SettingName
            frmSt.ShowDialog()
            ' Reloads the list after the dialog whatever the user chose in it.
            ListPreview()
        Catch ex As Exception
            MsgBox("エラーが発生しました。" & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, "エラー")
            Call cLogger.LogWrite("エラー", cLogger.MessageType.Fatal, ex)
        Finally
            If Not (frmSt Is Nothing) Then frmSt.Dispose()
        End Try

    End Sub

    Private Sub DGVBlogData_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGVBlogData.CellContentClick

        ' Column 4 holds the post URL. Only http and https links are opened, with the system's
        ' default handler, and errors are ignored.
        If e.ColumnIndex = 4 Then
            Try
                ' ブラウザでURLを開く
                Dim url As String = CStr(DGVBlogData.Item(e.ColumnIndex, e.RowIndex).Value)
                If url.StartsWith("http://", StringComparison.OrdinalIgnoreCase) Or url.StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then
                    System.Diagnostics.Process.Start(url)
                End If
            Catch ex As Exception
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Uploads each registered image whose path appears in the body and replaces every occurrence
    ''' of that path with the returned URL. It stops at the first failed upload, leaving sendFlg
    ''' False. With nothing registered the body is returned unchanged.
    ''' </summary>
    Private Function blogPicSend(ByVal BlogName As String, ByVal Id As String, ByVal UserName As String, ByVal Password As String, ByVal honbun As String, ByRef sendFlg As Boolean) As String

        If picFilePath Is Nothing Then Return honbun

        For i = 0 To picFilePath.Length - 1
            If honbun.IndexOf(picFilePath(i)) >= 0 Then
                Dim url As String = picSend(BlogName, Id, UserName, Password, CStr(picFilePath(i)), sendFlg)
                If sendFlg = False Then Exit For
                honbun = Replace(honbun, CStr(picFilePath(i)), url)

            End If

        Next

        Return honbun


    End Function

    '' 現在の設定名を表示する
    Private Sub SettingNameLabel()
        If m_SettingName Is Nothing Then
            lblSettingName.Text = "現在の設定名：なし"
        Else
            lblSettingName.Text = "現在の設定名：" & m_SettingName.SettingName
        End If
    End Sub

    Private Sub btnSecret_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSecret.Click

        Dim ofp As New OpenFileDialog()
        ofp.FileName = ""
        ofp.Filter = "認証設定ファイル|BlogSettings.xml|テンプレートファイル|snsTemplate.xml"
        ofp.FilterIndex = 1
        ofp.Title = "開くファイルを選択してください"
        ofp.RestoreDirectory = True
        ofp.CheckFileExists = True
        ofp.CheckPathExists = True

        If ofp.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ' 選択されたファイルが認証設定だった場合
            If System.IO.Path.GetFileName(ofp.FileName) = "BlogSettings.xml" Then
                ' The file is chosen by its exact name. Anything else is merged as templates, and
                ' the chosen source is kept because DeleteFlg defaults to False.
                MergeSettings(ofp.FileName, DirName & "BlogSettings.xml")
            Else
                MergeTemplates(ofp.FileName, DirName & "snsTemplate.xml")
            End If

        End If
    End Sub

    Private Sub btnJugemAdjust_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnJugemAdjust.Click

        ' blogSend reads the resulting hour offset from the ini key JugemAdjust.
        Dim frmSt As frmJugemAdjust
        frmSt = New frmJugemAdjust
        Try
            frmSt.StartPosition = FormStartPosition.CenterParent
            frmSt.ShowDialog()
        Catch ex As Exception
            MsgBox("開けませんでした", MsgBoxStyle.Exclamation, "エラー")
            Call cLogger.LogWrite("エラー", cLogger.MessageType.Fatal, ex)
        Finally
            If Not (frmSt Is Nothing) Then frmSt.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' パスの末に\を保持する
    ''' </summary>
    ''' <param name="strFilePath">\をつけ足したいのパス文字列</param>
    ''' <returns>\がつけ足されたパス文字列</returns>
    Public Shared Function FilePathSet(ByVal strFilePath As String)

        ' Returns an empty string for Nothing or empty input. Otherwise it appends a backslash
        ' when missing. Example: "C:\app" becomes "C:\app\", and "C:\app\" stays as it is.
        Dim strRtn = ""

        If String.IsNullOrEmpty(strFilePath) Then
            Return strRtn
        Else
            If strFilePath.EndsWith("\") Then
                Return strFilePath
            Else
                Return strFilePath & "\"
            End If
        End If

    End Function


    Private Sub lstBukken_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstBukken.DoubleClick
        ' Goes through the button handler, so its selection check and insertion logic apply to the
        ' double-click too.
        btnBukken.PerformClick()
    End Sub

    Private Sub lstHtmlTag_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstHtmlTag.DoubleClick
        btnHtmlTag.PerformClick()
    End Sub
End Class
