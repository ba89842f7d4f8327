Imports System.Net
Imports System.Net.Sockets
Imports MDA
Imports Terminal

''' <summary>
''' The MDA jobs as the program calls them, against the terminal stand-in over Ethernet (the
''' version and the downloads over RS-485 and GSM too). Each test talks to an address of its
''' own, so its terminal state is its own.
''' </summary>
Public Class MDATests

    Private Shared ReadOnly _port As Integer = Stubs.ListenTerminal("mda")
    ''' <summary>
    ''' Interlocked.Increment gives each Line the next address from 101 up, unique even when tests
    ''' run in parallel, so no two tests share a terminal's state.
    ''' </summary>
    Private Shared _lastAddress As Integer = 100

    ''' <summary>A driver connected to a terminal of the stand-in, with that terminal's state.</summary>
    Private NotInheritable Class Line
        Implements IDisposable

        ''' <summary>
        ''' The driver under test, set by the constructor according to kind.
        ''' </summary>
        Public ReadOnly Dev As MDABase
        Public ReadOnly Unit As MDATerminal.Unit
        Private ReadOnly _pair As PtyPair

        Public Sub New(ByVal kind As String)
            Dim address = Threading.Interlocked.Increment(_lastAddress)
            Dim term = DirectCast(Program.Create("mda"), MDATerminal)
            Unit = term.UnitAt(address)
            If kind = "rs485" Then
                _pair = New PtyPair()
                Program.Attach(term, _pair.Far)
                Dev = New MDA485 With {.Address = address, .Config = New MDA485Config(_pair.Near, 9600)}
            ElseIf kind = "gsm" Then
                ' The modem stand-in carries the call to the terminal stand-in's TCP port.
                _pair = New PtyPair()
                Program.Attach(Program.Create("modem"), _pair.Far & "=127.0.0.1:" & _port)
                Dev = New MDAGSM With {.Address = address, .Config = New MDAGSMConfig(_pair.Near, 9600, "0123456789")}
            Else
                Dev = New MDAEthernet With {.Address = address, .Config = New MDAEthernetConfig("127.0.0.1", _port)}
            End If
            ' As the program does, the line stays open across the commands.
            Dev.Connect()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' The Ethernet kind has no pty pair, hence the Nothing check.
            Dev.Disconnect()
            If _pair IsNot Nothing Then _pair.Dispose()
        End Sub
    End Class

    <Theory, InlineData("ethernet"), InlineData("rs485")>
    Public Sub GetsFirmwareVersion(ByVal kind As String)
        Using l As New Line(kind)
            Assert.Equal(MDATerminal.FirmwareVersion, l.Dev.GetFirmwareVersion())
        End Using
    End Sub

    <Theory, InlineData("ethernet"), InlineData("rs485"), InlineData("gsm")>
    Public Sub CountsAndDownloadsRecords(ByVal kind As String)
        Using l As New Line(kind)
            Assert.Equal(l.Unit.Records.Count, l.Dev.GetCount())
            Dim records = l.Dev.GetRecords()
            Assert.Equal(l.Unit.Records.Select(Function(r) r.Key & r.Time.ToString("s") & r.Operation & r.Causal),
                         records.Select(Function(r) r.Key & r.RecordDate.ToString("s") & r.Operation & r.Causal))
            Assert.All(records, Sub(r) Assert.Equal(l.Dev.Address, r.DeviceID))
        End Using
    End Sub

    <Fact>
    Public Sub ClearsPointers()
        Using l As New Line("ethernet")
            Assert.True(l.Dev.ClearPointers())
            Assert.Equal(0, l.Dev.GetCount())
            Assert.Empty(l.Dev.GetRecords())
        End Using
    End Sub

    <Fact>
    Public Sub LoadsText()
        Using l As New Line("ethernet")
            ' Slot CAUSAL_2 is Texts(2); angle brackets and a backslash must arrive unchanged.
            Assert.True(l.Dev.LoadText(Enums.TextIndex.CAUSAL_2, "Pausa <pranzo> \ mensa"))
            Assert.Equal("Pausa <pranzo> \ mensa", l.Unit.Texts(2))
        End Using
    End Sub

    <Fact>
    Public Sub SetsDateAndTime()
        Using l As New Line("ethernet")
            Dim d As New Date(2026, 3, 4, 10, 20, 30)
            Assert.True(l.Dev.SetDateTime(d))
            Assert.InRange(l.Unit.Clock, d, d.AddSeconds(10))
        End Using
    End Sub

    <Fact>
    Public Sub GetsAndClearsErrors()
        Using l As New Line("ethernet")
            Dim errors = l.Dev.GetErrors()
            ' A new unit reports TIME, and DecodeErrors gives one message line for it, ended by
            ' NewLine.
            Assert.Equal(Enums.DeviceErrors.TIME, errors)
            Assert.Equal("Parametri orologio non corretti" & Environment.NewLine, Enums.DecodeErrors(errors))
            Assert.True(l.Dev.ClearErrors())
            Assert.Equal(Enums.DeviceErrors.NONE, l.Dev.GetErrors())
        End Using
    End Sub

    <Fact>
    Public Sub SetsAndClearsKeys()
        Using l As New Line("ethernet")
            Dim kl As New KeyList
            ' A short key is padded with zeros to 16 characters, as the first entry of the
            ' expected keys shows.
            kl.Add("1234")
            kl.Add(New Key("0498765432109876", New Date(2027, 1, 31, 18, 0, 0)))
            Assert.True(l.Dev.SetKeys(kl))
            Assert.Equal({"1234000000000000", "0498765432109876"}, l.Unit.Keys.Keys)
            Assert.Equal(New Date(2027, 1, 31, 18, 0, 0), l.Unit.Keys("0498765432109876"))
            Assert.True(l.Dev.ClearKeys())
            Assert.Empty(l.Unit.Keys)
        End Using
    End Sub

    <Fact>
    Public Sub SetsAndClearsAlarms()
        Using l As New Line("ethernet")
            ' The default Alarm arrives as 08:00:00 with mask 31; SATURDAY Or SUNDAY arrives as
            ' mask 96.
            Dim alarms = {New Alarm(), New Alarm(Enums.AlarmMask.SATURDAY Or Enums.AlarmMask.SUNDAY, New Date(1, 1, 1, 12, 30, 0))}
            Assert.True(l.Dev.SetAlarms(alarms))
            Assert.Equal({"08:00:00 31", "12:30:00 96"}, l.Unit.Sirens.Select(Function(s) s.Time.ToString() & " " & s.Days))
            Assert.True(l.Dev.ClearAlarms())
            Assert.Empty(l.Unit.Sirens)
        End Using
    End Sub

    <Fact>
    Public Sub SetsWorkingDays()
        Using l As New Line("ethernet")
            ' Eleven groups of "7FFFFFFE" and then "00000003", 8 hex digits each, fill
            ' WorkingDays(0) to WorkingDays(11).
            Dim days = String.Concat(Enumerable.Repeat("7FFFFFFE", 11)) & "00000003"
            Assert.True(l.Dev.SetWorkingDays(days))
            Assert.Equal(&H7FFFFFFEUI, l.Unit.WorkingDays(0))
            Assert.Equal(3UI, l.Unit.WorkingDays(11))
        End Using
    End Sub

    <Fact>
    Public Sub DownloadsEEPROM()
        Using l As New Line("ethernet")
            ' Each record is 32 bytes, written as 64 hex characters; the line breaks are removed
            ' before counting.
            Dim dump = l.Dev.GetAllRecords().Replace(vbCrLf, "")
            Assert.Equal(64 * l.Unit.Records.Count, dump.Length)
            ' Key (22 ASCII bytes), then hour, minute, second, day, month, year-2000, op, causal, address.
            Dim first = l.Unit.Records(0)
            ' The first 64 hex characters decode to the 32 bytes of the first record.
            Dim bytes = Enumerable.Range(0, 32).Select(Function(i) Convert.ToByte(dump.Substring(i * 2, 2), 16)).ToArray()
            Assert.StartsWith(first.Key, Text.Encoding.ASCII.GetString(bytes, 0, 22))
            Assert.Equal(first.Time, New Date(2000 + bytes(27), bytes(26), bytes(25), bytes(22), bytes(23), bytes(24)))
            ' The address sits in bytes 30 and 31, high byte first: address 101 is stored as 0 and
            ' 101.
            Assert.Equal(l.Dev.Address, bytes(30) * 256 + bytes(31))
        End Using
    End Sub

    <Fact>
    Public Sub RestoresDefaults()
        Using l As New Line("ethernet")
            ' The unit gets a key and a text beforehand, so RestoreDefault has something to clear.
            l.Unit.Keys.Add("1234000000000000", Date.MinValue)
            l.Unit.Texts(0) = "Ditta"
            Assert.True(l.Dev.RestoreDefault())
            Assert.Empty(l.Unit.Keys)
            Assert.Equal("", l.Unit.Texts(0))
        End Using
    End Sub

    <Fact>
    Public Sub RefusedRequestThrowsTheTerminalsMessage()
        Using l As New Line("ethernet")
            ' An index equal to TextSlots is refused by the terminal, and the driver's exception
            ' must carry the terminal's message.
            Dim ex = Assert.ThrowsAny(Of Exception)(Function() l.Dev.LoadText(MDATerminal.TextSlots, "x"))
            Assert.Contains("BAD INDEX", ex.Message)
        End Using
    End Sub

    <Fact>
    Public Sub ReplyWithBadCrcThrows()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim peer = Threading.Tasks.Task.Run(
            Sub()
                Using client = listener.AcceptTcpClient(), s = client.GetStream()
                    Dim request(4095) As Byte
                    s.Read(request, 0, request.Length)
                    Dim reply = Text.Encoding.ASCII.GetBytes("<ans><addr>7</addr><value>true</value><crc>0000</crc></ans>")
                    s.Write(reply, 0, reply.Length)
                    s.ReadByte()
                End Using
            End Sub)
        Dim dev As New MDAEthernet With {.Address = 7, .Config = New MDAEthernetConfig("127.0.0.1", CType(listener.LocalEndpoint, IPEndPoint).Port)}
        ' No Connect here, so ClearKeys opens the line itself, and the bad crc must fail it with
        ' the driver's invalid-reply message.
        Dim ex = Assert.ThrowsAny(Of Exception)(Function() dev.ClearKeys())
        Assert.Contains("non sembra essere una risposta valida", ex.Message)
        listener.Stop()
    End Sub

End Class
