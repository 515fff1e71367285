' Returns the first address the local host name resolves to, which may be IPv6, or loopback on any
' failure.
Option Strict Off
Option Explicit On

Imports System.Net

Namespace TB.Web
Public Module modWeb

    'Gibt die lokale Ipadresse aus
    Public Function IpAddress() As String
        Try
            Return Dns.GetHostAddresses(Dns.GetHostName)(0).ToString
        Catch e As Exception
            Return "127.0.0.1"
        End Try
    End Function

End Module
End Namespace
