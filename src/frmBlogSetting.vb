''' <summary>
''' 認証設定の各ブログ・アカウントのID、ユーザー名、パスワードを編集する
''' </summary>
Public Class frmBlogSetting

    Private _setName As String
    Private _data As XMLDatablg
    ' cmbServ の各項目の BlgPerData のインデックス
    Private _servIdx As New List(Of Integer)
    ''' <summary>
    ''' -1 means no blog or slot is shown yet; StoreFields does nothing until Selection_Changed has
    ''' set both, so the empty text boxes never overwrite stored data.
    ''' </summary>
    Private _blg As Integer = -1
    Private _slot As Integer = -1

    Public WriteOnly Property setName() As String
        Set(ByVal value As String)
            _setName = value
        End Set
    End Property

    Private Sub frmBlogSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "認証設定 - " & _setName
        Dim x() As XMLDatablg = XMLData.XMLReader("")
        ' _data is one object of a freshly read, decrypted array; edits collect in it until
        ' btnSave writes it back.
        If x IsNot Nothing Then _data = x.FirstOrDefault(Function(v) v.SettingName = _setName)
        If _data Is Nothing Then
            MsgBox("認証設定がありません。", MsgBoxStyle.Exclamation, "認証設定がありません")
            Close()
            Exit Sub
        End If

        ' 使用可能なブログのみ
        For Each st As ServStatus In frmBlogMain.sSts
            ' Only services with right 1 are listed, and _servIdx keeps their numbers in step: if
            ' only services 0 and 3 are usable, combo item 1 maps to BlgPerData(3).
            If st.right = 1 Then
                cmbServ.Items.Add(st.servName)
                _servIdx.Add(st.number)
            End If
        Next
        ' Ten entries match the ten slots of BlgData, and the selected index 0 to 9 is the slot.
        For j As Integer = 1 To 10
            cmbSlot.Items.Add(j.ToString)
        Next
        If cmbServ.Items.Count > 0 Then cmbServ.SelectedIndex = 0
        cmbSlot.SelectedIndex = 0
    End Sub

    Private Sub Selection_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbServ.SelectedIndexChanged, cmbSlot.SelectedIndexChanged
        ' The text boxes still hold the previous blog and slot, so they are stored there before
        ' the indexes move on; otherwise switching would drop the edits.
        StoreFields()
        If cmbServ.SelectedIndex < 0 Or cmbSlot.SelectedIndex < 0 Then Exit Sub
        _blg = _servIdx(cmbServ.SelectedIndex)
        _slot = cmbSlot.SelectedIndex
        With _data.BlgPerData(_blg)
            txtId.Text = .Id(_slot)
            txtUser.Text = .UserName(_slot)
            txtPass.Text = .Password(_slot)
        End With
    End Sub

    ''' <summary>
    ''' 入力内容を選択中のブログ・アカウントに反映する
    ''' </summary>
    Private Sub StoreFields()
        If _blg < 0 Or _slot < 0 Then Exit Sub
        With _data.BlgPerData(_blg)
            .Id(_slot) = txtId.Text
            .UserName(_slot) = txtUser.Text
            .Password(_slot) = txtPass.Text
        End With
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        StoreFields()
        ' Reading the store again keeps the other settings as currently saved and replaces only
        ' entries with this name; XMLWriter encrypts a copy, so _data stays plain.
        Dim x() As XMLDatablg = XMLData.XMLReader("")
        For i As Integer = 0 To x.Length - 1
            If x(i).SettingName = _setName Then x(i) = _data
        Next
        If XMLData.XMLWriter(x) Then MsgBox("保存しました。", MsgBoxStyle.Information, "保存完了")
    End Sub

    Private Sub btnCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheck.Click
        If cmbServ.SelectedIndex < 0 Then Exit Sub
        If frmBlogMain.blogNinshoCheck(cmbServ.Text, txtId.Text, txtUser.Text, txtPass.Text, 1) = True Then
            MsgBox("認証できました。", MsgBoxStyle.Information, "認証成功")
        End If
    End Sub

End Class
