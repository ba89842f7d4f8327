' Provides the settings classes for serial, Ethernet and GSM terminals, plus the abstract base
' that implements the terminal commands over whatever channel a derived class supplies. Each
' command builds a request carrying the device Address and hands it to Send, which calls the
' inherited SendRequest and turns error responses into exceptions; the command then casts the
' reply to the response type it expects. Commands answered by a plain yes or no go through
' Success. Replies arrive byte by byte: OnPacketComplete decides when a closing </ans> or
' </exception> tag ends the packet. OnParseData then builds the response object and fills it from
' the raw bytes.
Option Explicit On
Option Strict On

Imports Obraria.HAL
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Obraria.Streams

<System.ComponentModel.Description("Configurazione per bollatrici Meridiana RS485"), ClassInterface(ClassInterfaceType.AutoDual), ProgId("MDA.MDA485Config")> Public Class MDA485Config
    Inherits DeviceConfig
    Private _portName As String = "COM1"
    Private _baudRate As Integer = 9600
    Private _readTimeOut As Integer = 1000
    ''' <summary>
    ''' CR LF is the default line ending that MDA485 copies to its stream as NewLine.
    ''' </summary>
    Private _newLine As String = ControlChars.CrLf
    Private _delayBeforeRead As Integer = 20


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
            Return Me._readTimeOut
        End Get
        Set(ByVal value As Integer)
            Me._readTimeOut = value
        End Set
    End Property

    Public Property NewLine() As String
        Get
            Return Me._newLine
        End Get
        Set(ByVal value As String)
            Me._newLine = value
        End Set
    End Property

    Public Property DelayBeforeRead As Integer
        Get
            Return Me._delayBeforeRead
        End Get
        Set(value As Integer)
            Me._delayBeforeRead = value
        End Set
    End Property

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Here the optional delayBeforeRead comes before readTimeOut, so the third argument of a
    ''' positional call is the delay, not the timeout.
    ''' </summary>
    Public Sub New(ByVal portName As String, ByVal baudRate As Integer, Optional delayBeforeRead As Integer = 20, Optional ByVal readTimeOut As Integer = 1000, Optional ByVal newLine As String = ControlChars.CrLf)
        _portName = portName
        Me._baudRate = baudRate
        Me._readTimeOut = readTimeOut
        Me._delayBeforeRead = delayBeforeRead
        Me._newLine = newLine
    End Sub

    Public Overrides Function ToString() As String
        ' For example, the defaults give "COM1 9600BPS".
        Return _portName & " " & _baudRate & "BPS"
    End Function
End Class

<System.ComponentModel.Description("Configurazione per bollatrici Meridiana Ethernet"), ClassInterface(ClassInterfaceType.AutoDual), ProgId("MDA.MDAEthernetConfig")> Public Class MDAEthernetConfig
    Inherits DeviceConfig

    Private _TCPHost As String = "127.0.0.1"
    Private _port As Integer = 80
    ''' <summary>
    ''' SubnetMask and Gateway start as Nothing and are set only through their properties; neither
    ''' the constructor nor ToString uses them.
    ''' </summary>
    Private _subnetmask As String
    Private _gateway As String
    Private _newLine As String = ControlChars.CrLf
    Private _readTimeOut As Integer = 1000

    Public Property IPAddress() As String
        Get
            Return _TCPHost
        End Get
        Set(ByVal value As String)
            _TCPHost = value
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

    Public Property SubnetMask() As String
        Get
            Return _subnetmask
        End Get
        Set(ByVal value As String)
            _subnetmask = value
        End Set
    End Property

    Public Property Gateway() As String
        Get
            Return _gateway
        End Get
        Set(ByVal value As String)
            _gateway = value
        End Set
    End Property

    Public Property NewLine() As String
        Get
            Return Me._newLine
        End Get
        Set(ByVal value As String)
            Me._newLine = value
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

    Public Sub New()
    End Sub

    Public Sub New(ByVal tcpHost As String, ByVal tcpPort As Integer, Optional ByVal readTimeOut As Integer = 1000, Optional ByVal newLine As String = ControlChars.CrLf)
        _TCPHost = tcpHost
        _port = tcpPort
        _newLine = newLine
        _readTimeOut = readTimeOut
    End Sub

    Public Overrides Function ToString() As String
        Return _TCPHost & ":" & _port
    End Function

End Class

<System.ComponentModel.Description("Configurazione per bollatrici Meridiana GSM"), ClassInterface(ClassInterfaceType.AutoDual), ProgId("MDA.MDAGSMConfig")> Public Class MDAGSMConfig
    Inherits DeviceConfig

    Private _portName As String = "COM1"
    Private _baudRate As Integer = 9600
    ''' <summary>
    ''' The parameterless constructor keeps this 30000 timeout, while the other constructor's
    ''' readTimeOut defaults to 1000 when omitted.
    ''' </summary>
    Private _readTimeOut As Integer = 30000
    Private _newLine As String = ControlChars.CrLf
    Private _phoneNumber As String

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


    Public Sub New()
    End Sub

    Public Sub New(ByVal portName As String, ByVal baudRate As Integer, ByVal phoneNumber As String, Optional ByVal readTimeOut As Integer = 1000, Optional ByVal newLine As String = ControlChars.CrLf)
        _portName = portName
        _baudRate = baudRate
        _readTimeOut = readTimeOut
        _phoneNumber = phoneNumber
        _newLine = newLine
    End Sub

    Public Overrides Function ToString() As String
        ' Returns Nothing while no phone number is set.
        Return _phoneNumber
    End Function

End Class

''' <summary>
''' Base dei terminali MDA: i comandi, ognuno una richiesta XML e la sua risposta &lt;ans&gt;
''' (o &lt;exception&gt; se il terminale la rifiuta). Le classi derivate danno il canale.
''' </summary>
<DeviceFamily("MDA", 1)> _
<System.ComponentModel.Description("Bollatrice MDA")> _
Public MustInherit Class MDABase
    Inherits Device

#Region "Comandi"

    <DeviceCommand()> _
    Public Function GetFirmwareVersion() As String
        ' Each command casts Send's result to one concrete response type. This holds only if the
        ' request's CreateResponse, called in OnParseData, returns that type; otherwise DirectCast
        ' throws InvalidCastException.
        Return DirectCast(Send(New GetVersionRequest(Me.Address)), GetVersionResponse).Version
    End Function

    ''' <summary>Numero dei record non ancora scaricati.</summary>
    <DeviceCommand()> _
    Public Function GetCount() As Integer
        ' GetRecords checks this same count before it downloads anything.
        Return DirectCast(Send(New GetCountRequest(Me.Address)), GetCountResponse).Count
    End Function

    ''' <summary>
    ''' Scarica i record non ancora scaricati. Con GetCount a zero non invia la richiesta.
    ''' </summary>
    <DeviceCommand()> _
    Public Function GetRecords() As Record()
        ' When records are waiting this costs two round trips, count then records; with none,
        ' callers get an empty array, not Nothing.
        If Me.GetCount() = 0 Then Return New Record() {}
        Return DirectCast(Send(New GetRecordsRequest(Me.Address)), GetRecordsResponse).Records
    End Function

    ''' <summary>Il contenuto della memoria dei record, in esadecimale.</summary>
    <DeviceCommand()> _
    Public Function GetAllRecords() As String
        Return DirectCast(Send(New GetAllRecordsRequest(Me.Address)), GetAllRecordsResponse).EEPROMContent
    End Function

    ''' <summary>Segna come scaricati tutti i record.</summary>
    <DeviceCommand()> _
    Public Function ClearPointers() As Boolean
        Return Success(New ClearDataRequest(Me.Address))
    End Function

    <DeviceCommand()> _
    Public Function SetDateTime(ByVal time As Date) As Boolean
        ' The time is sent as given; no time-zone conversion happens here.
        Return Success(New SetTimeRequest(Me.Address, time))
    End Function

    <DeviceCommand()> _
    Public Function GetErrors() As Enums.DeviceErrors
        Return DirectCast(Send(New GetErrorsRequest(Me.Address)), GetErrorsResponse).Errors
    End Function

    <DeviceCommand()> _
    Public Function ClearErrors() As Boolean
        Return Success(New ClearErrorsRequest(Me.Address))
    End Function

    <DeviceCommand()> _
    Public Function SetKeys(ByVal keys As KeyList) As Boolean
        ' ToArray copies the list, so changes made to keys after the call do not reach the
        ' request.
        Return Success(New SetKeysRequest(Me.Address, keys.ToArray()))
    End Function

    <DeviceCommand()> _
    Public Function ClearKeys() As Boolean
        Return Success(New ClearKeysRequest(Me.Address))
    End Function

    <DeviceCommand()> _
    Public Function SetAlarms(ByVal alarms As Alarm()) As Boolean
        Return Success(New SetAlarmsRequest(Me.Address, alarms))
    End Function

    <DeviceCommand()> _
    Public Function ClearAlarms() As Boolean
        Return Success(New ClearAlarmsRequest(Me.Address))
    End Function

    <DeviceCommand()> _
    Public Function LoadText(ByVal index As Integer, ByVal text As String) As Boolean
        ' The index and text go to the terminal without any check here.
        Return Success(New LoadTextRequest(Me.Address, index, text))
    End Function

    ''' <summary>workingDays: 12 mesi di 8 cifre esadecimali, bit j = giorno j+1.</summary>
    <DeviceCommand()> _
    Public Function SetWorkingDays(ByVal workingDays As String) As Boolean
        ' The string is passed through unchecked; for one month, "0000001F" sets bits 0 to 4,
        ' which are days 1 to 5.
        Return Success(New SetWorkingDaysRequest(Me.Address, workingDays))
    End Function

    <DeviceCommand()> _
    Public Function RestoreDefault() As Boolean
        Return Success(New RestoreDefaultRequest(Me.Address))
    End Function

