Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports Obraria.HAL
Imports Obraria.HAL.Enums
Imports Obraria.Streams

''' <summary>The device under test: sends a text line, the answer is the next line.</summary>
<ShortDescription("Probe")>
Public Class ProbeDevice
    Inherits Device

    ''' <summary>
    ''' Set once by the constructor and returned unchanged by the Stream override, so every
    ''' dev.Stream in the tests is the very stream object the test built.
    ''' </summary>
    Private ReadOnly _stream As CommunicationStream

    ''' <summary>
    ''' Falls back to a SocketStream with no host or port; the tests that build a device this way
    ''' (Invoke, collection sorting) never send a request.
    ''' </summary>
    Public Sub New()
        Me.New(New SocketStream)
    End Sub

    Public Sub New(ByVal stream As CommunicationStream)
        _stream = stream
    End Sub

    Public Overrides ReadOnly Property Stream As CommunicationStream
        Get
            Return _stream
        End Get
    End Property

    ''' <summary>
    ''' Names ProbeConfig, the type whose properties ConfigSetsPropertiesByName sets by name and
    ''' which DeviceConfigFactory must create from its full name.
    ''' </summary>
    Public Overrides ReadOnly Property ConfigType As Type
        Get
            Return GetType(ProbeConfig)
        End Get
    End Property

    ''' <summary>
    ''' A reply counts as complete once its last received byte is 10, the line feed UpperTerminal
    ''' writes after each answer: "PING" plus a line feed is complete, "PI" alone keeps the device
    ''' reading.
    ''' </summary>
    Protected Overrides Sub OnPacketComplete(ByVal e As PacketCompleteEventArgs)
        e.IsComplete = e.ReceiveBuffer.Last = 10
    End Sub

    Protected Overrides Sub OnParseData(ByVal sender As Object, ByVal e As ParseDataEventArgs)
        ' Decodes the whole buffer as ASCII and TrimEnd drops the trailing line feed, so the bytes
        ' of "PING" plus a line feed become the ObjectResponse result "PING" that Answer unwraps.
        e.Response = New ObjectResponse(Encoding.ASCII.GetString(e.ReceiveBuffer.ToArray).TrimEnd)
    End Sub

    <DeviceCommand>
    Public Function Hello() As String
        ' Concatenates the device's Address, so a device with Address 7 answers "hello 7" when
        ' called through Invoke.
        Return "hello " & Address
    End Function

    <DeviceCommand>
    Public Function Twice(ByVal n As Integer) As Integer
        ' Invoke("Twice", 3) must pass 3 through to this parameter and give back 6.
        Return 2 * n
    End Function

    <DeviceCommand>
    Public Sub Fail()
        ' Invoke is expected to surface this exact exception type, not a wrapper.
        Throw New InvalidOperationException("fail")
    End Sub

    ''' <summary>
    ''' Without the DeviceCommand attribute this method is left out of GetMethods, and Invoke
    ''' refuses it with a plain Exception.
    ''' </summary>
    Public Sub NotACommand()
    End Sub

End Class

''' <summary>
''' Port is an Integer, so setting it to "x" by name fails conversion, while Host takes any string.
''' </summary>
Public Class ProbeConfig
    Inherits DeviceConfig
    Public Property Port As Integer
    Public Property Host As String
End Class

Public Class ProbeRequest
    Inherits Request

    Private ReadOnly _text As String

    Public Sub New(ByVal text As String)
        MyBase.New(1)
        _text = text
    End Sub

    ''' <summary>
    ''' Matches the ObjectResponse that OnParseData builds for each answer.
    ''' </summary>
    Public Overrides ReadOnly Property ResponseType As Type
        Get
            Return GetType(ObjectResponse)
        End Get
    End Property

    Public Overrides Function GetBytes() As Byte()
        ' The appended line feed is the terminator UpperTerminal splits on: "ping" goes out as 5
        ' bytes.
        Return Encoding.ASCII.GetBytes(_text & vbLf)
    End Function

End Class

