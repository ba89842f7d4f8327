Imports System.Net
Imports System.Net.Sockets
Imports Obraria.Streams

Public Class StreamTests

    <Fact>
    Public Sub SocketStreamExchangesBytes()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim s As New SocketStream With {.HostName = "127.0.0.1", .Port = CType(listener.LocalEndpoint, IPEndPoint).Port}
        s.Open()
        Using peer = listener.AcceptTcpClient()
            Assert.Equal(-1, s.ReadByte())
            s.Write({65})
            Assert.Equal(65, peer.GetStream().ReadByte())
            peer.GetStream().WriteByte(66)
            Dim limit = Now.AddSeconds(2)
            While Not s.HasData AndAlso Now < limit
                Threading.Thread.Sleep(10)
            End While
            Assert.Equal(66, s.ReadByte())
        End Using
        s.Close()
        Assert.False(s.IsOpen)
        listener.Stop()
    End Sub

End Class
