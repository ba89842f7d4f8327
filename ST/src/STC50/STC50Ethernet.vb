Imports System.ComponentModel, System.Globalization
Imports System.Runtime.InteropServices
Imports Obraria.HAL, Obraria.Streams
Imports System.Net

Namespace STC50

    ''' <summary>STC50 Ethernet</summary>
    <Description("Terminale carburanti STC50 Ethernet")> _
    <ProgId("ST.STC50.STC50Ethernet")> _
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
    <ShortDescriptionAttribute("STC50 Ethernet")> _
    Public Class STC50Ethernet : Inherits STC50Base

        ''' <summary>
        ''' The same socket stream serves the object for its whole life and is returned by Stream;
        ''' OnConnectionOpening sets its host, port and read timeout again before each open.
        ''' </summary>
        Private _stream As New SocketStream

        Public Overrides ReadOnly Property Stream() As CommunicationStream
            Get
                Return _stream
            End Get
        End Property

        ''' <summary>
        ''' OnConnectionOpening casts Config to this type, so a config of another class fails there.
        ''' </summary>
        Public Overrides ReadOnly Property ConfigType() As System.Type
            Get
                Return GetType(STxEthernetConfig)
            End Get
        End Property

#Region " Connessione "

        ''' <summary>
        ''' Resolves the configured host through DNS and uses only the first address returned. Any
        ''' failure, including a DNS error, marks the opening as cancelled and is rethrown.
        ''' </summary>
        Public Overrides Sub OnConnectionOpening(ByVal e As CancelEventArgs)
            ' The base call throws when Config is Nothing, so the cast below runs only with a
            ' config set.
            MyBase.OnConnectionOpening(e)
            If _stream Is Nothing Then
                e.Cancel = True : Exit Sub
            End If
            Try
                With DirectCast(Config, STxEthernetConfig)
                    Dim ip As IPAddress() = Dns.GetHostAddresses(.IPAddress)
                    Dim strIP As String = ""
                    ' If DNS returns no address, HostName gets an empty string and nothing fails
                    ' at this step.
                    If ip.Length >= 1 Then strIP = ip(0).ToString()
                    _stream.HostName = strIP
                    _stream.Port = .Port
                    ' These settings are read from Config at each opening, so changes to it apply
                    ' on the next connection.
                    _stream.ReadTimeout = .ReadTimeOut
                End With
            Catch ex As Exception
                e.Cancel = True : Throw
            End Try
        End Sub

#End Region

    End Class

End Namespace
