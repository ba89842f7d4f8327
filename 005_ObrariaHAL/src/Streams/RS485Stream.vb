Imports System.IO.Ports

Namespace Global.Obraria.Streams

    ''' <summary>Linea seriale (RS-485 tramite convertitore) su una porta del sistema.</summary>
    Public Class RS485Stream
        Inherits CommunicationStream

        Protected _port As SerialPort

        Public Property PortName As String = "COM1"
        Public Property Baudrate As Integer = 9600
        Public Property ReadBufferSize As Integer = 4096

        Public Overrides ReadOnly Property IsOpen As Boolean
            Get
                Return _port IsNot Nothing AndAlso _port.IsOpen
            End Get
        End Property

        Public Overrides ReadOnly Property HasData As Boolean
            Get
                Return IsOpen AndAlso _port.BytesToRead > 0
            End Get
        End Property

        Public Overrides Sub Open()
            Close()
            _port = New SerialPort(PortName, Baudrate, Parity.None, 8, StopBits.One)
            _port.ReadBufferSize = ReadBufferSize
            _port.NewLine = NewLine
            _port.Open()
        End Sub

        Public Overrides Sub Close()
            If _port IsNot Nothing Then
                If _port.IsOpen Then _port.Close()
                _port = Nothing
            End If
        End Sub

        Public Overrides Sub Flush()
            If IsOpen Then _port.DiscardInBuffer()
        End Sub

        Public Overrides Sub Write(ByVal data As Byte())
            _port.Write(data, 0, data.Length)
        End Sub

        Public Overrides Function ReadByte() As Integer
            If Not HasData Then Return -1
            Return _port.ReadByte()
        End Function

    End Class

End Namespace
