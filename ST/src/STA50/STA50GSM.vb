Option Strict On
Option Explicit On

Imports Obraria

Namespace STA50

    ''' <summary>Rappresenta il controllo accessi STA50 con modem GSM/GPRS</summary>
    <ComponentModel.Description("Controllo accessi STA50 con modem")> _
    <HAL.ShortDescription("STA50 v9.0+ GSM")> _
    <Runtime.InteropServices.ProgId("ST.STA50.STA50GSM")> _
    <Runtime.InteropServices.ClassInterface(Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
    Public Class STA50GSM
        Inherits STA50Base

#Region " Overrides "

        '
        ' Overridden property Stream
        '
        Overrides ReadOnly Property Stream() As Obraria.Streams.CommunicationStream
            Get
                Return Me._stream
            End Get
        End Property
        '
        ' Overridden property ConfigType
        '
        Overrides ReadOnly Property ConfigType() As System.Type
            Get
                Return GetType(STxGSMConfig)
            End Get
        End Property
        '
        ' Overrides property Connected
        '
        Overrides ReadOnly Property Connected() As Boolean
            Get
                ' The connection counts as live only while the port is open and the CDC flag is
                ' set; an open port with CDC false reports not connected.
                Return Me._stream.IsOpen AndAlso Me._stream.CDC
            End Get
        End Property
        '
        ' Comportamento specifico per lo STA50 GSM
        '
        Public Overrides Sub OnConnectionOpening(ByVal e As System.ComponentModel.CancelEventArgs)
            ' The base class handler runs before any modem settings are applied to the stream.
            MyBase.OnConnectionOpening(e)

            ' Without a stream there is nothing to configure, so the connection attempt is
            ' cancelled instead.
            If _stream Is Nothing Then
                e.Cancel = True
                Return
            End If

            Try

                ' Config is cast to the type that ConfigType reports; a config of another type
                ' makes the cast throw, which the Catch below handles.
                With CType(Config, STxGSMConfig)

                    ' Port name, baud rate, number to dial, read timeout and line terminator are
                    ' copied from the config on every opening, so config changes apply from the
                    ' next connection.
                    _stream.PortName = .PortName
                    _stream.Baudrate = .BaudRate
                    _stream.PhoneNumber = .PhoneNumber
                    _stream.ReadTimeout = .ReadTimeOut
                    _stream.NewLine = .NewLine

                End With

            Catch ex As Exception
                ' The opening is flagged as cancelled and the exception is still rethrown, so the
                ' caller sees both.
                e.Cancel = True
                Throw
            End Try

            Return

        End Sub


#End Region

#Region " Metodi "

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Declared WithEvents so that its CDCChanged event reaches _stream_CDCChanged below.
        ''' </summary>
        Private WithEvents _stream As New Obraria.Streams.GSMStream

        Private Sub _stream_CDCChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _stream.CDCChanged
            ' A CDC drop while the port is still open means the link was lost, so the device
            ' disconnects and only then reports NoMobilePhoneSignal; a CDC change on a closed port
            ' is ignored.
            If Me._stream.CDC = False AndAlso Me._stream.IsOpen Then
                Me.Disconnect()
                Me.RaiseConnectionStateChanged(HAL.Enums.DeviceConnectionState.NoMobilePhoneSignal)
            End If
        End Sub

#End Region

    End Class

End Namespace
