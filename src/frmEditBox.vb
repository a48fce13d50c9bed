''' <summary>
''' 文字列入力ダイアログ。使用中の文字列 (banStrSet) は警告を出して受け付けない。
''' </summary>
Public Class frmEditBox

    ''' <summary>
    ''' Starts empty so IndexOf works when banStrSet is never set.
    ''' </summary>
    Private _banStr As String() = {}
    ' OKで確定した文字列。キャンセルや閉じた時は空
    Private _result As String = ""

    Public WriteOnly Property lblTextSet() As String
        Set(ByVal value As String)
            lblText.Text = value
        End Set
    End Property

    Public WriteOnly Property ttlTextSet() As String
        Set(ByVal value As String)
            Me.Text = value
        End Set
    End Property

    Public WriteOnly Property lblWarningSet() As String
        Set(ByVal value As String)
            lblWarning.Text = value
        End Set
    End Property

    Public WriteOnly Property banStrSet() As String()
        Set(ByVal value As String())
            _banStr = value
        End Set
    End Property

    Public WriteOnly Property txtImeMode() As ImeMode
        Set(ByVal value As ImeMode)
            txtInput.ImeMode = value
        End Set
    End Property

    ''' <summary>
    ''' 入力: 初期表示する文字列　出力: 入力された文字列 (キャンセル時は "")
    ''' </summary>
    Public Property textInput() As String
        Get
            Return _result
        End Get
        Set(ByVal value As String)
            ' Assigning the text raises TextChanged, so the warning reflects only the banned list
            ' set before this call.
            txtInput.Text = value
            ' Only btnOK fills _result, so closing any other way returns "" even with text typed.
            _result = ""
        End Set
    End Property

    Private Sub txtInput_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtInput.TextChanged
        ' IndexOf compares whole strings exactly, so "Blog" is not flagged when "blog" is banned.
        lblWarning.Visible = Array.IndexOf(_banStr, txtInput.Text) >= 0
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' 使用中の名前は受け付けない
        If Array.IndexOf(_banStr, txtInput.Text) >= 0 Then
            lblWarning.Visible = True
            Exit Sub
        End If
        _result = txtInput.Text
        ' Setting DialogResult closes the modal dialog; textInput then returns the accepted text.
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

End Class
