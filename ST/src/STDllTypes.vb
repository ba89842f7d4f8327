' Three COM-visible settings classes, each derived from DeviceConfig, hold the connection
' parameters for STx devices reached over an RS485 serial port, a TCP endpoint or a GSM modem on a
' serial port. The properties are plain stored values with no checks. COM creation by ProgId goes
' through the parameterless constructor, which fills defaults; .NET callers can use the
' constructor that takes the values, whose optional arguments mostly repeat those defaults.
' ToString gives a short label for each connection.
Imports Obraria.HAL
Imports System.ComponentModel
Imports System.Runtime.InteropServices

''' <summary>
''' ProgId lets COM clients create the class by name, and AutoDual builds a class interface from the
''' public members, so renaming, reordering or changing their signatures changes what existing COM
''' clients bind to.
''' </summary>
<ProgId("ST.STx485Config")> _
<ClassInterface(ClassInterfaceType.AutoDual)> _
<Description("Configurazione per periferiche STx RS485")> _
Public Class STx485Config
    Inherits DeviceConfig

    'Nel caso di RS485, il DeviceName ha la forma portName:baudRate
    Private _portName As String
    Private _baudRate As Integer
    Private _readTimeOut As Integer
    Private _newLine As String
    Private _delayBeforeRead As Integer

    'PROPERTIES
    '----------
    Public Property PortName() As String
        Get
            Return _portName
        End Get
        Set(ByVal value As String)
            _portName = value
        End Set
    End Property

    Public Property BaudRate() As Integer
        Get
            Return _baudRate
        End Get
        Set(ByVal value As Integer)
            _baudRate = value
        End Set
    End Property

    Public Property ReadTimeOut() As Integer
        Get
            Return _readTimeOut
        End Get
        Set(ByVal value As Integer)
            _readTimeOut = value
        End Set
    End Property

    Public Property NewLine() As String
        Get
            Return _newLine
        End Get
        Set(ByVal value As String)
            _newLine = value
        End Set
    End Property

    Public Property DelayBeforeRead() As Integer
        Get
            Return _delayBeforeRead
        End Get
        Set(ByVal value As Integer)
            _delayBeforeRead = value
        End Set
    End Property

    'COSTRUTTORE
    '-----------
    Public Sub New()
        ' These defaults match the optional arguments of the other constructor (delay 20, timeout
        ' 1000, CRLF), so a change here should be made there too to keep both creation paths
        ' alike.
        _portName = "COM1"
        _baudRate = 9600
        _readTimeOut = 1000
        _delayBeforeRead = 20
        _newLine = vbCrLf
    End Sub

    ''' <summary>
    ''' delayBeforeRead comes before readTimeOut here, the reverse of the field order, so positional
    ''' callers passing a third argument set the delay, not the timeout.
    ''' </summary>
    Public Sub New(ByVal portName As String, ByVal baudRate As Integer, Optional ByVal delayBeforeRead As Integer = 20, Optional ByVal readTimeOut As Integer = 1000, Optional ByVal newLine As String = vbCrLf)
        _portName = portName
        _baudRate = baudRate
        _readTimeOut = readTimeOut
        _delayBeforeRead = delayBeforeRead
        _newLine = newLine
    End Sub

    'METHODS
    '-------
    Public Overrides Function ToString() As String
        ' A default instance gives "COM1 9600BPS".
        Return _portName & " " & _baudRate & "BPS"
    End Function

End Class

<ProgId("ST.STxEthernetConfig")> _
<ClassInterface(ClassInterfaceType.AutoDual)> _
<Description("Configurazione per periferiche STx Ethernet")> _
Public Class STxEthernetConfig
    Inherits DeviceConfig

    Private _IPAddress As String
    Private _port As Integer
    Private _newLine As String
    Private _readTimeOut As Integer

    Public Property IPAddress() As String
        Get
            Return _IPAddress
        End Get
        Set(ByVal value As String)
            _IPAddress = value
        End Set
    End Property

    Public Property Port() As Integer
        Get
            Return _port
        End Get
        Set(ByVal value As Integer)
            _port = value
        End Set
    End Property

    Public Property NewLine() As String
        Get
            Return _newLine
        End Get
        Set(ByVal value As String)
            _newLine = value
        End Set
    End Property

    Public Property ReadTimeOut() As Integer
        Get
            Return _readTimeOut
        End Get
        Set(ByVal value As Integer)
            _readTimeOut = value
        End Set
    End Property


    ''' <summary>
    ''' Defaults point to the local loopback on port 80, with the same timeout and line ending as
    ''' the optional arguments below.
    ''' </summary>
    Public Sub New()
        _IPAddress = "127.0.0.1"
        _port = 80
        _newLine = vbCrLf
        _readTimeOut = 1000
    End Sub

    ''' <summary>
    ''' tcpHost is stored as given in IPAddress without parsing, so a host name is kept unchanged.
    ''' </summary>
    Public Sub New(ByVal tcpHost As String, ByVal tcpPort As Integer, Optional ByVal readTimeOut As Integer = 1000, Optional ByVal newLine As String = vbCrLf)
        _IPAddress = tcpHost
        _port = tcpPort
        _newLine = newLine
        _readTimeOut = readTimeOut
    End Sub

    Public Overrides Function ToString() As String
        Return _IPAddress & ":" & _port
    End Function

End Class

<ProgId("ST.STxGSMConfig")> _
<Description("Configurazione per periferiche STx GSM")> _
<ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class STxGSMConfig
    Inherits DeviceConfig

    Private _portName As String
    Private _baudRate As Integer
    Private _readTimeOut As Integer
    Private _newLine As String
    Private _phoneNumber As String

    'PROPERTIES
    '----------
    Public Property PortName() As String
        Get
            Return _portName
        End Get
        Set(ByVal value As String)
            _portName = value
        End Set
    End Property

    Public Property BaudRate() As Integer
        Get
            Return _baudRate
        End Get
        Set(ByVal value As Integer)
            _baudRate = value
        End Set
    End Property

    Public Property ReadTimeOut() As Integer
        Get
            Return _readTimeOut
        End Get
        Set(ByVal value As Integer)
            _readTimeOut = value
        End Set
    End Property

    Public Property NewLine() As String
        Get
            Return _newLine
        End Get
        Set(ByVal value As String)
            _newLine = value
        End Set
    End Property

    Public Property PhoneNumber() As String
        Get
            Return _phoneNumber
        End Get
        Set(ByVal value As String)
            _phoneNumber = value
        End Set
    End Property

    'COSTRUTTORE
    '-----------
    Public Sub New()
        ' Unlike the 1000 default of the other constructor, this path sets a 30000 timeout, and it
        ' leaves the phone number as Nothing.
        _portName = "COM1"
        _baudRate = 9600
        _readTimeOut = 30000
        _newLine = vbCrLf
    End Sub

    ''' <summary>
    ''' phoneNumber is the third positional argument and is required, ahead of the optional timeout
    ''' and line ending.
    ''' </summary>
    Public Sub New(ByVal portName As String, ByVal baudRate As Integer, ByVal phoneNumber As String, Optional ByVal readTimeOut As Integer = 1000, Optional ByVal newLine As String = vbCrLf)
        _portName = portName
        _baudRate = baudRate
        _readTimeOut = readTimeOut
        _phoneNumber = phoneNumber
        _newLine = newLine
    End Sub

    'METHODS
    '-------
    Public Overrides Function ToString() As String
        ' Only the phone number is shown, so a default-constructed instance returns Nothing.
        Return _phoneNumber
    End Function

End Class
