' Stand-in for the MDA terminals, written from the driver (MDA): it is not a terminal. For
' each address on the line it keeps the state a terminal keeps (clock, records, download
' pointer, keys, siren times, texts, working days, errors) and answers the driver's XML
' requests from it: <ans> with the value, or <exception> for a request it refuses (bad CRC,
' unknown command, bad value). Requests and replies carry a CRC-16/CCITT (poly 1021, init FFFF)
' of the text between the opening tag and <crc>. Each address starts with the records of
' mda-records.txt (beside the program) and with the clock error set, as after a power cut.
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Public Class MDATerminal
    Inherits TerminalBase

    Public Const FirmwareVersion As String = "4.30 stand-in"
    Public Const TextSlots As Integer = 7
    Private Const DateFormat As String = "dd-MM-yy HH:mm:ss"
    ''' <summary>Error bit: clock parameters lost.</summary>
    Public Const ClockError As Byte = 8

    Public Class Stamp
        Public Key As String
        Public Time As Date
        Public Operation As Byte
        Public Causal As Byte
    End Class

    Public Class Siren
        Public Time As TimeSpan
        Public Days As Byte
    End Class

    ''' <summary>The state of the terminal at one address.</summary>
    Public Class Unit
        Public ClockOffset As TimeSpan
        Public ReadOnly Records As New List(Of Stamp)
        ''' <summary>Records before it are downloaded.</summary>
        Public Pointer As Integer
        ''' <summary>Key code and expiry (Date.MinValue: none).</summary>
        Public ReadOnly Keys As New Dictionary(Of String, Date)
        Public ReadOnly Sirens As New List(Of Siren)
        Public ReadOnly Texts(TextSlots - 1) As String
        Public ReadOnly WorkingDays(11) As UInteger
        Public Errors As Byte = ClockError

        Public ReadOnly Property Clock As Date
            Get
                Return Now + ClockOffset
            End Get
        End Property

        Public Sub RestoreDefault()
            Keys.Clear()
            Sirens.Clear()
            For i = 0 To TextSlots - 1
                Texts(i) = ""
            Next
            Array.Clear(WorkingDays, 0, WorkingDays.Length)
        End Sub
    End Class

    Private ReadOnly _units As New Dictionary(Of Integer, Unit)

    ''' <summary>The terminal at an address, made on first use.</summary>
    Public Function UnitAt(ByVal address As Integer) As Unit
        SyncLock _units
            If Not _units.ContainsKey(address) Then
                Dim u As New Unit
                u.RestoreDefault()
                u.Records.AddRange(ReadRecords())
                _units(address) = u
            End If
            Return _units(address)
        End SyncLock
    End Function

    ''' <summary>mda-records.txt: key;dd-MM-yy HH:mm:ss;operation;causal, # starts a comment.</summary>
    Private Shared Function ReadRecords() As List(Of Stamp)
        Dim file = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "mda-records.txt")
        Dim list As New List(Of Stamp)
        For Each line In System.IO.File.ReadAllLines(file)
            line = line.Trim()
            If line = "" OrElse line.StartsWith("#") Then Continue For
            Dim f = line.Split(";"c)
            list.Add(New Stamp With {.Key = f(0), .Time = Date.ParseExact(f(1), DateFormat, CultureInfo.InvariantCulture),
                                     .Operation = CByte(f(2)), .Causal = CByte(f(3))})
        Next
        Return list
    End Function

    ''' <summary>Reads requests up to their closing tag and writes each answer.</summary>
    Public Overrides Sub Serve(ByVal io As Stream, ByVal target As String)
        Dim buffer As New StringBuilder
        Try
            Do
                Dim b = io.ReadByte()
                If b < 0 Then Exit Do
                ' Whatever comes before a request's opening tag is line noise.
                If buffer.Length = 0 AndAlso b <> AscW("<"c) Then Continue Do
                buffer.Append(ChrW(b))
                If b <> AscW(">"c) Then Continue Do
                Dim text = buffer.ToString()
                If Not _complete.IsMatch(text) Then Continue Do
                buffer.Clear()
                Dim reply = Encoding.ASCII.GetBytes(Answer(text))
                io.Write(reply, 0, reply.Length)
                io.Flush()
            Loop
        Catch ex As IOException
            ' The line was closed.
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    Private Shared ReadOnly _complete As New Regex("^<(?<name>\w+)>[\s\S]*[^\\]</\k<name>>$")
    Private Shared ReadOnly _request As New Regex("^<(?<name>\w+)>(?<payload>[\s\S]*)<crc>\s*(?<crc>[0-9A-Fa-f]{1,4})\s*</crc>\s*</\k<name>>$")

    Private Function Answer(ByVal text As String) As String
        Dim addr = Regex.Match(text, "<addr>\s*(\d{1,5})\s*</addr>")
        Dim address = If(addr.Success, CInt(addr.Groups(1).Value), 0)
        Dim m = _request.Match(text)
        If Not m.Success OrElse Not addr.Success Then Return Refuse(address, -3, "BAD FORMAT")
        Dim payload = m.Groups("payload").Value
        If Convert.ToUInt16(m.Groups("crc").Value, 16) <> Crc(payload) Then Return Refuse(address, -1, "CRC ERROR")

        Dim u = UnitAt(address)
        SyncLock u
            Select Case m.Groups("name").Value
                Case "GetVersion"
                    Return Reply(address, FirmwareVersion)
                Case "GetCount"
                    Return Reply(address, CStr(u.Records.Count - u.Pointer))
                Case "GetRecords"
                    Dim value As New StringBuilder(vbCrLf)
                    For Each r In u.Records.Skip(u.Pointer)
                        value.AppendFormat("<e key=""{0}"" date=""{1}"" op=""{2}"" C=""{3}""/>", r.Key, r.Time.ToString(DateFormat, CultureInfo.InvariantCulture), r.Operation, r.Causal).Append(vbCrLf)
                    Next
                    Return Reply(address, value.ToString())
                Case "GetAllRecords"
                    Return Reply(address, Dump(u, address))
                Case "ClearData"
                    u.Pointer = u.Records.Count
                Case "SetTime"
                    Dim t As Date
                    If Not Date.TryParseExact(Field(payload, "time"), DateFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, t) Then Return Refuse(address, -3, "BAD TIME")
                    u.ClockOffset = t - Now
                Case "GetErrors"
                    Return Reply(address, CStr(u.Errors))
                Case "ClearErrors"
                    u.Errors = 0
                Case "SetKeys"
                    Dim keys As New Dictionary(Of String, Date)
                    For Each e As Match In Regex.Matches(payload, "<e>\s*<key>(?<key>[^<]*)</key>\s*(?:<exp>(?<exp>[^<]*)</exp>)?\s*</e>")
                        Dim exp = Date.MinValue
                        If e.Groups("exp").Success AndAlso Not Date.TryParseExact(e.Groups("exp").Value, DateFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, exp) Then Return Refuse(address, -3, "BAD EXPIRY")
                        keys(e.Groups("key").Value) = exp
                    Next
                    u.Keys.Clear()
                    For Each k In keys
                        u.Keys.Add(k.Key, k.Value)
                    Next
                Case "ClearKeys"
                    u.Keys.Clear()
                Case "SetAlarms"
                    Dim sirens As New List(Of Siren)
                    For Each e As Match In Regex.Matches(payload, "<e\s+time=""(?<h>\d{1,2}):(?<m>\d{2})""\s+daymask=""(?<days>\d{1,3})""\s*/>")
                        Dim h = CInt(e.Groups("h").Value), mi = CInt(e.Groups("m").Value), days = CInt(e.Groups("days").Value)
                        If h > 23 OrElse mi > 59 OrElse days > 127 Then Return Refuse(address, -3, "BAD ALARM")
                        sirens.Add(New Siren With {.Time = New TimeSpan(h, mi, 0), .Days = CByte(days)})
                    Next
                    u.Sirens.Clear()
                    u.Sirens.AddRange(sirens)
                Case "ClearAlarms"
                    u.Sirens.Clear()
                Case "LoadText"
                    Dim index As Integer
                    Dim t = Regex.Match(payload, "<text>((?:\\.|[^\\<])*)</text>")
                    If Not Integer.TryParse(Field(payload, "index"), index) OrElse index < 0 OrElse index >= TextSlots Then Return Refuse(address, -3, "BAD INDEX")
                    If Not t.Success Then Return Refuse(address, -3, "BAD TEXT")
                    ' The driver escapes "\" and "<" with a backslash.
                    u.Texts(index) = Regex.Replace(t.Groups(1).Value, "\\(.)", "$1")
                Case "SetWorkingDays"
                    Dim days = Field(payload, "workingDays")
                    If Not Regex.IsMatch(days, "^[0-9A-Fa-f]{96}$") Then Return Refuse(address, -3, "BAD WORKING DAYS")
                    For i = 0 To 11
                        u.WorkingDays(i) = Convert.ToUInt32(days.Substring(i * 8, 8), 16)
                    Next
                Case "RestoreDefault"
                    u.RestoreDefault()
                Case Else
                    Return Refuse(address, -2, "UNKNOWN COMMAND " & m.Groups("name").Value)
            End Select
        End SyncLock
        Return Reply(address, "true")
    End Function

    Private Shared Function Field(ByVal payload As String, ByVal name As String) As String
        Return Regex.Match(payload, "<" & name & ">\s*([^<]*?)\s*</" & name & ">").Groups(1).Value
    End Function

    ''' <summary>
    ''' The record memory: 32 bytes a record in hex, one a line: the key in 22 ASCII bytes, hour,
    ''' minute, second, day, month, year-2000, operation, causal, address (high byte first).
    ''' </summary>
    Private Shared Function Dump(ByVal u As Unit, ByVal address As Integer) As String
        Dim value As New StringBuilder(vbCrLf)
        For Each r In u.Records
            For Each c In Encoding.ASCII.GetBytes(r.Key.PadRight(22, "0"c).Substring(0, 22))
                value.Append(c.ToString("X2"))
            Next
            For Each b In {r.Time.Hour, r.Time.Minute, r.Time.Second, r.Time.Day, r.Time.Month, r.Time.Year - 2000, r.Operation, r.Causal, address >> 8, address And 255}
                value.Append(CByte(b).ToString("X2"))
            Next
            value.Append(vbCrLf)
        Next
        Return value.ToString()
    End Function

    Private Shared Function Reply(ByVal address As Integer, ByVal value As String) As String
        Dim fields = String.Format("<addr>{0}</addr><value>{1}</value>", address, value)
        Return String.Format("<ans>{0}<crc>{1:X4}</crc></ans>", fields, Crc(fields))
    End Function

    Private Shared Function Refuse(ByVal address As Integer, ByVal type As Integer, ByVal message As String) As String
        Dim fields = String.Format("<addr>{0}</addr><type>{1}</type><msg>{2}</msg>", address, type, message)
        Return String.Format("<exception>{0}<crc>{1:X4}</crc></exception>", fields, Crc(fields))
    End Function

    ''' <summary>CRC-16/CCITT: poly 1021, init FFFF, no reflection, over the ASCII bytes.</summary>
    Private Shared Function Crc(ByVal text As String) As UShort
        Dim value As Integer = &HFFFF
        For Each b In Encoding.ASCII.GetBytes(text)
            value = value Xor (CInt(b) << 8)
            For i = 1 To 8
                value = If((value And &H8000) <> 0, (value << 1) Xor &H1021, value << 1) And &HFFFF
            Next
        Next
        Return CUShort(value)
    End Function

End Class