''' <summary>The far end of the probe: answers each line in capitals, "silent" gets no answer.</summary>
Public Class UpperTerminal
    Inherits Terminal.TerminalBase

    ''' <summary>
    ''' Reads up to 256 bytes at a time and collects bytes until a line feed. Each full line is
    ''' answered in capitals with its own line feed and flushed, except "silent", which gets no
    ''' answer. The loop ends when Read returns 0 or the stream fails or is disposed.
    ''' </summary>
    Public Overrides Sub Serve(ByVal io As Stream, ByVal target As String)
        ' line persists across reads, so a request split over two reads is joined before it is
        ' answered.
        Dim line As New List(Of Byte), buf(255) As Byte
        Try
            Do
                Dim n = io.Read(buf, 0, buf.Length)
                If n <= 0 Then Return
                ' Take(n) keeps only the bytes this read filled; the rest of buf still holds older
                ' data.
                For Each b In buf.Take(n)
                    If b <> 10 Then
                        line.Add(b)
                        Continue For
                    End If
                    Dim text = Encoding.ASCII.GetString(line.ToArray)
                    line.Clear()
                    ' Leaving "silent" unanswered makes the device wait out its ReadTimeout, which
                    ' is how Exchange provokes timeouts.
                    If text = "silent" Then Continue For
                    Dim answer = Encoding.ASCII.GetBytes(text.ToUpperInvariant & vbLf)
                    io.Write(answer, 0, answer.Length)
                    ' Flushing after each answer sends it at once instead of leaving it buffered
                    ' while the device waits for it.
                    io.Flush()
                Next
            Loop
        Catch ex As IOException
        Catch ex As ObjectDisposedException
        End Try
    End Sub

End Class

