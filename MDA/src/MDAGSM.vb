Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Obraria.HAL
Imports Obraria.HAL.Enums
Imports Obraria.Streams

''' <summary>Terminale MDA raggiunto con una chiamata dal modem GSM su porta seriale.</summary>
<ProgId("MDA.MDAGSM")> _
<Description("Bollatrice MDA con modem")> _
<ClassInterface(ClassInterfaceType.AutoDual)> _
<ShortDescription("MDA v4.0+ con modem")> _
Public Class MDAGSM
    Inherits MDABase

    ''' <summary>
    ''' Connects to an MDA terminal by dialing through a GSM modem. Before the stream opens,
    ''' OnConnectionOpening copies the port, baud rate, phone number, read timeout and newline from
    ''' the MDAGSMConfig into the stream. Connected also requires carrier detect, and a carrier drop
    ''' while the port is open disconnects and reports Reconnecting.
    ''' </summary>
    Private WithEvents _stream As New GSMStream

    Public Overrides ReadOnly Property Stream As CommunicationStream
        Get
            Return _stream
        End Get
    End Property

    Public Overrides ReadOnly Property ConfigType As System.Type
        Get
            Return GetType(MDAGSMConfig)
        End Get
    End Property

    ''' <summary>Connesso solo con la porta aperta e la portante presente.</summary>
    Public Overrides ReadOnly Property Connected() As Boolean
        Get
            Return _stream.IsOpen AndAlso _stream.CDC
        End Get
    End Property

    Public Overrides Sub OnConnectionOpening(ByVal e As CancelEventArgs)
        MyBase.OnConnectionOpening(e)
        If _stream Is Nothing Then
            e.Cancel = True : Exit Sub
        End If
        Try
            ' A Config that is not an MDAGSMConfig throws here. The Catch sets Cancel and
            ' rethrows, so the error reaches the caller.
            With CType(Config, MDAGSMConfig)
                _stream.PortName = .PortName
                _stream.Baudrate = .BaudRate
                _stream.PhoneNumber = .PhoneNumber
                _stream.ReadTimeout = .ReadTimeOut
                _stream.NewLine = .NewLine
            End With
        Catch ex As Exception
            e.Cancel = True
            Throw
        End Try
    End Sub

    ''' <summary>Se cade la portante a porta aperta chiude la connessione.</summary>
    Private Sub _stream_CDCChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _stream.CDCChanged
        If Not _stream.CDC AndAlso _stream.IsOpen Then
            ' Disconnect raises its own closing events first, so handlers see Closed before
            ' Reconnecting.
            Me.Disconnect()
            Me.RaiseConnectionStateChanged(DeviceConnectionState.Reconnecting)
        End If
    End Sub

End Class
