''' <summary>
''' Replaces each [domain] placeholder in a service address with the given domain.
''' </summary>
Public Class cProxy

    Public Shared Function proxyReturn(ByVal blg As String, Optional ByVal bDomain As String = "", Optional ByVal bDir As String = "")

        blg = blg.Replace("[domain]", bDomain)


        Return blg
    End Function

End Class
