' Stand-in for the XML-RPC.NET client library (namespace CookComputing.XmlRpc), which no registry here
' serves. Written from braravik's callers alone: only the members they use, sending each interface call
' as an XML-RPC methodCall by HTTP POST to the proxy's Url.
Imports System.Net
Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies

Namespace CookComputing.XmlRpc

    <AttributeUsage(AttributeTargets.Interface)>
    Public Class XmlRpcUrlAttribute
        Inherits Attribute
        Friend ReadOnly Url As String
        Public Sub New(url As String)
            Me.Url = url
        End Sub
    End Class

    ''' <summary>The name given here is the method name sent on the wire.</summary>
    <AttributeUsage(AttributeTargets.Method)>
    Public Class XmlRpcMethodAttribute
        Inherits Attribute
        Friend ReadOnly Method As String
        Public Sub New(method As String)
            Me.Method = method
        End Sub
    End Class

    Public Interface IXmlRpcProxy
        Property Url As String
    End Interface

    ''' <summary>A fault answer from the server.</summary>
    <Serializable>
    Public Class XmlRpcFaultException
        Inherits Exception
        ' The transparent proxy hands an exception on by serializing it.
        Protected Sub New(info As SerializationInfo, context As StreamingContext)
            MyBase.New(info, context)
        End Sub
        Friend Sub New(faultCode As Integer, faultString As String)
            MyBase.New("Fault " & faultCode & ": " & faultString)
        End Sub
    End Class

    ''' <summary>An HTTP error status from the server.</summary>
    <Serializable>
    Public Class XmlRpcServerException
        Inherits Exception
        ' The transparent proxy hands an exception on by serializing it.
        Protected Sub New(info As SerializationInfo, context As StreamingContext)
            MyBase.New(info, context)
        End Sub
        Friend Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>A struct; Keys and Values index its members in the order they came.</summary>
    Public Class XmlRpcStruct
        Public ReadOnly Property Keys As New ArrayList
        Public ReadOnly Property Values As New ArrayList

        Default Public ReadOnly Property Item(key As String) As Object
            Get
                Dim i As Integer = Keys.IndexOf(key)
                Return If(i < 0, Nothing, Values(i))
            End Get
        End Property

        Friend Sub Add(key As String, value As Object)
            Keys.Add(key)
            Values.Add(value)
        End Sub
    End Class

    Public Class XmlRpcProxyGen

        ''' <summary>Returns an object implementing the interface t, whose calls go to its Url.</summary>
        Public Shared Function Create(t As Type) As Object
            Return New Proxy(t).GetTransparentProxy()
        End Function

        Private Class Proxy
            Inherits RealProxy

            Private _url As String

            Public Sub New(t As Type)
                MyBase.New(t)
                Dim attr As XmlRpcUrlAttribute = t.GetCustomAttribute(Of XmlRpcUrlAttribute)()
                If attr IsNot Nothing Then _url = attr.Url
            End Sub

            Public Overrides Function Invoke(msg As IMessage) As IMessage
                Dim mc As IMethodCallMessage = CType(msg, IMethodCallMessage)
                Try
                    Dim result As Object = Nothing
                    If mc.MethodName = "set_Url" Then
                        _url = CStr(mc.InArgs(0))
                    ElseIf mc.MethodName = "get_Url" Then
                        result = _url
                    Else
                        result = CallServer(mc.MethodBase.GetCustomAttribute(Of XmlRpcMethodAttribute)().Method, mc.InArgs)
                    End If
                    Return New ReturnMessage(result, Nothing, 0, mc.LogicalCallContext, mc)
                Catch ex As Exception
                    Return New ReturnMessage(ex, mc)
                End Try
            End Function

            Private Function CallServer(method As String, args As Object()) As Object
                Dim request As XElement = <methodCall><methodName><%= method %></methodName><params></params></methodCall>
                For Each a As Object In args
                    request.Element("params").Add(<param><%= XmlRpcValue.ToXml(a) %></param>)
                Next

                Dim answer As String
                Using client As New WebClient
                    client.Encoding = Text.Encoding.UTF8
                    client.Headers(HttpRequestHeader.ContentType) = "text/xml"
                    Try
                        answer = client.UploadString(_url, "<?xml version=""1.0""?>" & request.ToString())
                    Catch ex As WebException When TypeOf ex.Response Is HttpWebResponse
                        Dim status As HttpWebResponse = CType(ex.Response, HttpWebResponse)
                        Throw New XmlRpcServerException(CInt(status.StatusCode) & " " & status.StatusDescription)
                    End Try
                End Using

                Dim response As XElement = XElement.Parse(answer)
                Dim fault As XElement = response.Element("fault")
                If fault IsNot Nothing Then
                    Dim f As XmlRpcStruct = CType(XmlRpcValue.FromXml(fault.Element("value")), XmlRpcStruct)
                    Throw New XmlRpcFaultException(CInt(f("faultCode")), CStr(f("faultString")))
                End If
                Return XmlRpcValue.FromXml(response.Element("params").Element("param").Element("value"))
            End Function
        End Class
    End Class

End Namespace
