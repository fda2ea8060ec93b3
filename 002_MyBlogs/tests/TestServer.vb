Imports System.Net

Friend Module TestServer
    ''' <summary>
    ''' Starts the stand-in blog server on a free loopback port, for user ann with password secret.
    ''' </summary>
    Function StartBlogServer() As Stubs.BlogServer
        Return New Stubs.BlogServer(FreePort(), "ann", "secret")
    End Function

    Function FreePort() As Integer
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Return port
    End Function
End Module
