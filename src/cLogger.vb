''' <summary>
''' Appends timestamped messages to a daily log file. LogWrite is the public entry point: it filters
''' by message type and passes the text to FileLogWrite, which appends it in Shift-JIS (code page
''' 932) to a file in the frmBlogMain.DirName folder. Debug messages are dropped. Any exception
''' raised while logging is caught inside LogWrite, so the caller never sees it.
''' </summary>
Public Class cLogger
    Enum MessageType
        Debug = 0
        Warn = 1
        Err = 2
        Fatal = 3
        [Log] = 4
    End Enum

    Public Shared Sub LogWrite(ByVal msg As String, ByVal mtype As MessageType, Optional ByVal ex As Exception = Nothing)

        Try

            Dim log As New cLogger

            ' For Warn, Err and Fatal, the exception's message and stack trace are appended on the
            ' following lines when an exception is given.
            If mtype = MessageType.Err Or mtype = MessageType.Warn Or mtype = MessageType.Fatal Then
                log.FileLogWrite(If(ex Is Nothing, msg, msg & vbCrLf & ex.Message & vbCrLf & ex.StackTrace), mtype.ToString)
            ElseIf mtype = MessageType.Log Then
                log.FileLogWrite(msg, mtype.ToString)
            End If


        Catch expt As Exception
            'ここでは何もしません

        End Try

    End Sub

    Private Sub ConsoleLogWrite(ByVal msg As String, ByVal mtype As String)
        Console.WriteLine(String.Format("{0} 【ログタイプ：{1}】{2}", Format(Now, "yyyy/MM/dd HH:mm:ss"), mtype, msg))
    End Sub


    Private Sub FileLogWrite(ByVal msg As String, ByVal mtype As String, Optional ByVal ErrMsg As String = "")

        ' The file name comes from today's date with its slashes replaced by underscores, in the
        ' form yyyy_MM_dd_blog.log, so each day starts a new file.
        Dim strLogDate As String = Replace(Format(Now.Date, "yyyy/MM/dd"), "/", "_")
        Dim strLogFilePath As String = frmBlogMain.DirName & strLogDate & "_blog.log"
        'ログファイルのパスを指定

        Using sw As New System.IO.StreamWriter(strLogFilePath, True, System.Text.Encoding.GetEncoding(932))
            sw.WriteLine(String.Format("{0} 【ログタイプ：{1}】{2}", Format(Now, "yyyy/MM/dd HH:mm:ss"), mtype, msg))
            If ErrMsg <> "" Then sw.WriteLine(ErrMsg)
            sw.WriteLine()
            sw.Flush()
        End Using

    End Sub


End Class
