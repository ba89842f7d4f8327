' Drives an access-control controller over TCP through the native calls exposed by Plcommpro. Each
' device command builds a request and passes it to SendRequest, which opens a connection if none
' is open, calls the request's Send with DeviceHandle, and closes the connection again only when
' it opened it itself. Each command then unpacks the response by type: the expected type yields
' the value, DeviceExceptionResponse becomes a new Exception with an Italian message,
' ExceptionResponse rethrows the wrapped exception, and anything else gives a default value.
' OnConnectionOpening builds the connection string from a C3EthernetConfig and obtains the native
' handle, and OnConnectionClosing releases it. C3Utils holds error-code texts and the packed date
' and time formats.
Imports Obraria.HAL
Imports System.IO
Imports System.Security
Imports System.Security.Cryptography
Imports System.ComponentModel
Imports Obraria.HAL.Utils

#Region "Device"


''' <summary>
''' Abstract base for the device family; a subclass must supply a ConfigType of C3EthernetConfig, or
''' opening a connection throws NotImplementedException.
''' </summary>
<DeviceFamilyAttribute("C3", FamilyCode), _
Description("Bollatrice C3"), _
System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual), _
System.Runtime.InteropServices.ProgId("C3.C3Base")> _
Public MustInherit Class C3Base
    Inherits Device

    ''' <summary>
    ''' Native connection handle, zero while closed; OnConnectionOpening sets it,
    ''' OnConnectionClosing resets it, and SendRequest hands it to each request.
    ''' </summary>
    Protected DeviceHandle As IntPtr = IntPtr.Zero
    ''' <summary>
    ''' Changed only by Connect and Disconnect, from the Cancel flag left by their hooks.
    ''' </summary>
    Private _connected As Boolean = False

    Public Overrides ReadOnly Property Stream As Obraria.Streams.CommunicationStream
        Get
            ' No stream is used; every exchange goes through the native handle instead.
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' A null request returns an ExceptionResponse instead of throwing, so callers handle it like
    ''' any other failure.
    ''' </summary>
    Public Function SendRequest(req As C3Request) As Response
        Dim resp As Response = Nothing
        If req Is Nothing Then
            Return New ExceptionResponse(New NullReferenceException("l'argomento req non può essere NULL"))
        End If

        ' The state is captured before Connect so the Finally block closes only a connection this
        ' call opened; a connection the caller opened stays open across several requests.
        Dim connected = Me.Connected
        Try
            ' When Connect returns False because opening was cancelled, nothing is sent and
            ' Nothing is returned, which each command turns into its default value.
            If Me.Connect() Then
                resp = req.Send(Me.DeviceHandle)
            End If
        Catch ite As System.Reflection.TargetInvocationException
            Return New ExceptionResponse(ite.InnerException)
        Catch ex As Exception
            Return New ExceptionResponse(ex)
        Finally
            ' This runs even after the Return in a Catch. Disconnect can still throw, because
            ' OnConnectionClosing rethrows, so that error escapes SendRequest despite the handlers
            ' above.
            If Not connected Then
                Disconnect()
            End If
        End Try

        Return resp
    End Function

    Public Overrides ReadOnly Property Connected As Boolean
        Get
            Return Me._connected
        End Get
    End Property

    ''' <summary>
    ''' Exceptions from OnConnectionOpening (null config, unsupported config type, failed native
    ''' connect) propagate and leave _connected unchanged; inside SendRequest they become an
    ''' ExceptionResponse.
    ''' </summary>
    Public Function Connect() As Boolean
        Dim args As New System.ComponentModel.CancelEventArgs(False)
        OnConnectionOpening(args)
        _connected = Not args.Cancel
        If Me._connected Then
            OnConnectionOpened(EventArgs.Empty)
            Return True
        End If

        Return False
    End Function

    Public Function Disconnect() As Boolean
        Dim args As New System.ComponentModel.CancelEventArgs(False)
        OnConnectionClosing(args)
        ' Cancelling the close keeps the flag True; if the hook throws, this line is never reached
        ' and the flag keeps its earlier value.
        _connected = args.Cancel
        If Not Me._connected Then
            OnConnectionClosed(EventArgs.Empty)
            Return True
        End If

        Return False
    End Function

    <DeviceCommand()> _
    Public Function GetFirmwareVersion() As String
        ' Unlike the other commands, there is no DeviceExceptionResponse branch here; the method
        ' returns "" when nothing was sent or the response has an unexpected type.
        Dim req As New GetVersionRequest(Me.Address)
        Dim resp As Response = Me.SendRequest(req)

        If resp IsNot Nothing Then
            If TypeOf resp Is GetVersionResponse Then
                Return DirectCast(resp, GetVersionResponse).Version
            ElseIf TypeOf resp Is ExceptionResponse Then
                Throw DirectCast(resp, ExceptionResponse).Exception
            End If
        End If

        Return ""
    End Function

    <DeviceCommand()> _
    Public Function GetCount() As Integer
        ' The door comes from Config.Item("DoorId"). Requests that use it fail the same
        ' way as the others if the key is missing.
        Dim req As New GetCountRequest(Me.Address, Me.Config.Item("DoorId"))
        Dim resp As Response = Me.SendRequest(req)
        If resp IsNot Nothing Then
            If TypeOf resp Is IntResponse Then
                Return DirectCast(resp, IntResponse).Value
            ElseIf TypeOf resp Is DeviceExceptionResponse Then
                Throw New Exception("Impossibile leggere il numero di recor da scaricare a causa del seguente errore: " + DirectCast(resp, DeviceExceptionResponse).Message)
            ElseIf TypeOf resp Is ExceptionResponse Then
                Throw DirectCast(resp, ExceptionResponse).Exception
            End If
        End If
        ' -1 means no request was sent or the response type was not recognised; real failures
        ' throw instead.
        Return -1
    End Function

    <DeviceCommand()> _
    Public Function ClearPointers() As Boolean
        ' DeviceExceptionResponse is tested before ExceptionResponse here and in the other
        ' commands; if the first derives from the second, swapping the tests would lose the
        ' specific message.
        Dim req As New ClearDataRequest(Me.Address, Me.Config.Item("DoorId"))
        Dim resp As Response = Me.SendRequest(req)
        If resp IsNot Nothing Then
            If TypeOf resp Is BoolResponse Then
                Return DirectCast(resp, BoolResponse).Success
            ElseIf TypeOf resp Is DeviceExceptionResponse Then
                Throw New Exception("Impossibile azzerare i puntatori dei dati a causa del seguente errore: " + DirectCast(resp, DeviceExceptionResponse).Message)
            ElseIf TypeOf resp Is ExceptionResponse Then
                Throw DirectCast(resp, ExceptionResponse).Exception
            End If
        End If
        Return False
    End Function

    <DeviceCommand()> _
    Public Function SetDateTime(ByVal time As Date) As Boolean
        Dim req As New SetTimeRequest(Me.Address, time)
        Dim resp As Response = Me.SendRequest(req)
        If resp IsNot Nothing Then
            If TypeOf resp Is BoolResponse Then
                Return DirectCast(resp, BoolResponse).Success
            ElseIf TypeOf resp Is DeviceExceptionResponse Then
                Throw New Exception("Impossibile impostare la data a causa del seguente errore: " + DirectCast(resp, DeviceExceptionResponse).Message)
            ElseIf TypeOf resp Is ExceptionResponse Then
                Throw DirectCast(resp, ExceptionResponse).Exception
            End If
        End If
        Return False
    End Function

    <DeviceCommand()> _
    Public Function GetDateTime() As Date
        Dim req As New GetTimeRequest(Me.Address)
        Dim resp As Response = Me.SendRequest(req)
        If resp IsNot Nothing Then
            If TypeOf resp Is DateTimeResponse Then
                Return DirectCast(resp, DateTimeResponse).DateValue
            ElseIf TypeOf resp Is DeviceExceptionResponse Then
                Throw New Exception("Impossibile impostare la data a causa del seguente errore: " + DirectCast(resp, DeviceExceptionResponse).Message)
            ElseIf TypeOf resp Is ExceptionResponse Then
                Throw DirectCast(resp, ExceptionResponse).Exception
            End If
        End If

        ' Date.MinValue is the sentinel for a missing or unrecognised response.
        Return Date.MinValue
    End Function

    <DeviceCommand()> _
    Public Function GetRecords() As Record()

        Dim req As New GetRecordsRequest(Me.Address, Me.Config.Item("DoorId"))
        Dim resp As Response = Me.SendRequest(req)
        If resp IsNot Nothing Then
            If TypeOf resp Is GetRecordsResponse Then
                Return DirectCast(resp, GetRecordsResponse).Records
            ElseIf TypeOf resp Is DeviceExceptionResponse Then
                Throw New Exception("Impossibile terminare lo scarico dei dati a causa del seguente errore: " + DirectCast(resp, DeviceExceptionResponse).Message)
            ElseIf TypeOf resp Is ExceptionResponse Then
                Throw DirectCast(resp, ExceptionResponse).Exception
            End If
        End If

        Return New Record() {}
    End Function

    <DeviceCommand()> _
    Public Function GetRecordsTable() As RecordTableSchema.C3RecordDataTable
        ' Exceptions from GetRecords propagate, so no partial table is returned.
        Dim records = Me.GetRecords
        Dim table As New RecordTableSchema.C3RecordDataTable

        If records.Length > 0 Then
            For i = 0 To records.Length - 1
                ' Arguments must follow the parameter order of AddC3RecordRow in the generated
                ' table.
                table.AddC3RecordRow(records(i).DeviceId, records(i).Operation, records(i).RecordDate, records(i).Key, records(i).EventType)
            Next
        End If

        ' Rows added to a DataTable are marked Added; AcceptChanges marks them Unchanged, so the
        ' table does not report the downloaded rows as pending edits.
        table.AcceptChanges()

        Return table
    End Function

    <DeviceCommand()> _
    Public Function GetSecuritySettings() As SecuritySettingsSchema
        Dim req As New GetSecuritySettingsRequest(Me.Address, Me.Config.Item("DoorId"))
        Dim resp As Response = Me.SendRequest(req)
        If resp IsNot Nothing Then
            If TypeOf resp Is GetSecuritySettingsResponse Then
                Return DirectCast(resp, GetSecuritySettingsResponse).Dataset
            ElseIf TypeOf resp Is DeviceExceptionResponse Then
                Throw New Exception("Impossibile terminare lo scarico delle impostazioni di sicurezza a causa del seguente errore: " + DirectCast(resp, DeviceExceptionResponse).Message)
            ElseIf TypeOf resp Is ExceptionResponse Then
                Throw DirectCast(resp, ExceptionResponse).Exception
            End If
        End If

        ' Returns an empty dataset when nothing was sent or the response was not recognised.
        Return New SecuritySettingsSchema
    End Function

    <DeviceCommand()> _
    Public Function SetSecuritySettings(ByVal dst As SecuritySettingsSchema) As Boolean
        Dim req As New SetSecuritySettingsRequest(Me.Address, Me.Config.Item("DoorId"), dst)
        Dim resp As Response = Me.SendRequest(req)
        If resp IsNot Nothing Then
            If TypeOf resp Is BoolResponse Then
                Return DirectCast(resp, BoolResponse).Success
            ElseIf TypeOf resp Is DeviceExceptionResponse Then
                Throw New Exception("Impossibile terminare l'invio delle impostazioni di sicurezza a causa del seguente errore: " + DirectCast(resp, DeviceExceptionResponse).Message)
            ElseIf TypeOf resp Is ExceptionResponse Then
                Throw DirectCast(resp, ExceptionResponse).Exception
            End If
        End If

        Return False
    End Function

    <DeviceCommand()> _
    Public Function SetIP(ByVal ip As String, ByVal netmask As String, ByVal gateway As String) As Boolean
        Dim req As New SetIPRequest(Me.Address, ip, netmask, gateway)
        Dim resp As Response = Me.SendRequest(req)
        If resp IsNot Nothing Then
            If TypeOf resp Is BoolResponse Then
                Return DirectCast(resp, BoolResponse).Success
            ElseIf TypeOf resp Is DeviceExceptionResponse Then
                Throw New Exception("Impossibile impostare il nuovo indirizzo IP a causa del seguente errore: " + DirectCast(resp, DeviceExceptionResponse).Message)
            ElseIf TypeOf resp Is ExceptionResponse Then
                Throw DirectCast(resp, ExceptionResponse).Exception
            End If
        End If

        Return False
    End Function

    'MAC address, IPAddress, ComPwd
    Public Shared Function SetIP(ByVal mac As String, ByVal ip As String) As Boolean
        ' Needs no open connection or instance: it broadcasts over UDP and picks the device by its
        ' MAC, with an empty ComPwd. Any negative return counts as failure.
        Return Plcommpro.ModifyIPAddress("UDP", "255.255.255.255", "MAC=" + mac + ",IPAddress=" + ip + ",ComPwd=") >= 0
    End Function

    Public Function SetDoorDriverTime(ByVal time As Integer) As Boolean
        ' The value is passed to the request unchanged; no range check is made here.
        Dim req As New SetDoorDriveTimeRequest(Me.Address, Me.Config.Item("DoorId"), time)
        Dim resp As Response = Me.SendRequest(req)
        If resp IsNot Nothing Then
            If TypeOf resp Is BoolResponse Then
                Return DirectCast(resp, BoolResponse).Success
            ElseIf TypeOf resp Is DeviceExceptionResponse Then
                Throw New Exception("Impossibile impostare la la durata del relè a causa del seguente errore: " + DirectCast(resp, DeviceExceptionResponse).Message)
            ElseIf TypeOf resp Is ExceptionResponse Then
                Throw DirectCast(resp, ExceptionResponse).Exception
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Broadcasts a UDP search and parses the reply text, which is written into a buffer of 65536
    ''' bytes. It returns an empty array when the search call returns a negative value.
    ''' </summary>
    Private Shared Function SearchDevices() As DeviceInfo()
        Dim count As Integer = 0
        Dim buffer As Byte() = New Byte(65535) {}

        Dim deviceList As List(Of DeviceInfo) = New List(Of DeviceInfo)

        Dim ret As Integer = Plcommpro.SearchDevice("UDP", "255.255.255.255", buffer(0))
        If ret >= 0 Then
            ' The whole buffer is decoded with the system default encoding, so the unused trailing
            ' zero bytes become characters in the last piece.
            Dim deviceStr As String = System.Text.Encoding.Default.GetString(buffer)
            ' Line breaks become tabs, so both separators split the text into one piece per entry
            ' or field.
            deviceStr = deviceStr.Replace(ChrW(13) + ChrW(10), ChrW(9))
            Dim deviceInfoArray As String() = deviceStr.Split(New Char() {ChrW(9)})

            ' The last piece is skipped. Example: "A" CRLF "B" CRLF followed by zeros splits into
            ' "A", "B" and the zero-filled rest; only "A" and "B" reach FromString, and any piece
            ' it rejects is dropped.
            While count < deviceInfoArray.Length - 1
                Dim device As New DeviceInfo
                If device.FromString(deviceInfoArray(count)) Then
                    deviceList.Add(device)
                End If
                count += 1
            End While
        End If

        Return deviceList.ToArray
    End Function

    ''' <summary>
    ''' Calling with no arguments passes an empty array to the request.
    ''' </summary>
    Public Function GetParams(ByVal ParamArray params As Enums.Parameters()) As ParamCollection
        Dim req As GetParamsRequest = New GetParamsRequest(Me.Address, params)
        Dim resp As Response = Me.SendRequest(req)

        If resp IsNot Nothing Then
            If TypeOf resp Is ParamCollectionResponse Then
                Return DirectCast(resp, ParamCollectionResponse).Collection
            ElseIf TypeOf resp Is DeviceExceptionResponse Then
                Throw New Exception("Impossibile leggere i parametri a causa del seguente errore: " + DirectCast(resp, DeviceExceptionResponse).Message)
            ElseIf TypeOf resp Is ExceptionResponse Then
                Throw DirectCast(resp, ExceptionResponse).Exception
            End If
        End If
        Return New ParamCollection
    End Function

    Public Function SetParams(ByVal params As ParamCollection) As Boolean
        Dim req As New SetParamsRequest(Me.Address, params)
        Dim resp As Response = Me.SendRequest(req)
        If resp IsNot Nothing Then
            If TypeOf resp Is BoolResponse Then
                Return DirectCast(resp, BoolResponse).Success
            ElseIf TypeOf resp Is DeviceExceptionResponse Then
                Throw New Exception("Impossibile impostare i parametri a causa del seguente errore: " + DirectCast(resp, DeviceExceptionResponse).Message)
            ElseIf TypeOf resp Is ExceptionResponse Then
                Throw DirectCast(resp, ExceptionResponse).Exception
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' The base hook runs first. The native connection is opened below whatever Cancel value it
    ''' leaves, and any exception thrown here reaches Connect.
    ''' </summary>
    Public Overrides Sub OnConnectionOpening(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnConnectionOpening(e)
        If Me.Config Is Nothing Then
            Throw New NullReferenceException("La proprietà Config del dispositivo non può essere NULL")
        End If

        Dim address As String = ""
        ' This compares the declared ConfigType exactly, not the runtime type of Config; among the
        ' classes shown, only C3Ethernet passes.
        If Me.ConfigType Is GetType(C3EthernetConfig) Then
            Dim config As C3EthernetConfig = Me.Config
            ' Accepts a host name or a literal address; the first resolved address is used, and an
            ' empty host is used if none resolves.
            Dim ips As Net.IPAddress() = System.Net.Dns.GetHostAddresses(config.IPAddress)
            Dim host As String = ""
            If ips.Length >= 1 Then
                host = ips(0).ToString
            End If
            address = String.Format("protocol=TCP,ipaddress={0},port={1},timeout={2},passwd=", host, config.Port, config.ReadTimeOut)
            config = Nothing
        Else
            Throw New NotImplementedException("Tipo di comunicazione non supportato")
        End If

        ' An existing handle is reused, so a repeated Connect does not open a second native
        ' connection.
        If IntPtr.Zero = Me.DeviceHandle Then
            Me.DeviceHandle = Plcommpro.Connect(address)

            If Me.DeviceHandle = IntPtr.Zero Then
                Throw New IO.IOException("Open connection failed.The error is " & Plcommpro.PullLastError & ".")
            End If
        End If
    End Sub

    ''' <summary>
    ''' On failure the hook sets Cancel and rethrows. If the native Disconnect threw, DeviceHandle
    ''' is not cleared.
    ''' </summary>
    Public Overrides Sub OnConnectionClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnConnectionClosing(e)
        Try
            If IntPtr.Zero <> Me.DeviceHandle Then
                Plcommpro.Disconnect(Me.DeviceHandle)
                Me.DeviceHandle = IntPtr.Zero
            End If
        Catch ex As Exception
            e.Cancel = True
            Throw
        End Try
    End Sub

End Class

''' <summary>
''' Concrete Ethernet device; its only additions are the config type that the base connection code
''' requires and a ping check.
''' </summary>
<System.Runtime.InteropServices.ProgId("C3.C3Ethernet"), _
ShortDescriptionAttribute("C3 Ethernet"), _
Description("Controllo accessi C3-100 Ethernet"), _
System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
Public Class C3Ethernet
    Inherits C3Base

    Public Overrides ReadOnly Property ConfigType As System.Type
        Get
            Return GetType(C3EthernetConfig)
        End Get
    End Property

    Public Overrides Sub OnConnectionOpening(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnConnectionOpening(e)
    End Sub

    Public Function IsOnline() As Boolean
        ' Pings the configured address directly, whatever the state of DeviceHandle or Connected.
        Dim config As C3EthernetConfig = Me.Config
        Return My.Computer.Network.Ping(config.IPAddress)

    End Function

End Class
#End Region

''' <summary>
''' Shared helpers; the private constructor prevents instances.
''' </summary>
Friend Class C3Utils

    ''' <summary>
    ''' Maps negative status codes to English text; any code not listed gives "Unknown".
    ''' </summary>
    Public Shared Function GetErrorDescription(ByVal code As Integer) As String
        Select Case code
            Case -1
                Return "The command is not sent successfully"
            Case -2
                Return "The command has no response "
            Case -3
                Return "The buffer is not enough "
            Case -4
                Return "The decompression fails "
            Case -5
                Return "The length of the read data is not correct "
            Case -6
                Return "The length of the decompressed data is not consistent with the expected length "
            Case -7
                Return "The command is repeated "
            Case -8
                Return "The connection is not authorized "
            Case -9
                Return "Data error: The CRC result is failure "
            Case -10
                Return "Data error: PullSDK cannot resolve the data "
            Case -11
                Return "Data parameter error "
            Case -12
                Return "The command is not executed correctly "
            Case -13
                Return "Command error: This command is not available "
            Case -14
                Return "The communication password is not correct "
            Case -15
                Return "Fail to write the file "
            Case -16
                Return "Fail to read the file "
            Case -17
                Return "The file does not exist "
            Case -99
                Return "Unknown error "
            Case -100
                Return "The table structure does not exist "
            Case -101
                Return "In the table structure, the Condition field does not exit "
            Case -102
                Return "The total number of fields is not consistent "
            Case -103
                Return "The sequence of fields is not consistent "
            Case -104
                Return "Real-time event data error "
            Case -105
                Return "Data errors occur during data resolution. "
            Case -106
                Return "Data overflow: The delivered data is more than 4 MB in length "
            Case -107
                Return "Fail to get the table structure "
            Case -108
                Return "Invalid options "
            Case -201
                Return "LoadLibrary failure "
            Case -202
                Return "Fail to invoke the interface "
            Case -203
                Return "Communication initialization fails "
            Case -301
                Return "Requested TCP/IP version error"
            Case -302
                Return "Incorrect version number "
            Case -303
                Return "Fail to get the protocol type "
            Case -304
                Return "Invalid SOCKET "
            Case -305
                Return "SOCKET error "
            Case -306
                Return "HOST error "
            Case Else
                Return "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' Counts seconds from 2000 with fixed 31-day months and 372-day years, so values are packed
    ''' fields rather than elapsed time. Example: 2001-02-03 04:05:06 gives day index
    ''' 1*372+1*31+2=405, then 405*86400+4*3600+5*60+6=35006706. Dates from about October 2066
    ''' exceed the Integer range, and dates before 2000 give negative values.
    ''' </summary>
    Public Shared Function Date2Int(ByVal value As Date) As Integer
        Return ((((value.Year - 2000) * 12 * 31) + ((value.Month - 1) * 31) + (value.Day - 1)) * 86400) _
                + (value.Hour * 60 * 60) + (value.Minute * 60) + value.Second
    End Function

    ''' <summary>
    ''' Reverses Date2Int by the same fixed divisors: 35006706 gives second 6, minute 5, hour 4, day
    ''' 405 Mod 31+1=3, month 13 Mod 12+1=2, year 1+2000=2001. A value that decodes to a day the
    ''' real month lacks, such as 30 February, or a negative value, makes the Date constructor
    ''' throw.
    ''' </summary>
    Public Shared Function Int2Date(ByVal value As Integer) As Date
        Dim second As Integer = (value Mod 60)
        Dim minute As Integer = ((value \ 60) Mod 60)
        Dim hour As Integer = ((value \ 3600) Mod 24)
        Dim day As Integer = ((value \ 86400) Mod 31) + 1
        Dim month As Integer = ((value \ 2678400) Mod 12) + 1
        Dim year As Integer = ((value \ 32140800)) + 2000

        Return New Date(year, month, day, hour, minute, second)
    End Function

    ''' <summary>
    ''' Packs two times as HHMM numbers, the earlier one in the upper 16 bits and the later one in
    ''' the lower 16, whatever the argument order. Example: from 08:30 and to 17:45 give
    ''' (830&lt;&lt;16)+1745=54396625, the same as with the two times swapped. The day part of from
    ''' and the date part of to are ignored.
    ''' </summary>
    Public Shared Function Time2Int(ByVal from As TimeSpan, ByVal [to] As Date) As Integer
        If ((from.Hours * 100) + from.Minutes) > (([to].Hour * 100) + [to].Minute) Then
            Return ((CInt([to].Hour) * 100 + [to].Minute) << 16) + (from.Hours * 100 + from.Minutes)
        Else
            Return ((CInt(from.Hours) * 100 + from.Minutes) << 16) + ([to].Hour * 100 + [to].Minute)
        End If
    End Function

    ''' <summary>
    ''' Inverse of Time2Int: index 0 is the HHMM time in the upper 16 bits, index 1 the one in the
    ''' lower 16. Example: 54396625 gives 08:30 and 17:45; 0 gives two zero times.
    ''' </summary>
    Public Shared Function Int2Time(ByVal value As Integer) As TimeSpan()
        Dim from As Integer = value >> 16
        Dim [to] As Integer = value And &HFFFF
        ' TimeSpan normalises minute values of 60 or more, so a malformed HHMM such as 75 gives
        ' 01:15 rather than an error.
        Return New TimeSpan() {New TimeSpan(from \ 100, from Mod 100, 0), New TimeSpan([to] \ 100, [to] Mod 100, 0)}
    End Function

    Private Sub New()
    End Sub
    
End Class
