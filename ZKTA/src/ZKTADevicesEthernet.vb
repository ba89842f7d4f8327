' Adds a TCP/IP connection to the shared terminal base and defines four concrete terminals that
' differ only in the reader and display types they pass up. When Connect raises the opening event,
' the base check for a configuration runs first. Then the configured host is resolved and its
' first address is handed to the device object's Connect_Net. A refused connection sets Cancel, so
' the base Connect reports failure.
Imports System.Net
Imports Obraria.HAL
Imports Obraria.Streams
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports zkemkeeper

''' <summary>
''' Rappresenta una bollatrice generica Ethernet
''' </summary>
<Description("Bollatrice ZKTA Ethernet")> _
<ProgId("ZKTA.ZKTAEthernet")> _
<ClassInterface(ClassInterfaceType.AutoDual)> _
<ShortDescription("ZKTA Ethernet")> _
Public MustInherit Class ZKTAEthernet
    Inherits ZKTA.ZKTABase

    ''' <summary>
    ''' Il tipo di configurazione associata al dispositivo
    ''' </summary>
    ''' <value>Il tipo di oggetto DeviceConfig atteso</value>
    ''' <returns>Il tipo di oggetto DeviceConfig associato al dispositivo</returns>
    Public Overrides ReadOnly Property ConfigType As System.Type
        Get
            ' OnConnectionOpening and IsOnline both cast Config to this type, so a configuration
            ' of another class makes them throw InvalidCastException.
            Return GetType(ZKTAEthernetConfig)
        End Get
    End Property

    Public Overrides Sub OnConnectionOpening(ByVal e As System.ComponentModel.CancelEventArgs)

        ' Runs first, so a missing Config throws before the cast below.
        MyBase.OnConnectionOpening(e)

        ' Otteniamo la configurazione del dispositivo
        Try
            Dim conf As ZKTAEthernetConfig = CType(Config, ZKTAEthernetConfig)
            ' Accepts a host name or a literal address; only the first address returned is used.
            Dim addresses As IPAddress() = System.Net.Dns.GetHostAddresses(conf.IPAddress)

            Dim host As String = ""
            ' With no addresses, host stays empty and the connect attempt is still made.
            If addresses.Length >= 1 Then
                host = addresses(0).ToString()
            End If

            ' When Connect_Net returns False, Cancel makes ZKTABase.Connect return False and skip
            ' the opened event.
            e.Cancel = Not TheDevice.Connect_Net(host, conf.Port)
            conf = Nothing
        Catch ex As Exception
            ' The rethrown exception leaves Connect before _connected is assigned, and SendRequest
            ' turns it into an ExceptionResponse.
            e.Cancel = True
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Checks reachability by pinging the configured address without opening a device connection;
    ''' Config must already be set.
    ''' </summary>
    Public Function IsOnline() As Boolean

        ' Otteniamo la configurazione del dispositivo
        Dim cfg As ZKTAEthernetConfig = CType(Me.Config, ZKTAEthernetConfig)

        Return My.Computer.Network.Ping(cfg.IPAddress)

    End Function

    Public Sub New(ByVal readerType As ReaderTypes, ByVal displayType As DisplayTypes)
        MyBase.New(readerType, displayType)
    End Sub

End Class

''' <summary>
''' Each concrete class adds only its COM identity and descriptions. Its parameterless constructor
''' fixes the reader and display types, e.g. BioEthernet is Fingerprint with ColorTFT.
''' </summary>
<Description("Bollatrice/Controllo accessi con lettore di impronte e display in bianco e nero Ethernet")> _
<ShortDescriptionAttribute("ZKTA Biometrica Ethernet (B/W LCD)")> _
<ProgId("ZKTA.BioBlackAndWhiteEthernet")> _
<ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class BioBlackAndWhiteEthernet
    Inherits ZKTA.ZKTAEthernet

    Public Sub New()
        MyBase.New(ReaderTypes.Fingerprint, DisplayTypes.BlackAndWhiteLCD)
    End Sub

End Class

<Description("Bollatrice/Controllo accessi con lettore di impronte e display a colori Ethernet")> _
<ShortDescriptionAttribute("ZKTA Biometrica Ethernet (Color TFT)")> _
<ProgId("ZKTA.BioEthernet")> _
<ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class BioEthernet
    Inherits ZKTA.ZKTAEthernet

    Public Sub New()
        MyBase.New(ReaderTypes.Fingerprint, DisplayTypes.ColorTFT)
    End Sub

End Class

<Description("Bollatrice/Controllo accessi con lettore RFID e display in bianco e nero Ethernet")> _
<ShortDescriptionAttribute("ZKTA RFID Ethernet (B/W LCD)")> _
<ProgId("ZKTA.RFIDBlackAndWhiteEthernet")> _
<ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class RFIDBlackAndWhiteEthernet
    Inherits ZKTA.ZKTAEthernet

    Public Sub New()
        MyBase.New(ReaderTypes.RFID, DisplayTypes.BlackAndWhiteLCD)
    End Sub

End Class

<Description("Bollatrice/Controllo accessi con lettore RFID e display a colori Ethernet")> _
<ShortDescriptionAttribute("ZKTA RFID Ethernet (Color TFT)")> _
<ProgId("ZKTA.RFIDEthernet")> _
<ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class RFIDEthernet
    Inherits ZKTA.ZKTAEthernet

    Public Sub New()
        MyBase.New(ReaderTypes.RFID, DisplayTypes.ColorTFT)
    End Sub

End Class
