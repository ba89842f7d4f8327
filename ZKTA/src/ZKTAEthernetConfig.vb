Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports Obraria.HAL

<ClassInterface(ClassInterfaceType.AutoDual)> _
<ProgId("ZKTA.ZKTAEthernetConfig")> _
<Description("Configurazione per bollatrici ZKTA Ethernet")> _
Public Class ZKTAEthernetConfig
    Inherits DeviceConfig

    ''' <summary>
    ''' Any host name or address that Dns.GetHostAddresses accepts works here, since the device
    ''' resolves it before connecting.
    ''' </summary>
    Private _TCPHost As String = "127.0.0.1"
    Private _port As Integer = 80
    Private _subnetmask As String
    Private _gateway As String
    Private _newLine As String = vbCrLf
    Private _readTimeOut As Integer = 1000

    Public Property IPAddress As String
        Get
            Return _TCPHost
        End Get
        Set(ByVal value As String)
            _TCPHost = value
        End Set
    End Property

    Public Property Port As Integer
        Get
            Return _port
        End Get
        Set(ByVal value As Integer)
            _port = value
        End Set
    End Property

    Public Property SubnetMask As String
        Get
            Return _subnetmask
        End Get
        Set(ByVal value As String)
            _subnetmask = value
        End Set
    End Property

    Public Property Gateway As String
        Get
            Return _gateway
        End Get
        Set(ByVal value As String)
            _gateway = value
        End Set
    End Property

    Public Property NewLine As String
        Get
            Return _newLine
        End Get
        Set(ByVal value As String)
            _newLine = value
        End Set
    End Property

    Public Property ReadTimeOut As Integer
        Get
            Return _readTimeOut
        End Get
        Set(ByVal value As Integer)
            _readTimeOut = value
        End Set
    End Property

    ''' <summary>
    ''' Keeps the field defaults. In both constructors SubnetMask and Gateway stay Nothing until
    ''' set.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Only readTimeOut and newLine fall back to the defaults; host and port must be given.
    ''' </summary>
    Public Sub New(ByVal tcpHost As String, ByVal tcpPort As Integer, Optional ByVal readTimeOut As Integer = 1000, Optional ByVal newLine As String = vbCrLf)
        _TCPHost = tcpHost
        _port = tcpPort
        _newLine = newLine
        _readTimeOut = readTimeOut
    End Sub

    Public Overrides Function ToString() As String
        Return _TCPHost & ":" & _port
    End Function

End Class
