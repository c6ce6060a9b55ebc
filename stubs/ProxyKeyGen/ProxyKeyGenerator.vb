' Stand-in for the outside library ProxyKeyGen (ProxyKeyGen.ProxyKeyGenerator), which cannot be had.
' It gives the key bytes that ACCTCPClient sends first to a GPRS proxy: here the proxy's address and
' port as ASCII text ("address:port"), since the real key format is not known.
Namespace ProxyKeyGen
    Public Class ProxyKeyGenerator
        Public Function GenerateProxyKeyByteArray(ByVal ipAddress As String, ByVal port As Integer) As Byte()
            Return System.Text.Encoding.ASCII.GetBytes(ipAddress & ":" & port.ToString())
        End Function
    End Class
End Namespace
