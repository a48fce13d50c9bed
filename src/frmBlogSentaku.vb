Option Explicit On

''' <summary>
''' Lets the user tick which blog account slots are chosen, and keeps that choice as one
''' comma-joined value in an ini file named after the current machine and user.
''' </summary>
Public Class frmBlogSentaku

    '各種のiniファイルを読み書き可能として開く
    Public Declare Ansi Function WritePrivateProfileString Lib "KERNEL32.DLL" Alias "WritePrivateProfileStringA" (ByVal lpAppName As String, _
        ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' This is the ANSI Win32 reader: it copies the value, or lpDefault when the key is absent,
    ''' into the caller's pre-sized string buffer and ends it with a null character.
    ''' </summary>
    Public Declare Ansi Function GetPrivateProfileString Lib "KERNEL32.DLL" Alias "GetPrivateProfileStringA" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    '高速Class　保持情報
    Private _settings As XMLDatablg

    ''' <summary>
    ''' If StartUp closes the form because no settings exist, CheckRead still runs afterwards, but
    ''' it finds only whatever the list already holds to tick.
    ''' </summary>
    Private Sub frmBlogSentaku_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Call cCommon.GetAccountNameList()
        ' This overwrites any value passed in through setName, so StartUp always checks the main
        ' form's current setting.
        setName = frmBlogMain.m_SettingName
        ' StartUp must fill the list before CheckRead runs, because CheckRead only ticks items
        ' that already exist.
        Call StartUp()
        Call CheckRead()
        '選択項目即時反映
        clbBlogItem.CheckOnClick = True
    End Sub

    ''' <summary>
    ''' Restores the saved ticks by comparing each list item with each comma-separated entry of the
    ''' ChooseBlog value.
    ''' </summary>
    Private Sub CheckRead()
        Try
            Dim sChooseBlog As String = GetIni("blog", "ChooseBlog", "", frmBlogMain.DirName & _
                                               Environment.MachineName & "-" & Environment.UserName & "sns.ini")

            ' An empty saved value splits into one empty entry, and that entry matches no item
            ' because every listed item ends in " -N".
            Dim sArrChooseBlog() As String = sChooseBlog.Split(","c)

            If sArrChooseBlog.Length <= 0 Then
                Exit Sub
            End If

            ' Every pair of item and entry is compared, so a duplicated entry just ticks the same
            ' item again.
            For i As Integer = 0 To clbBlogItem.Items.Count - 1
                For j As Integer = 0 To sArrChooseBlog.Length - 1
                    ' Saved choices are matched by the exact item text, so changing servName or
                    ' the " -N" format drops ticks saved earlier.
                    If clbBlogItem.Items(i) = sArrChooseBlog(j) Then
                        clbBlogItem.SetItemChecked(i, True)
                    End If
                Next
            Next

        Catch ex As Exception
            ' The error is shown and logged, and the form stays open with whatever ticks were
            ' already set.
            MsgBox("エラーが発生しました。" & vbNewLine & ex.Message, vbExclamation, "エラー")
            cLogger.LogWrite("エラー", cLogger.MessageType.Fatal, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the list from scratch out of _settings. The Clear call means any ticks made on
    ''' screen are dropped, which is why callers run CheckRead straight afterwards.
    ''' </summary>
    Private Sub StartUp()
        If _settings Is Nothing Then
            btnNinsho.Visible = False
            MsgBox("認証設定がありません。" & vbNewLine & "認証設定を選択してください。", MsgBoxStyle.Exclamation, "認証設定がありません")
            Close()
            Exit Sub
        End If

        Try
            clbBlogItem.Items.Clear()

            ' Blogs 0 to 6 and slots 0 to 9 are scanned, and the same index i is used for sSts in
            ' PreviewJudge.
            For i As Integer = 0 To 6
                ' A blog index with no data object contributes no items.
                If _settings.BlgPerData(i) Is Nothing Then
                    Continue For
                End If
                For j As Integer = 0 To 9
                    ' A slot is listed only when its Id, UserName and Password are all non-empty.
                    If (String.IsNullOrEmpty(_settings.BlgPerData(i).Id(j)) Or String.IsNullOrEmpty(_settings.BlgPerData(i).UserName(j))) Or String.IsNullOrEmpty(_settings.BlgPerData(i).Password(j)) Then
                        Continue For
                    Else
                        ' Example: if sSts(2).right is 1 and its servName is "X", slot j = 0 of
                        ' blog 2 is listed as "X -1". If right is anything else, the empty result
                        ' skips every slot of that blog.
                        Dim str As String = PreviewJudge(i)
                        If Not String.IsNullOrEmpty(str) Then
                            ' The slot number is one-based: slot j = 0 shows as "name -1" and j =
                            ' 9 as "name -10".
                            clbBlogItem.Items.Add(str & " -" & (j + 1).ToString)
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            MsgBox("エラーが発生しました。" & vbNewLine & ex.Message, vbExclamation, "エラー")
            cLogger.LogWrite("エラー", cLogger.MessageType.Fatal, ex)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Returns the display name only for blogs flagged with right = 1, and an empty string
    ''' otherwise, which StartUp treats as "do not list".
    ''' </summary>
    Private Function PreviewJudge(ByVal sIdx As Integer) As String
        Dim _ret As String = String.Empty
        '投稿対象表示有り
        If frmBlogMain.sSts(sIdx).right = 1 Then
            _ret = frmBlogMain.sSts(sIdx).servName
        End If
        Return _ret
    End Function

    ''' <summary>
    ''' Opens the settings dialog modally for the current setting name, then reloads every setting
    ''' from XML and swaps in the one with the same name. If none matches, the old _settings is
    ''' kept.
    ''' </summary>
    Private Sub btnNinsho_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNinsho.Click

        Using f As New braravik.frmBlogSetting
            Try
                f.StartPosition = FormStartPosition.CenterParent
                f.setName = _settings.SettingName
                f.ShowDialog()
            Catch ex As Exception
                MsgBox("認証設定画面を開けませんでした", MsgBoxStyle.Exclamation, "エラー")
                cLogger.LogWrite("認証画面表示失敗", cLogger.MessageType.Fatal, ex)
                ' If the dialog could not be shown, the reload and the list rebuild are skipped.
                Exit Sub
            End Try
        End Using

        '再設定した内容をロードする
        Dim typRet As XMLDatablg() = XMLData.XMLReader("")

        Try

            ' Only the first entry whose SettingName matches is taken.
            For i As Integer = 0 To typRet.Length - 1
                If typRet(i).SettingName = _settings.SettingName Then
                    _settings = typRet(i)
                    Exit For

                End If
            Next
        Catch ex As Exception
            MsgBox("エラーが発生しました。" & vbNewLine & ex.Message, vbExclamation, "エラー")
            cLogger.LogWrite("エラー", cLogger.MessageType.Fatal, ex)
        Finally
            typRet = Nothing
        End Try
        '再起動
        Call StartUp()
        '再チェック
        Call CheckRead()

    End Sub

    ''' <summary>
    ''' The ticks are cleared on screen only, and the ini value changes only when Save is pressed.
    ''' </summary>
    Private Sub btnAllClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAllClear.Click
        Try
            ' Answering No leaves every tick as it was.
            If MsgBox("チェックをクリアします。よろしいでしょうか？", MsgBoxStyle.Information Or MsgBoxStyle.YesNo, "クリア確認") = MsgBoxResult.No Then
                Exit Sub
            End If

            For i As Integer = 0 To clbBlogItem.Items.Count - 1
                clbBlogItem.SetItemCheckState(i, CheckState.Unchecked)
            Next
        Catch ex As Exception
            MsgBox("エラーが発生しました。" & vbNewLine & ex.Message, vbExclamation, "エラー")
            cLogger.LogWrite("エラー", cLogger.MessageType.Fatal, ex)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Writes the ticked item texts back as the ChooseBlog value, which is the format CheckRead
    ''' splits on commas.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim sChooseBlog As String = ""
        Dim i As Integer

        Try
            For i = 0 To clbBlogItem.Items.Count - 1
                If clbBlogItem.GetItemChecked(i) Then
                    ' Checked items are joined with commas, for example "A -1,B -2,".
                    sChooseBlog = sChooseBlog & clbBlogItem.Items(i) & ","
                End If
            Next
            If sChooseBlog.EndsWith(",") Then   '末尾が削除
                ' With nothing checked, an empty value is written.
                sChooseBlog = sChooseBlog.TrimEnd(","c)
            End If

            ' This must be the same per machine and user path that CheckRead reads, for example
            ' "PC1-user1sns.ini" under DirName.
            PutIni("blog", "ChooseBlog", sChooseBlog, frmBlogMain.DirName & _
                   Environment.MachineName & "-" & Environment.UserName & "sns.ini")

            MsgBox("保存しました。", vbInformation, "保存完了")
            ' The form closes only after a successful write; on an error it stays open so the user
            ' can retry.
            Close()
        Catch ex As Exception
            MsgBox("エラーが発生しました。" & vbNewLine & ex.Message, vbExclamation, "エラー")
            cLogger.LogWrite("エラー", cLogger.MessageType.Fatal, ex)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Callers may set this before showing the form, but Load replaces it with
    ''' frmBlogMain.m_SettingName.
    ''' </summary>
    Public WriteOnly Property setName As XMLDatablg
        Set(value As XMLDatablg)
            _settings = value
        End Set
    End Property

    ''' <summary>
    ''' Reads through a 4096-character buffer of spaces and keeps the text before the first null.
    ''' Example: a value of "A -1" fills the buffer as "A -1" plus a null, InStr returns 5, and Left
    ''' keeps 4 characters, giving "A -1". Longer values are cut to fit the buffer.
    ''' </summary>
    Public Function GetIni(ByVal ApName As String, ByVal KeyName As String, ByVal Defaults As String, ByVal Filename As String) As String
        Dim strTemp As String
        'バッファ移動
        strTemp = Space(4096)
        'iniファイル読込
        GetPrivateProfileString(ApName, KeyName, Defaults, strTemp, Len(strTemp), Filename)
        'バッファのString部分を取得(NULL以降取り除く)
        GetIni = Microsoft.VisualBasic.Left(strTemp, InStr(strTemp, vbNullChar) - 1)
    End Function
    ''' <summary>
    ''' The Win32 call creates the file, section or key when needed and replaces any existing value
    ''' for that key.
    ''' </summary>
    Public Sub PutIni(ByVal ApName As String, ByVal KeyName As String, ByVal Param As String, ByVal Filename As String)
        WritePrivateProfileString(ApName, KeyName, Param, Filename)
    End Sub


End Class
