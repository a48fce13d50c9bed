''' <summary>
''' One authentication setting: who may use it, and the accounts of each blog service.
''' </summary>
Public Class XMLDatablg
    Public SettingName As String
    Public CompName As String
    Public UserName As String
    ''' <summary>False: every PC and user may use it. True: only CompName and UserName.</summary>
    Public Right As Boolean
    ''' <summary>Seven entries in blgIndexRe order, 0 FC2 to 6 ウェブリブログ.</summary>
    Public BlgPerData() As BlgData

    Public Sub New()
        ReDim BlgPerData(6)
        For i As Integer = 0 To BlgPerData.Length - 1
            BlgPerData(i) = New BlgData
        Next
    End Sub

    ''' <summary>
    ''' The accounts of one blog service, in ten slots.
    ''' </summary>
    Public Class BlgData
        Public Id(9) As String
        Public UserName(9) As String
        Public Password(9) As String
    End Class
End Class
