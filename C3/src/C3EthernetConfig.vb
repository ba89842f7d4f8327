' Holds the connection settings for one networked device, with defaults from the property
' initializers. The parameterless constructor keeps all of them, while the other one overrides
' host, port, timeout and terminator and resets DoorId to 1.
Imports Obraria.HAL
Imports System.ComponentModel
Imports System.Runtime.InteropServices

<Description("Configurazione per bollatrici C3 Ethernet"), ClassInterface(ClassInterfaceType.AutoDual)>  _
<ProgId("C3.C3EthernetConfig")> _
Public Class C3EthernetConfig
    Inherits DeviceConfig

    Public Property IPAddress As String = "127.0.0.1"
    Public Property Port As Int32 = 80
    Public Property SubnetMask As String
    Public Property Gateway As String
    Public Property NewLine As String = vbCrLf
    Public Property ReadTimeOut As Integer = 1000
    Public Property DoorId As Integer = 1

    Public Sub New()
    End Sub

    Public Sub New(tcpHost As String, tcpPort As Integer, Optional readTimeOut As Integer = 1000, Optional newLine As String = vbCrLf)

        Me.IPAddress = tcpHost
        Me.Port = tcpPort
        Me.NewLine = newLine
        Me.ReadTimeOut = readTimeOut
        Me.DoorId = 1

    End Sub

    Public Overrides Function ToString() As String
        ' Gives host:port, so the defaults render with :80 after the host.
        Return Me.IPAddress & ":" & Me.Port
    End Function

End Class
