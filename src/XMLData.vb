Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' Reads and writes the settings store: BlogSettings.xml and snsTemplate.xml in DirName, and
''' blogStatus.xml beside the exe.
''' </summary>
Public Class XMLData

    ''' <summary>
    ''' 認証設定を読み込む。"" is DirName's BlogSettings.xml; Nothing when the file is missing or
    ''' unreadable. Passwords come back decrypted.
    ''' </summary>
    Public Shared Function XMLReader(ByVal path As String) As XMLDatablg()
        ' DirName is joined with no separator, so it has to end in one for the default path to
        ' land inside that folder.
        If path = "" Then path = frmBlogMain.DirName & "BlogSettings.xml"
        ' Read gives Nothing both for a missing file and, after logging, for one that fails to
        ' open or deserialize.
        Dim data() As XMLDatablg = Read(Of XMLDatablg())(path)
        If data Is Nothing Then Return Nothing
        For Each d As XMLDatablg In data
            ' Decrypts in place on the objects just deserialized, so every caller gets plain
            ' passwords.
            CryptPasswords(d, False)
        Next
        Return data
    End Function

    ''' <summary>
    ''' 認証設定を書き込む。Passwords are stored encrypted; the caller's data is left plain.
    ''' </summary>
    Public Shared Function XMLWriter(ByVal data() As XMLDatablg) As Boolean
        ' Serializing and deserializing through memory makes a deep copy, so encrypting below
        ' leaves the caller's BlgData and Password arrays untouched; a shallow array copy would
        ' share them.
        Dim copy() As XMLDatablg
        Dim xs As New XmlSerializer(GetType(XMLDatablg()))
        Using ms As New MemoryStream
            xs.Serialize(ms, data)
            ms.Position = 0
            copy = CType(xs.Deserialize(ms), XMLDatablg())
        End Using
        For Each d As XMLDatablg In copy
            CryptPasswords(d, True)
        Next
        ' The settings are always written to DirName's BlogSettings.xml, whatever path they were
        ' read from.
        Return Write(frmBlogMain.DirName & "BlogSettings.xml", copy)
    End Function

    ''' <summary>
    ''' テンプレートを読み込む。"" is DirName's snsTemplate.xml; Nothing when missing or unreadable.
    ''' </summary>
    Public Shared Function TempReader(ByVal path As String) As XMLTemplate()
        If path = "" Then path = frmBlogMain.DirName & "snsTemplate.xml"
        Return Read(Of XMLTemplate())(path)
    End Function

    Public Shared Function TempWriter(ByVal data() As XMLTemplate) As Boolean
        Return Write(frmBlogMain.DirName & "snsTemplate.xml", data)
    End Function

    ''' <summary>
    ''' 空のテンプレートを追加する
    ''' </summary>
    Public Shared Function NewTempWriter(ByVal serviceName As String, ByVal settingName As String) As Boolean
        ' A missing or unreadable file starts from an empty array, so the file written then holds
        ' only the new template.
        Dim data() As XMLTemplate = TempReader("")
        If data Is Nothing Then data = New XMLTemplate() {}
        ' Grows the array by one: three templates give indices 0 to 3, and the new one goes into
        ' index 3.
        ReDim Preserve data(data.Length)
        data(data.Length - 1) = New XMLTemplate With {.ServiceName = serviceName, .SettingName = settingName, .Tempcontent = ""}
        Return TempWriter(data)
    End Function

    ''' <summary>
    ''' blogStatus.xml (exeと同じフォルダ) のサービス一覧。Empty when it cannot be read.
    ''' </summary>
    Public Shared Function ReadServSt() As ServStatus()
        Dim data() As ServStatus = Read(Of ServStatus())(frmBlogMain.FilePathSet(Application.StartupPath) & "blogStatus.xml")
        ' An empty array instead of Nothing lets callers loop over the result without a check.
        If data Is Nothing Then Return New ServStatus() {}
        Return data
    End Function

    Private Shared Sub CryptPasswords(ByVal d As XMLDatablg, ByVal encrypt As Boolean)
        ' Settings without BlgPerData, Nothing entries and empty slots are skipped, so empty
        ' passwords stay empty in both directions.
        If d.BlgPerData Is Nothing Then Exit Sub
        For Each b As XMLDatablg.BlgData In d.BlgPerData
            If b Is Nothing OrElse b.Password Is Nothing Then Continue For
            For i As Integer = 0 To b.Password.Length - 1
                If String.IsNullOrEmpty(b.Password(i)) Then Continue For
                If encrypt Then
                    b.Password(i) = Encryption.TripleEncryptString(b.Password(i))
                Else
                    b.Password(i) = Encryption.TripleDecryptString(b.Password(i))
                End If
            Next
        Next
    End Sub

    Private Shared Function Read(Of T)(ByVal path As String) As T
        Try
            ' A missing file is not logged; Nothing is also the default result for an array T.
            If Not File.Exists(path) Then Return Nothing
            Using fs As New FileStream(path, FileMode.Open, FileAccess.Read)
                Return CType(New XmlSerializer(GetType(T)).Deserialize(fs), T)
            End Using
        Catch ex As Exception
            Call cLogger.LogWrite("XML読込失敗:" & path, cLogger.MessageType.Err, ex)
            Return Nothing
        End Try
    End Function

    Private Shared Function Write(ByVal path As String, ByVal data As Object) As Boolean
        Try
            ' FileMode.Create replaces any existing file of that name.
            Using fs As New FileStream(path, FileMode.Create, FileAccess.Write)
                ' The serializer is built from the runtime type, so this one method writes both
                ' XMLDatablg() and XMLTemplate(); Nothing data throws here, is logged and gives
                ' False.
                Dim xs As New XmlSerializer(data.GetType())
                xs.Serialize(fs, data)
            End Using
            Return True
        Catch ex As Exception
            Call cLogger.LogWrite("XML書込失敗:" & path, cLogger.MessageType.Err, ex)
            Return False
        End Try
    End Function

End Class
