' Adapts the shared MDABase device logic to a network link by supplying a socket-based stream and
' the Ethernet configuration type. Just before a connection opens, the configured host is resolved
' through DNS, and the first address, port and read timeout are copied onto the stream. Resolution
' failures cancel the open and rethrow. IsOnline checks reachability separately with a ping.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Obraria.HAL
Imports Obraria.Streams

<ProgId("MDA.MDAEthernet")> _
<Description("Bollatrice Meridiana Ethernet")> _
<ClassInterface(ClassInterfaceType.AutoDual)> _
<ShortDescription("MDA v4.0+ Ethernet")> _
Public Class MDAEthernet
    Inherits MDABase

    Private _stream As New SocketStream
    Public Overrides ReadOnly Property Stream As Obraria.Streams.CommunicationStream
        Get
            Return _stream
        End Get
    End Property

    Public Overrides ReadOnly Property ConfigType As System.Type
        Get
            Return GetType(MDAEthernetConfig)
        End Get
    End Property

    Public Overrides Sub OnConnectionOpening(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnConnectionOpening(e)

        ' With no stream there is nothing to configure, so the open is cancelled instead of going
        ' ahead.
        If _stream Is Nothing Then
            e.Cancel = True
            Exit Sub
        End If

        Try
            With CType(Config, MDAEthernetConfig)
                ' Only the first resolved address is used: a host that resolves to two addresses
                ' connects to the first one. No addresses leaves HostName as the empty string.
                Dim addrList() As System.Net.IPAddress = System.Net.Dns.GetHostAddresses(.IPAddress)
                Dim sAddr As String = ""
                If addrList.Length >= 1 Then
                    sAddr = addrList(0).ToString
                End If
                _stream.HostName = sAddr
                _stream.Port = .Port
                _stream.ReadTimeout = .ReadTimeOut
            End With
        Catch ex As Exception
            ' Cancelling before rethrowing stops the open, and the caller still receives the
            ' original DNS or configuration exception.
            e.Cancel = True
            Throw
        End Try
    End Sub

    Public Function IsOnline() As Boolean
        ' Pings the configured host text directly rather than the address resolved when the
        ' connection opened.
        Return My.Computer.Network.Ping(CType(Config, MDAEthernetConfig).IPAddress)
    End Function

End Class
