' Part of the XML-RPC.NET stand-in (see XmlRpc.vb): turns values into XML-RPC <value> elements and back.
' The blog service stand-in compiles this file too.
Imports System.Globalization
Imports System.Reflection

Namespace CookComputing.XmlRpc

    Friend Module XmlRpcValue

        Private Const DateFormat As String = "yyyyMMdd'T'HH':'mm':'ss"

        Friend Function ToXml(v As Object) As XElement
            Dim inner As XElement
            If v Is Nothing OrElse TypeOf v Is String Then
                inner = <string><%= CStr(v) %></string>
            ElseIf TypeOf v Is Integer Then
                inner = <i4><%= CInt(v).ToString(CultureInfo.InvariantCulture) %></i4>
            ElseIf TypeOf v Is Boolean Then
                inner = <boolean><%= If(CBool(v), "1", "0") %></boolean>
            ElseIf TypeOf v Is Double Then
                inner = <double><%= CDbl(v).ToString(CultureInfo.InvariantCulture) %></double>
            ElseIf TypeOf v Is DateTime Then
                inner = <dateTime.iso8601><%= CDate(v).ToString(DateFormat, CultureInfo.InvariantCulture) %></dateTime.iso8601>
            ElseIf TypeOf v Is Byte() Then
                inner = <base64><%= Convert.ToBase64String(CType(v, Byte())) %></base64>
            ElseIf TypeOf v Is XmlRpcStruct Then
                Dim s As XmlRpcStruct = CType(v, XmlRpcStruct)
                inner = <struct/>
                For i As Integer = 0 To s.Keys.Count - 1
                    inner.Add(<member><name><%= s.Keys(i) %></name><%= ToXml(s.Values(i)) %></member>)
                Next
            ElseIf TypeOf v Is Array Then
                inner = <data/>
                For Each item As Object In CType(v, Array)
                    inner.Add(ToXml(item))
                Next
                inner = <array><%= inner %></array>
            Else
                ' A structure or class: its public fields are the struct's members.
                inner = <struct/>
                For Each f As FieldInfo In v.GetType().GetFields(BindingFlags.Public Or BindingFlags.Instance)
                    inner.Add(<member><name><%= f.Name %></name><%= ToXml(f.GetValue(v)) %></member>)
                Next
            End If
            Return <value><%= inner %></value>
        End Function

        Friend Function FromXml(value As XElement) As Object
            Dim e As XElement = value.Elements().FirstOrDefault()
            If e Is Nothing Then Return value.Value
            Select Case e.Name.LocalName
                Case "i4", "int"
                    Return Integer.Parse(e.Value.Trim(), CultureInfo.InvariantCulture)
                Case "boolean"
                    Return e.Value.Trim() = "1"
                Case "double"
                    Return Double.Parse(e.Value.Trim(), CultureInfo.InvariantCulture)
                Case "dateTime.iso8601"
                    Return DateTime.ParseExact(e.Value.Trim().Replace("-", ""), DateFormat, CultureInfo.InvariantCulture)
                Case "base64"
                    Return Convert.FromBase64String(e.Value)
                Case "struct"
                    Dim s As New XmlRpcStruct
                    For Each m As XElement In e.Elements("member")
                        s.Add(m.Element("name").Value, FromXml(m.Element("value")))
                    Next
                    Return s
                Case "array"
                    ' Arrays come back as Object() of raw values and structs as XmlRpcStruct,
                    ' whatever type the interface method declares, unlike XML-RPC.NET, which maps
                    ' the response onto the declared return type.
                    Return e.Element("data").Elements("value").Select(Function(x) FromXml(x)).ToArray()
                Case Else
                    Return e.Value
            End Select
        End Function

    End Module

End Namespace
