''' <summary>
''' 認証設定の選択・作成・削除
''' </summary>
Public Class frmBlogSettings

    ''' <summary>
    ''' Set by the caller before showing the form to preselect that setting; replaced by OK or by a
    ''' new setting.
    ''' </summary>
    Private _setData As XMLDatablg

    ''' <summary>
    ''' 選択中の認証設定。閉じた後はストアの最新の内容、なければ Nothing
    ''' </summary>
    Public Property setData() As XMLDatablg
        Get
            Return _setData
        End Get
        Set(ByVal value As XMLDatablg)
            _setData = value
        End Set
    End Property

    Private Sub frmBlogSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ListSet()
    End Sub

    ''' <summary>
    ''' このPC・ユーザーが使える設定を一覧にする
    ''' </summary>
    Private Sub ListSet()
        lstSetting.Items.Clear()
        Dim x() As XMLDatablg = XMLData.XMLReader("")
        If x Is Nothing Then Exit Sub
        For Each v As XMLDatablg In x
            ' A setting is listed when it is open to all, or when it was created on this PC by
            ' this user.
            If v.Right = False Or (v.CompName = Environment.MachineName And v.UserName = Environment.UserName) Then
                lstSetting.Items.Add(v.SettingName)
                ' Matching is by name, and the selection moves to the last listed match.
                If _setData IsNot Nothing AndAlso v.SettingName = _setData.SettingName Then lstSetting.SelectedIndex = lstSetting.Items.Count - 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' ストアから設定名の設定を探す。なければ Nothing
    ''' </summary>
    Private Function FindSetting(ByVal name As String) As XMLDatablg
        ' Reads the store on every call, so the result is the saved content; the first setting
        ' with the name wins.
        Dim x() As XMLDatablg = XMLData.XMLReader("")
        If x Is Nothing Then Return Nothing
        For Each v As XMLDatablg In x
            If v.SettingName = name Then Return v
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' With no selection it warns and gives Nothing, and every caller then stops.
    ''' </summary>
    Private Function SelectedName() As String
        If lstSetting.SelectedIndex < 0 Then
            MsgBox("認証設定を選択してください。", MsgBoxStyle.Exclamation, "認証設定未選択")
            Return Nothing
        End If
        Return CStr(lstSetting.SelectedItem)
    End Function

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim name As String = SelectedName()
        If name Is Nothing Then Exit Sub
        ' DialogResult OK closes the modal dialog, with the setting as read from the store.
        _setData = FindSetting(name)
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Dim x() As XMLDatablg = XMLData.XMLReader("")
        If x Is Nothing Then x = New XMLDatablg() {}
        Dim newName As String

        ' frmEditBox here is the default form instance; after Dispose, the next use creates a
        ' fresh one.
        With frmEditBox
            .lblTextSet = "設定名を入力してください。"
            .ttlTextSet = "設定名入力"
            .textInput = ""
            .lblWarningSet = "同じ設定名があります。"
            ' Existing names are banned, so a new setting cannot duplicate one.
            .banStrSet = x.Select(Function(v) v.SettingName).ToArray()
            .txtImeMode = ImeMode.Hiragana
            .StartPosition = FormStartPosition.CenterParent
            .ShowDialog()
            newName = .textInput
            .Dispose()
        End With
        ' The edit box returns "" on cancel, so nothing is created then.
        If String.IsNullOrEmpty(newName) Then Exit Sub

        Dim d As New XMLDatablg
        d.SettingName = newName
        d.CompName = Environment.MachineName
        d.UserName = Environment.UserName
        ' Checked restricts the setting to this PC and user, through ListSet's test.
        d.Right = chkRight.Checked
        ReDim Preserve x(x.Length)
        x(x.Length - 1) = d
        ' Only after a successful write does the new setting become the selection, which ListSet
        ' then highlights.
        If XMLData.XMLWriter(x) Then
            _setData = d
            ListSet()
        End If
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim name As String = SelectedName()
        If name Is Nothing Then Exit Sub
        If MsgBox(name & " を削除します。よろしいですか？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "削除確認") = MsgBoxResult.No Then Exit Sub

        ' Writes back every setting except those with the chosen name.
        XMLData.XMLWriter(XMLData.XMLReader("").Where(Function(v) v.SettingName <> name).ToArray())
        ListSet()
    End Sub

    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click
        Dim name As String = SelectedName()
        If name Is Nothing Then Exit Sub
        ' frmBlogSetting saves on its own; FormClosed picks up its changes for the caller.
        Using f As New frmBlogSetting
            f.StartPosition = FormStartPosition.CenterParent
            f.setName = name
            f.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' When the selected setting was deleted, FindSetting finds nothing and the caller gets
    ''' Nothing.
    ''' </summary>
    Private Sub frmBlogSettings_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' 削除・編集の結果を呼び出し元に返す
        If _setData IsNot Nothing Then _setData = FindSetting(_setData.SettingName)
    End Sub

End Class
