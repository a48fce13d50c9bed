Imports System.Xml

Public Class cCommon
    ''' <summary>
    ''' Chooses the account setting from the XML data and stores it in frmBlogMain.m_SettingName,
    ''' leaving Nothing there when the data is missing or empty.
    ''' </summary>
    Public Shared Sub GetAccountNameList()
        Dim x As XMLDatablg() = XMLData.XMLReader("")            'XMLからデータ取り出し
        Dim set_display As String = frmBlogMain.GetIni("blog", "SettingName", "", frmBlogMain.DirName & Environment.MachineName & "-" & Environment.UserName & "sns.ini")

        If x Is Nothing Then
            frmBlogMain.m_SettingName = Nothing
        ElseIf x.Length < 1 Then
            frmBlogMain.m_SettingName = Nothing
        Else
            ' While n is True no fallback has been chosen: the first entry that either matches
            ' this machine and user or has Right False becomes the fallback.
            Dim n As Boolean = True
            For Each v As XMLDatablg In x
                If v.CompName = Environment.MachineName And v.UserName = Environment.UserName And n = True Then
                    frmBlogMain.m_SettingName = v
                    n = False

                ElseIf v.Right = False And n = True Then
                    frmBlogMain.m_SettingName = v
                    n = False
                End If
                ' An entry whose SettingName equals the name saved in the ini file, and which
                ' belongs to this machine and user or has Right False, replaces the fallback and
                ' ends the search.
                If v.CompName = Environment.MachineName And v.UserName = Environment.UserName And v.SettingName = set_display Then
                    frmBlogMain.m_SettingName = v
                    Exit For
                ElseIf v.Right = False And v.SettingName = set_display Then
                    frmBlogMain.m_SettingName = v
                    Exit For
                End If
            Next
        End If
    End Sub

End Class
