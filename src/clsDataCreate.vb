Imports System
Imports System.IO
Imports System.Text
Imports System.Security.Cryptography

Public Class clsDataCreate

    Public Shared Function StartUp(ByVal FilePath As String)
        Dim nvc As New System.Collections.Specialized.NameValueCollection

        Try
            '一応チェックする
            Dim sr As New StreamReader(FilePath, System.Text.Encoding.GetEncoding("shift_jis"))
            Dim buff As String
            buff = sr.ReadToEnd()
            sr.Close()

            '一応削除します・・
            System.IO.File.Delete(FilePath)

            Dim ret_split As String() = DelimiterDel(buff)
            nvc.Clear()

            ' With an odd line count, the final line has no partner and is skipped.
            For n As Integer = 2 To ret_split.Length
                If n Mod 2 = 0 Then
                    nvc.Add(ret_split(n - 2), ret_split(n - 1))
                End If
            Next
            Return nvc
        Catch ex As Exception

            Return nvc
        Finally

        End Try

    End Function


    Private Shared Function DelimiterDel(ByVal cont As String)
        Return Split(cont, vbCrLf)
    End Function


End Class
