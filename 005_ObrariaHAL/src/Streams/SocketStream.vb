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
                Return _client IsNot Nothing AndAlso _client.Connected
            End Get
        End Property

        Public Overrides ReadOnly Property HasData As Boolean
            Get
                Return IsOpen AndAlso _client.Available > 0
            End Get
        End Property

        Public Overrides Sub Open()
            Close()
            Dim client As New TcpClient()
            _client = client
            ' The connection is made on a thread of its own (not the pool's, which may be busy)
            ' so that it can be given up after ReadTimeout.
            Dim err As Exception = Nothing
            Dim t As New Threading.Thread(Sub()
                                              Try
                                                  client.Connect(HostName, Port)
                                              Catch ex As Exception
                                                  err = ex
                                              End Try
                                          End Sub)
            t.IsBackground = True
            t.Start()
            If Not t.Join(Math.Max(ReadTimeout, 1000)) Then err = New TimeoutException(String.Format("Connessione a {0}:{1} non riuscita", HostName, Port))
            If err IsNot Nothing Then
                Close()
                Throw err
            End If
            _stream = _client.GetStream()
        End Sub

        Public Overrides Sub Close()
            If _client IsNot Nothing Then
                _client.Close()
                _client = Nothing
                _stream = Nothing
            End If
        End Sub

        Public Overrides Sub Write(ByVal data As Byte())
            _stream.Write(data, 0, data.Length)
        End Sub

        Public Overrides Function ReadByte() As Integer
            If Not HasData Then Return -1
            Return _stream.ReadByte()
        End Function

    End Class

End Namespace