' The factory test rescans the drivers that the program's form lists: not beside the form's tests.
<Collection("App")>
Public Class DeviceTests

    Private Shared Function Upper() As TcpListener
        ' Port 0 lets the system choose a free loopback port, which PortOf reads back, so tests
        ' never collide on a fixed port; each caller stops the listener at its end.
        Return Terminal.Program.Listen(New UpperTerminal, New IPEndPoint(IPAddress.Loopback, 0))
    End Function

    Private Shared Function PortOf(ByVal listener As TcpListener) As Integer
        Return CType(listener.LocalEndpoint, IPEndPoint).Port
    End Function

    Private Shared Function Answer(ByVal r As Response) As String
        ' Any response that is not an ObjectResponse, such as an ExceptionResponse, makes this
        ' cast throw and fails the calling assertion.
        Return CStr(DirectCast(r, ObjectResponse).Result)
    End Function

    ''' <summary>SendRequest with its events, SendRequestV2, and the timeout of both on a silent far end.</summary>
    Private Shared Sub Exchange(ByVal dev As ProbeDevice)
        ' 300 ms keeps the two silent requests below from making the test slow.
        dev.Stream.ReadTimeout = 300
        dev.RaiseCommunicationEvents = True
        Dim sent As New StringBuilder, received As New StringBuilder, senders As New List(Of Object)
        AddHandler dev.DataSent, Sub(s, e)
                                     senders.Add(s)
                                     sent.Append(Encoding.ASCII.GetString(e.Buffer))
                                 End Sub
        AddHandler dev.DataReceived, Sub(s, e)
                                         senders.Add(s)
                                         received.Append(Encoding.ASCII.GetString(e.Buffer))
                                     End Sub

        ' Over 64 bytes, so DataReceived fires while reading and at the end.
        Dim ping = "ping" & New String("."c, 70)
        ' The request is 74 characters: "ping" and 70 dots. The expected answer is the same text
        ' in capitals, with the dots unchanged.
        Assert.Equal(ping.ToUpper, Answer(dev.SendRequest(New ProbeRequest(ping))))
        ' The DataSent buffers together must equal exactly what went on the wire, line feed
        ' included.
        Assert.Equal(ping & vbLf, sent.ToString)
        ' The answer may arrive over several DataReceived events; only their concatenation is
        ' checked.
        Assert.Equal(ping.ToUpper & vbLf, received.ToString)
        Assert.All(senders, Sub(s) Assert.Same(dev, s))

        ' SendRequestV2 is checked only for its answer; the event text is not compared again.
        Assert.Equal("PONG", Answer(dev.SendRequestV2(New ProbeRequest("pong"))))

        ' TryCast gives Nothing for any other response type, and reading r.Exception then throws,
        ' which fails the test.
        Dim r = TryCast(dev.SendRequest(New ProbeRequest("silent")), ExceptionResponse)
        Assert.IsType(Of TimeoutException)(r.Exception)
        ' TimedOut stays set after the timed-out request and is checked here.
        Assert.True(dev.TimedOut)
        r = TryCast(dev.SendRequestV2(New ProbeRequest("silent")), ExceptionResponse)
        Assert.IsType(Of TimeoutException)(r.Exception)
    End Sub

    <Fact>
    Public Sub ExchangesOverTcp()
        Dim listener = Upper()
        Dim dev As New ProbeDevice(New SocketStream With {.HostName = "127.0.0.1", .Port = PortOf(listener)})
        Exchange(dev)
        ' The requests above ran without Connect, so the stream is expected to be closed again
        ' once they finish.
        Assert.False(dev.Stream.IsOpen)
        listener.Stop()
    End Sub

    <Fact>
    Public Sub ExchangesOverSerial()
        ' The terminal serves the Far side of the pair and the device opens the Near side; the
        ' Using block disposes the pair when the test ends.
        Using pty As New PtyPair
            Terminal.Program.Attach(New UpperTerminal, pty.Far)
            Exchange(New ProbeDevice(New RS485Stream With {.PortName = pty.Near, .Baudrate = 19200}))
        End Using
    End Sub

    <Fact>
    Public Sub ExchangesOverModem()
        Dim listener = Upper()
        Using pty As New PtyPair
            Terminal.Program.Attach(Terminal.Program.Create("modem"), pty.Far & "=127.0.0.1:" & PortOf(listener))
            Dim gsm As New GSMStream With {.PortName = pty.Near, .PhoneNumber = "0123456789"}
            Dim dev As New ProbeDevice(gsm)
            ' The program keeps a modem line open across requests.
            Assert.True(dev.Connect())
            Assert.True(gsm.CDC)
            Exchange(dev)
            ' Disconnect hangs up, so CDC drops; the next Connect must dial again and still reach
            ' the listener.
            dev.Disconnect()
            Assert.False(gsm.CDC)
            ' The modem hung up: it dials again.
            Assert.True(dev.Connect())
            Assert.Equal("AGAIN", Answer(dev.SendRequest(New ProbeRequest("again"))))
            dev.Disconnect()
        End Using
        listener.Stop()
    End Sub

    <Fact>
    Public Sub ModemWithoutAnswerFailsToOpen()
        Using pty As New PtyPair
            ' Nothing listens where the line is dialled.
            Dim listener As New TcpListener(IPAddress.Loopback, 0)
            listener.Start()
            Dim port = PortOf(listener)
            listener.Stop()
            Terminal.Program.Attach(Terminal.Program.Create("modem"), pty.Far & "=127.0.0.1:" & port)
            Dim gsm As New GSMStream With {.PortName = pty.Near, .PhoneNumber = "0123456789"}
            ' No Connect first: SendRequest has to open the line itself. The dial failure must
            ' come back as an ExceptionResponse naming NO CARRIER, with the stream left closed.
            Dim r = TryCast(New ProbeDevice(gsm).SendRequest(New ProbeRequest("ping")), ExceptionResponse)
            Assert.Contains("NO CARRIER", r.Exception.Message)
            Assert.False(gsm.IsOpen)
        End Using
    End Sub

    <Fact>
    Public Sub ConnectKeepsTheStreamOpenAcrossRequests()
        Dim listener = Upper()
        Dim dev As New ProbeDevice(New SocketStream With {.HostName = "127.0.0.1", .Port = PortOf(listener)})
        Dim states As New List(Of DeviceConnectionState)
        ' Every state change is recorded in order, so any extra open or close during the requests
        ' would show up in the arrays below.
        AddHandler dev.ConnectionStateChanged, Sub(s, e) states.Add(e.State)
        Assert.True(dev.Connect())
        For Each word In {"one", "two"}
            Assert.Equal(word.ToUpper, Answer(dev.SendRequest(New ProbeRequest(word))))
            Assert.True(dev.Stream.IsOpen)
        Next
        ' Exactly two states while connected: the two requests cause no further opening or
        ' closing.
        Assert.Equal({DeviceConnectionState.Opening, DeviceConnectionState.Opened}, states.ToArray)
        Assert.True(dev.Disconnect())
        Assert.False(dev.Stream.IsOpen)
        Assert.Equal({DeviceConnectionState.Opening, DeviceConnectionState.Opened, DeviceConnectionState.Closing, DeviceConnectionState.Closed}, states.ToArray)
        listener.Stop()
    End Sub

    ''' <summary>A UI handler that runs while SendRequest waits cannot send on the same device.</summary>
    <Fact>
    Public Sub RequestFromAHandlerDuringTheWaitIsRefused()
        Dim listener = Upper()
        Dim dev As New ProbeDevice(New SocketStream With {.HostName = "127.0.0.1", .Port = PortOf(listener)})
        ' The current context is saved first, so it can be put back after the control is created.
        Dim nested As New List(Of Response), context = SynchronizationContext.Current
        Using c As New Control
            ' Reading Handle forces the control's window to be created on this thread, so
            ' BeginInvoke has a message queue to post into.
            Dim handle = c.Handle
            ' Creating it may have put the Windows Forms context on this test thread, which pumps no messages.
            SynchronizationContext.SetSynchronizationContext(context)
            ' The posted delegate runs only when this thread pumps messages, which happens during
            ' SendRequest's wait below. Both nested calls must be refused with an
            ' InvalidOperationException inside an ExceptionResponse.
            c.BeginInvoke(New MethodInvoker(Sub() nested.AddRange({dev.SendRequest(New ProbeRequest("two")), dev.SendRequestV2(New ProbeRequest("three"))})))
            Assert.Equal("ONE", Answer(dev.SendRequest(New ProbeRequest("one"))))
        End Using
        ' A count of 2 proves the posted delegate did run during the outer request, not after it.
        Assert.Equal(2, nested.Count)
        Assert.All(nested, Sub(r) Assert.IsType(Of InvalidOperationException)(DirectCast(r, ExceptionResponse).Exception))
        listener.Stop()
    End Sub

    <Fact>
    Public Sub CarrierDropRaisesCDCChanged()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Using pty As New PtyPair
            Terminal.Program.Attach(Terminal.Program.Create("modem"), pty.Far & "=127.0.0.1:" & PortOf(listener))
            Dim gsm As New GSMStream With {.PortName = pty.Near, .PhoneNumber = "0123456789"}
            Dim dev As New ProbeDevice(gsm)
            ' Signalled from the CDCChanged handler, which may run on another thread; Wait below
            ' gives it up to 5 seconds.
            Dim dropped As New ManualResetEventSlim
            ' What the GSM drivers do on CDCChanged.
            AddHandler gsm.CDCChanged, Sub(s, e)
                                           ' Only a carrier loss on a stream that is still open
                                           ' triggers the disconnect, so the CDCChanged raised by
                                           ' Disconnect itself does nothing.
                                           If Not gsm.CDC AndAlso gsm.IsOpen Then
                                               dev.Disconnect()
                                               dropped.Set()
                                           End If
                                       End Sub
            dev.Connect()
            ' The far end hangs up while no request is in progress.
            listener.AcceptTcpClient().Close()
            Assert.True(dropped.Wait(5000))
            Assert.False(gsm.IsOpen)
        End Using
        listener.Stop()
    End Sub

    <Fact>
    Public Sub FactoriesListAndCreateTheTypesOfTheDriverFolder()
        ' Both factories scan the folder of the test assembly, where they find ProbeDevice under
        ' its ShortDescription key "Probe" and ProbeConfig under its full name.
        DeviceFactory.AssemblyPath = Path.GetDirectoryName(GetType(ProbeDevice).Assembly.Location)
        DeviceConfigFactory.AssemblyPath = DeviceFactory.AssemblyPath
        ' Single fails unless exactly one row has the key 'Probe'; the row's Value is the name
        ' that Create accepts as a string.
        Dim row = DeviceFactory.TypesTable.Select("Key = 'Probe'").Single
        Assert.IsType(Of ProbeDevice)(DeviceFactory.Create(CStr(row("Value"))))
        Assert.IsType(Of ProbeDevice)(DeviceFactory.Create(GetType(ProbeDevice)))
        Assert.True(DeviceFactory.CanCreate(GetType(ProbeDevice)))
        ' Device itself cannot be created, and no abstract type may appear in Types.
        Assert.False(DeviceFactory.CanCreate(GetType(Device)))
        Assert.DoesNotContain(DeviceFactory.Types, Function(t) t.IsAbstract)
        Assert.IsType(Of ProbeConfig)(DeviceConfigFactory.Create(GetType(ProbeConfig).FullName))
        ' An unknown type name gives Nothing rather than an exception.
        Assert.Null(DeviceConfigFactory.Create("Tests.Nothing"))
    End Sub

    <Fact>
    Public Sub InvokeCallsDeviceCommandsByName()
        Dim dev As New ProbeDevice With {.Address = 7}
        ' Only the three DeviceCommand methods are listed, sorted here so their order does not
        ' matter.
        Assert.Equal({"Fail", "Hello", "Twice"}, dev.GetMethods.Select(Function(m) m.Name).OrderBy(Function(n) n).ToArray)
        Assert.Equal("hello 7", CStr(dev.Invoke("Hello")))
        Assert.Equal(6, CInt(dev.Invoke("Twice", 3)))
        Assert.Throws(Of InvalidOperationException)(Sub() dev.Invoke("Fail"))
        ' Assert.Throws matches the exact type, so Invoke must throw System.Exception itself, not
        ' a subclass.
        Assert.Throws(Of Exception)(Sub() dev.Invoke("NotACommand"))
    End Sub

    <Fact>
    Public Sub MonitorRecordsTheTraffic()
        Dim listener = Upper()
        Dim dev As New ProbeDevice(New SocketStream With {.HostName = "127.0.0.1", .Port = PortOf(listener)})
        ' The monitor must record the request under "TX:" and the answer under "RX:", each line
        ' ended by CRLF, with no bare line feed in the expected text.
        dev.Monitor = New DeviceMonitor
        dev.SendRequest(New ProbeRequest("ping"))
        Assert.Equal(vbCrLf & "TX:" & vbCrLf & "ping" & vbCrLf & vbCrLf & "RX:" & vbCrLf & "PING" & vbCrLf, dev.Monitor.ToString)
        listener.Stop()
    End Sub

    <Fact>
    Public Sub CollectionSortsAndFindsByAddress()
        Dim devices As New DeviceCollection
        For Each a In {3, 1, 2}
            devices.Add(New ProbeDevice With {.Address = a})
        Next
        ' Sort orders the devices by Address, so 3, 1, 2 become 1, 2, 3, and FindByAddress(2)
        ' returns the element at index 1.
        devices.Sort()
        Assert.Equal({1, 2, 3}, devices.Select(Function(d) d.Address).ToArray)
        Assert.Same(devices(1), devices.FindByAddress(2))
        ' An address that no device has gives Nothing.
        Assert.Null(devices.FindByAddress(9))
    End Sub

    <Fact>
    Public Sub ConfigSetsPropertiesByName()
        Dim cfg As New ProbeConfig
        ' Setting a name that is no property, like "Unknown", is ignored, and reading it gives
        ' Nothing.
        cfg("Host") = "127.0.0.1"
        cfg("Unknown") = 1
        Assert.Equal("127.0.0.1", cfg.Host)
        Assert.Null(cfg("Unknown"))
        Assert.True(cfg.SetProperty("Port", 4001))
        Assert.Equal(4001, CInt(cfg("Port")))
        ' With False as the third argument, a failed conversion or an unknown name returns False;
        ' without it, an unknown name throws exactly System.Exception.
        Assert.False(cfg.SetProperty("Port", "x", False))
        Assert.False(cfg.SetProperty("Unknown", 1, False))
        Assert.Throws(Of Exception)(Sub() cfg.SetProperty("Unknown", 1))
    End Sub

End Class
