' Stand-in for the blog services' MetaWeblog XML-RPC servers, which can't be reached from here.
' Usage: BlogServer <port> <blogid:user:password>...
' Listens on 127.0.0.1 and keeps posts and media in memory. An endpoint path /<blogid>/xmlrpc (from
' [domain] in blogStatus.xml) names the blog: an unknown one gets HTTP 404. A wrong user or password
' gets a fault. Each call is printed on one line.
Imports System.Net
Imports CookComputing.XmlRpc

Module BlogServer

    Private Class Account
        Public User As String
        Public Password As String
        Public Posts As New List(Of XmlRpcStruct)
    End Class

    Private ReadOnly Accounts As New Dictionary(Of String, Account)
    Private ReadOnly Media As New Dictionary(Of String, Byte())
    Private BaseUrl As String
    Private LastId As Integer

    Sub Main(args As String())
        BaseUrl = "http://127.0.0.1:" & args(0) & "/"
        For Each a As String In args.Skip(1)
            Dim p As String() = a.Split(":"c)
            Accounts(p(0)) = New Account With {.User = p(1), .Password = p(2)}
        Next

        Dim listener As New HttpListener
        listener.Prefixes.Add(BaseUrl)
        listener.Prefixes.Add("http://localhost:" & args(0) & "/")
        listener.Start()
        Console.WriteLine("listening on " & BaseUrl)
        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Try
                Handle(ctx)
            Catch ex As Exception
                Console.WriteLine("error: " & ex.Message)
                ctx.Response.StatusCode = 500
            End Try
            ctx.Response.Close()
        Loop
    End Sub

    Private Sub Handle(ctx As HttpListenerContext)
        Dim path As String = ctx.Request.Url.AbsolutePath
        Dim body As Byte() = Nothing

        If ctx.Request.HttpMethod = "GET" Then
            Console.WriteLine("GET " & path)
            If Not Media.TryGetValue(path, body) Then
                ctx.Response.StatusCode = 404
                Return
            End If
        Else
            Dim parts As String() = path.Trim("/"c).Split("/"c)
            If parts.Length > 1 AndAlso Not Accounts.ContainsKey(parts(0)) Then
                Console.WriteLine("POST " & path & " -> 404 unknown blog")
                ctx.Response.StatusCode = 404
                Return
            End If

            Dim request As XElement
            Using reader As New IO.StreamReader(ctx.Request.InputStream, Text.Encoding.UTF8)
                request = XElement.Parse(reader.ReadToEnd())
            End Using
            Dim method As String = request.Element("methodName").Value
            Dim args As Object() = request.Element("params").Elements("param").Select(Function(p) XmlRpcValue.FromXml(p.Element("value"))).ToArray()

            Dim answer As XElement
            Try
                Dim result As Object = Dispatch(method, args)
                answer = <methodResponse><params><param><%= XmlRpcValue.ToXml(result) %></param></params></methodResponse>
                Console.WriteLine(method & " " & path & " -> ok")
            Catch ex As ArgumentException
                Dim fault As New XmlRpcStruct
                fault.Add("faultCode", 801)
                fault.Add("faultString", ex.Message)
                answer = <methodResponse><fault><%= XmlRpcValue.ToXml(fault) %></fault></methodResponse>
                Console.WriteLine(method & " " & path & " -> fault: " & ex.Message)
            End Try
            body = Text.Encoding.UTF8.GetBytes("<?xml version=""1.0""?>" & answer.ToString())
            ctx.Response.ContentType = "text/xml"
        End If
        ctx.Response.OutputStream.Write(body, 0, body.Length)
    End Sub

    ''' <summary>The account of blogId, when user and password are its own; else a fault.</summary>
    Private Function Login(blogId As Object, user As Object, password As Object) As Account
        Dim a As Account = Nothing
        If Not Accounts.TryGetValue(CStr(blogId), a) OrElse a.User <> CStr(user) OrElse a.Password <> CStr(password) Then
            Throw New ArgumentException("user name or password is wrong")
        End If
        Return a
    End Function

    Private Function Dispatch(method As String, args As Object()) As Object
        Select Case method
            Case "metaWeblog.newPost"
                Dim a As Account = Login(args(0), args(1), args(2))
                Dim content As XmlRpcStruct = CType(args(3), XmlRpcStruct)
                ' Unlike a MetaWeblog server, this stub ignores the publish flag in args(4), so no
                ' post is ever kept as a draft.
                LastId += 1
                Dim post As New XmlRpcStruct
                post.Add("postid", LastId.ToString())
                post.Add("title", content("title"))
                post.Add("description", content("description"))
                post.Add("dateCreated", content("dateCreated"))
                post.Add("link", BaseUrl & CStr(args(0)) & "/" & LastId)
                a.Posts.Add(post)
                Return LastId.ToString()

            Case "metaWeblog.getRecentPosts"
                Dim a As Account = Login(args(0), args(1), args(2))
                Return a.Posts.AsEnumerable().Reverse().Take(CInt(args(3))).ToArray()

            Case "blogger.deletePost"
                For Each a As Account In Accounts.Values
                    Dim post As XmlRpcStruct = a.Posts.FirstOrDefault(Function(p) CStr(p("postid")) = CStr(args(1)))
                    If post IsNot Nothing AndAlso a.User = CStr(args(2)) AndAlso a.Password = CStr(args(3)) Then
                        a.Posts.Remove(post)
                        Return True
                    End If
                Next
                Throw New ArgumentException("no such post, or user name or password is wrong")

            Case "metaWeblog.newMediaObject"
                Login(args(0), args(1), args(2))
                Dim file As XmlRpcStruct = CType(args(3), XmlRpcStruct)
                Dim mediaPath As String = "/media/" & (Media.Count + 1) & "/" & Uri.EscapeDataString(CStr(file("name")))
                Media(mediaPath) = CType(file("bits"), Byte())
                Dim result As New XmlRpcStruct
                result.Add("url", BaseUrl.TrimEnd("/"c) & mediaPath)
                Return result

            Case Else
                Throw New ArgumentException("unknown method " & method)
        End Select
    End Function

End Module
