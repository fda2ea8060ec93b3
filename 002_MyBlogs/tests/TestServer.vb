Imports System.Net

Friend Module TestServer
    ''' <summary>
    ''' Starts the stand-in blog server on a free loopback port, for user ann with password secret.
    ''' </summary>
    Function StartBlogServer() As Stubs.BlogServer
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Return New Stubs.BlogServer(port, "ann", "secret")
    End Function
End Module
