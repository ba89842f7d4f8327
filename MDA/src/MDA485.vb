' Serial RS485 terminal: it supplies an RS485Stream as the channel and MDA485Config as its
' settings type. Each time a connection is about to open, it copies port, speed, timeout and line
' ending from Config into the stream.
Option Explicit On
Option Strict On

Imports Obraria.HAL
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Obraria.Streams

<ProgId("MDA.MDA485"), ClassInterface(ClassInterfaceType.AutoDual), ShortDescription("MDA v4.0+ Seriale"), System.ComponentModel.Description("Bollatrice Meridiana RS485")> Public Class MDA485
    Inherits MDABase
    Private _stream As New RS485Stream
    Public Overrides ReadOnly Property Stream As CommunicationStream
        Get
            Return _stream
        End Get
    End Property
    Public Overrides ReadOnly Property ConfigType As System.Type
        Get
            Return GetType(MDA485Config)
        End Get
    End Property
    Public Overrides Sub OnConnectionOpening(e As System.ComponentModel.CancelEventArgs)
        MyBase.OnConnectionOpening(e)
        If _stream Is Nothing Then
            e.Cancel = True : Exit Sub
        End If
        Try
            ' Config must be an MDA485Config; a failed cast or setter cancels the opening, and the
            ' exception still reaches the caller.
            With CType(Config, MDA485Config)
                _stream.PortName = .PortName
                _stream.Baudrate = .BaudRate
                _stream.ReadTimeout = .ReadTimeOut
                _stream.NewLine = .NewLine
            End With

            ' The read buffer is fixed at 512 KiB (524288 bytes), whatever the configuration says.
            _stream.ReadBufferSize = 1024 * 512
        Catch ex As Exception
            e.Cancel = True
            Throw
        End Try
    End Sub

End Class