#End Region

    ''' <summary>
    ''' Shared by the commands whose reply is only a boolean; a reply that is not a BoolResponse
    ''' throws InvalidCastException.
    ''' </summary>
    Private Function Success(ByVal request As MDARequest) As Boolean
        Return DirectCast(Send(request), BoolResponse).Success
    End Function

    ''' <summary>
    ''' Invia la richiesta e ritorna la sua risposta; un errore di comunicazione o di formato e
    ''' un &lt;exception&gt; del terminale diventano eccezioni.
    ''' </summary>
    Private Function Send(ByVal request As MDARequest) As Response
        ' Errors are checked before returning, so the cast in each command only sees real answers.
        Dim response As Response = SendRequest(request)
        If TypeOf response Is ExceptionResponse Then
            ' A communication or format failure is rethrown as the exception that the response
            ' carries.
            Throw DirectCast(response, ExceptionResponse).Exception
        ElseIf TypeOf response Is DeviceExceptionResponse Then
            With DirectCast(response, DeviceExceptionResponse)
                ' A rejection by the terminal becomes a plain Exception whose message carries the
                ' terminal's error type and text.
                Throw New Exception(String.Format("Il terminale ha rifiutato la richiesta ({0}): {1}", .Type, .Message))
            End With
        End If
        ' Only non-error responses reach the command methods.
        Return response
    End Function

    ''' <summary>Una risposta è completa al tag di chiusura &lt;/ans&gt; o &lt;/exception&gt;.</summary>
    Protected Overrides Sub OnPacketComplete(ByVal e As PacketCompleteEventArgs)
        MyBase.OnPacketComplete(e)
        ' The buffer holds the reply's bytes received so far; only its end decides completeness.
        Dim rx As List(Of Byte) = e.ReceiveBuffer
        ' Only the tail is read, as this runs after every byte of the reply.
        If rx.Count > 0 AndAlso rx(rx.Count - 1) = AscW(">"c) Then
            ' 12 is the length of "</exception>", the longer tag; Math.Min keeps GetRange inside
            ' buffers shorter than that.
            Dim n As Integer = Math.Min(rx.Count, 12)
            Dim tail As String = Util.GetString(rx.GetRange(rx.Count - n, n).ToArray())
            ' When the last byte is not '>', IsComplete is left unchanged.
            e.IsComplete = tail.EndsWith("</ans>") OrElse tail.EndsWith("</exception>")
        End If
    End Sub

    ''' <summary>
    ''' &lt;ans&gt; diventa la risposta della richiesta, &lt;exception&gt; una
    ''' DeviceExceptionResponse; SetProperties verifica il CRC.
    ''' </summary>
    Protected Overrides Sub OnParseData(ByVal sender As Object, ByVal e As ParseDataEventArgs)
        MyBase.OnParseData(sender, e)
        ' The whole buffer is decoded, so tags anywhere in the reply count, not just at its end.
        Dim text As String = Util.GetString(e.ReceiveBuffer.ToArray())
        ' A reply holding "</ans>" is always treated as an answer, even if "</exception>" also
        ' appears in it. Only an exception tag without an answer tag yields a
        ' DeviceExceptionResponse.
        If text.IndexOf("</ans>") < 0 AndAlso text.IndexOf("</exception>") >= 0 Then
            e.Response = New DeviceExceptionResponse(Me.Address)
        Else
            ' The request chooses its own response type, which is the type the command methods
            ' later cast to.
            e.Response = e.Request.CreateResponse()
        End If
        ' The raw bytes, not the decoded text, are handed to the response to parse.
        e.Response.SetProperties(e.ReceiveBuffer.ToArray())
    End Sub

End Class
