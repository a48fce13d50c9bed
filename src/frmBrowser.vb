''' <summary>
''' プレビュー画面
''' </summary>
Public Class frmBrowser

    ''' <summary>
    ''' 指定したHTMLファイルを表示する
    ''' </summary>
    Public Sub urlGet(ByVal path As String)
        WebBrowser1.Navigate(path)
    End Sub

End Class
