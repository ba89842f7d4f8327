' Serial variant of the STC50 terminal. It owns one RS485Stream, exposes it as the device stream,
' and declares STx485Config as its configuration type. Before each connection opens, it copies the
' port, baud rate, read timeout and newline from that configuration onto the stream.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Obraria.HAL
Imports Obraria.Streams

Namespace STC50
#Region " STC50 Seriale "

    ''' <summary>Terminale Comunicazioni seriale STC50</summary>
    <Description("STC50 Seriale")> _
    <ProgId("ST.STC50.STC50RS485")> _
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
    <ShortDescriptionAttribute("STC50 Seriale")> _
    Public Class STC50RS485 : Inherits STC50Base

        ''' <summary>
        ''' The stream is created once with the object and reused for every connection.
        ''' </summary>
        Private _stream As New RS485Stream

        Public Overrides ReadOnly Property Stream() As Obraria.Streams.CommunicationStream
            Get
                Return _stream
            End Get
        End Property

        Public Overrides ReadOnly Property ConfigType() As System.Type
            Get
                Return GetType(STx485Config)
            End Get
        End Property

#Region " Connessione "

        Public Overrides Sub OnConnectionOpening(ByVal e As CancelEventArgs)
            MyBase.OnConnectionOpening(e)
            If _stream Is Nothing Then
                e.Cancel = True : Exit Sub
            End If
            ' The receive buffer size set below is computed as a Double: 1024 * 1024 / 2 = 524288.
            Try
                ' A Config of another type makes DirectCast throw. The Catch then cancels the
                ' opening and rethrows.
                With DirectCast(Config, STx485Config)
                    _stream.PortName = .PortName
                    _stream.Baudrate = .BaudRate
                    _stream.ReadTimeout = .ReadTimeOut
                    DirectCast(_stream, CommunicationStream).NewLine = .NewLine
                End With
                ' Imposto un buffer di ricezione grande
                _stream.ReadBufferSize = 1024# * 1024# / 2#
            Catch ex As Exception
                e.Cancel = True : Throw
            End Try
        End Sub

#End Region

    End Class

#End Region
End Namespace
