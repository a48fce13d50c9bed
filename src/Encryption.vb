Imports System.IO,System.Text,System.Security.Cryptography
Public Class Encryption

    ''' <summary>
    ''' Both encrypt and decrypt read these shared key and IV bytes, taken from UTF-8 text, so
    ''' changing either makes earlier ciphertext impossible to read back.
    ''' </summary>
    Private Shared bytes_key As Byte() = Encoding.UTF8.GetBytes("PLACEHOLDER_KEY_24_BYTES")
    Private Shared bytes_iv As Byte() = Encoding.UTF8.GetBytes("IV_8BYTE")

    ''' <summary>
    ''' Encrypts the UTF-8 bytes of str with TripleDES, using the shared key and IV as they are, and
    ''' returns the ciphertext as Base64, which is the form TripleDecryptString accepts.
    ''' </summary>
    Public Shared Function TripleEncryptString(ByVal str As String) As String

        Dim cs As CryptoStream
        Dim ms As MemoryStream
        Dim encrypted_bytes As Byte()

        Dim den As Byte() = System.Text.Encoding.UTF8.GetBytes(str)
        Dim rdc As New TripleDESCryptoServiceProvider
        rdc.Key = bytes_key
        rdc.IV = bytes_iv

        Dim ict As ICryptoTransform = rdc.CreateEncryptor()
        ms = New MemoryStream()
        cs = New CryptoStream(ms, ict, CryptoStreamMode.Write)
        cs.Write(den, 0, den.Length)
        ' FlushFinalBlock writes the padded last block into ms; reading ms.ToArray before this
        ' would lose it.
        cs.FlushFinalBlock()

        encrypted_bytes = ms.ToArray()

        cs.Close()
        ms.Close()

        Return Convert.ToBase64String(encrypted_bytes)
    End Function

    ''' <summary>
    ''' Reverses TripleEncryptString by Base64-decoding the text, decrypting it and reading the
    ''' plaintext as UTF-8. Any failure, such as bad Base64 or a padding error, returns Nothing
    ''' instead of throwing.
    ''' </summary>
    Public Shared Function TripleDecryptString(ByVal str As String) As String

        Try

            Dim cs As CryptoStream
            Dim ms As MemoryStream
            Dim result As String

            Dim rdc As New TripleDESCryptoServiceProvider
            ' The key and IV are fitted to the provider's default lengths through ResizeBytesArray
            ' before the decryptor is created.
            rdc.Key = ResizeBytesArray(bytes_key, rdc.Key.Length)
            rdc.IV = ResizeBytesArray(bytes_iv, rdc.IV.Length)

            Dim den As Byte() = Convert.FromBase64String(str)
            Dim ict As ICryptoTransform = rdc.CreateDecryptor()

            ms = New MemoryStream(den)
            cs = New CryptoStream(ms, ict, CryptoStreamMode.Read)
            Dim sr As StreamReader = New StreamReader(cs, System.Text.Encoding.UTF8)

            result = sr.ReadToEnd
            If Not sr Is Nothing Then sr.Close()
            If Not cs Is Nothing Then cs.Close()
            If Not ms Is Nothing Then ms.Close()
            Return result

        Catch ex As Exception

            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Returns exactly newSize bytes. A shorter input is copied and zero-padded at the end. A
    ''' longer one is folded by XOR-ing byte i into position i mod newSize, so 10 bytes into 8 gives
    ''' position 0 as byte 0 xor byte 8 and position 1 as byte 1 xor byte 9.
    ''' </summary>
    Private Shared Function ResizeBytesArray(ByVal bytes As Byte(), ByVal newSize As Integer) As Byte()

        Dim newBytes(newSize - 1) As Byte
        If bytes.Length <= newSize Then
            For i As Integer = 0 To bytes.Length - 1

                newBytes(i) = bytes(i)

            Next
        Else
            Dim j As Integer = 0
            For i As Integer = 0 To bytes.Length - 1
                newBytes(j) = newBytes(j) Xor bytes(i)
                j += 1
                If j >= newBytes.Length Then j = 0
            Next
        End If

        Return newBytes
    End Function

End Class
