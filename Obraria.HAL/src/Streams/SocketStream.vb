Imports System.Net.Sockets

Namespace Global.Obraria.Streams

    ''' <summary>Connessione TCP verso un dispositivo Ethernet.</summary>
    Public Class SocketStream
        Inherits CommunicationStream

        Private _client As TcpClient
        Private _stream As NetworkStream

        Public Property HostName As String = "127.0.0.1"
        Public Property Port As Integer

        Public Overrides ReadOnly Property IsOpen As Boolean
            Get
                ' Connected reflects the state as of the last socket operation, so a peer that has
                ' just closed may still read as open until the next read or write.
                Return _client IsNot Nothing AndAlso _client.Connected
            End Get
        End Property

        Public Overrides ReadOnly Property HasData As Boolean
            Get
                ' Available counts bytes already received by the socket, so testing it never
                ' blocks.
                Return IsOpen AndAlso _client.Available > 0
            End Get
        End Property

        Public Overrides Sub Open()
            ' A previous connection is closed first, so Open can also reconnect.
            Close()
            _client = New TcpClient()
            ' Connect blocks until the connection is made, or throws if it fails.
            _client.Connect(HostName, Port)
            _stream = _client.GetStream()
        End Sub

        Public Overrides Sub Close()
            If _client IsNot Nothing Then
                ' Closing the client also closes its stream, so both references are cleared
                ' together.
                _client.Close()
                _client = Nothing
                _stream = Nothing
            End If
        End Sub

        Public Overrides Sub Write(ByVal data As Byte())
            _stream.Write(data, 0, data.Length)
        End Sub

        Public Overrides Function ReadByte() As Integer
            ' Returning -1 when nothing has arrived keeps ReadByte from blocking on the network
            ' stream.
            If Not HasData Then Return -1
            Return _stream.ReadByte()
        End Function

    End Class

End Namespace
