''' <summary>
''' One blog service of blogStatus.xml.
''' </summary>
Public Class ServStatus
    Public number As Integer
    Public right As Integer
    Public servName As String
    Public endPoint As String
End Class
