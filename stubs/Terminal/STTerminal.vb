' Stand-in for the ST terminals STA50 (type 04), STK50 (type 03) and STC50 (type 05). It is not
' a terminal: it keeps each terminal's state in memory (one per type and address on the line) and
' answers the drivers' frames from it, so that the program and the tests can run here.
'
' Frames: STX hex2(type) hex2(address-1) hex2(command) hex2(data)... hex2(xor) hex2(not xor) ETX.
' A frame whose checksum or hex digits are wrong gets NACK (STX FFFF15 15EA ETX); so does a
' command the terminal does not know. Records are seeded from st-records.txt beside the program.
Imports System.IO
Imports System.Text

Public Class STTerminal
    Inherits TerminalBase

    Private Const STX As Byte = 2, ETX As Byte = 3
    Private Shared ReadOnly Families As String() = {"", "", "", "STK50", "STA50", "STC50"}

    ''' <summary>A record kept in a terminal's memory.</summary>
    Public Class Record
        Public Time As Date
        Public Key As String
        Public Operation As Byte
        Public Causal As Byte
    End Class

    ''' <summary>The state of one terminal.</summary>
    Public Class Unit
        Public ReadOnly Type As Byte
        Public ReadOnly WireAddress As Byte
        Public Version As String = "9.1"
        Public ClockOffset As TimeSpan
        Public ReadOnly Records As New List(Of Record)
        ''' <summary>Records already read: 'C' moves it to the end, 'N' and 'B' start from it.</summary>
        Public ReadPointer As Integer
        Public Errors As Byte
        ''' <summary>Key code (16 hex digits) and level (0 on STK50/STC50).</summary>
        Public Keys As New Dictionary(Of String, Integer)
        Public ReadOnly Alarms(11) As String
        Public AlarmDuration As Byte
        Public ReadOnly TextCodes(6) As Integer
        Public ReadOnly Texts(6) As String
        Public ReadOnly Festivities(15) As String
        Public ReadOnly Configuration As Byte() = {1, 0, 0, 0, 0, 0, &H16, &H10, 0, 0, 0, 0, 0, 0, 0, 0}
        ''' <summary>48-bit half-hour masks as sent: protection by day (1-7), levels 1-56.</summary>
        Public ReadOnly Protection(6) As Long
        Public ReadOnly Levels(55) As Long
        Public IsOpen As Boolean

        Friend Session As Char
        Friend SessionPos As Integer
        Friend PendingKeys As Dictionary(Of String, Integer)
        Friend AllArmed As Boolean

        Public Sub New(ByVal type As Byte, ByVal wireAddress As Byte)
            Me.Type = type
            Me.WireAddress = wireAddress
            For i = 0 To 6
                TextCodes(i) = &HFF
            Next
        End Sub

        Public ReadOnly Property Clock As Date
            Get
                Return Now + ClockOffset
            End Get
        End Property

        ''' <summary>An old STA50 (before 9.1) does not know the version query '?'.</summary>
        Public ReadOnly Property IsOld As Boolean
            Get
                Return New Version(Version) < New Version(9, 1)
            End Get
        End Property
    End Class

    Private ReadOnly _units As New Dictionary(Of Integer, Unit)

    Public Sub New()
        Dim file = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "st-records.txt")
        If IO.File.Exists(file) Then Seed(IO.File.ReadAllLines(file))
    End Sub

    ''' <summary>Lines "FAMILY ADDRESS yyyy-MM-dd HH:mm KEY OPERATION CAUSAL", "FAMILY ADDRESS version
    ''' X.Y" or "FAMILY ADDRESS errors HH"; # starts a comment.</summary>
    Public Sub Seed(ByVal lines As IEnumerable(Of String))
        For Each line In lines
            Dim f = line.Split({" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If f.Length < 3 OrElse f(0).StartsWith("#") Then Continue For
            Dim u = GetUnit(CByte(Array.IndexOf(Families, f(0).ToUpperInvariant())), CInt(f(1)))
            Select Case f(2).ToLowerInvariant()
                Case "version" : u.Version = f(3)
                Case "errors" : u.Errors = Convert.ToByte(f(3), 16)
                Case Else
                    u.Records.Add(New Record With {.Time = Date.ParseExact(f(2) & " " & f(3), "yyyy-MM-dd HH:mm", Globalization.CultureInfo.InvariantCulture),
                                                   .Key = f(4).ToUpperInvariant(), .Operation = Convert.ToByte(f(5), 16), .Causal = CByte(f(6))})
            End Select
        Next
    End Sub

    ''' <summary>The terminal of a type (3, 4, 5) at a device address (1-based, as the program numbers it).</summary>
    Public Function GetUnit(ByVal type As Byte, ByVal address As Integer) As Unit
        If type < 3 OrElse type > 5 Then Throw New ArgumentException("type")
        SyncLock _units
            Dim id = type * 256 + address - 1
            If Not _units.ContainsKey(id) Then _units(id) = New Unit(type, CByte(address - 1))
            Return _units(id)
        End SyncLock
    End Function

    Public Overrides Sub Serve(ByVal io As Stream, ByVal target As String)
        Dim frame As New List(Of Byte)
        Dim inFrame As Boolean
        Try
            Do
                Dim b = io.ReadByte()
                If b < 0 Then Exit Do
                If b = STX Then
                    frame.Clear()
                    inFrame = True
                ElseIf b = ETX AndAlso inFrame Then
                    inFrame = False
                    Dim reply = Answer(frame.ToArray())
                    If reply IsNot Nothing Then
                        io.Write(reply, 0, reply.Length)
                        io.Flush()
                    End If
                ElseIf inFrame Then
                    frame.Add(CByte(b))
                End If
            Loop
        Catch ex As IOException
            ' The line was closed.
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    ''' <summary>Answers the characters between STX and ETX; Nothing when no terminal of that type exists.</summary>
    Public Function Answer(ByVal chars As Byte()) As Byte()
        Dim bytes = FromHex(chars)
        If bytes Is Nothing OrElse bytes.Length < 4 Then Return Nack()
        Dim x As Byte = 0
        For i = 0 To bytes.Length - 3
            x = x Xor bytes(i)
        Next
        If bytes(bytes.Length - 2) <> x OrElse bytes(bytes.Length - 1) <> CByte(Not x) Then Return Nack()
        If bytes(0) < 3 OrElse bytes(0) > 5 Then Return Nothing
        Dim u = GetUnit(bytes(0), bytes(1) + 1)
        Dim body(bytes.Length - 5) As Byte
        Array.Copy(bytes, 2, body, 0, body.Length)
        SyncLock u
            Return Handle(u, body)
        End SyncLock
    End Function

    Private Function Handle(ByVal u As Unit, ByVal body As Byte()) As Byte()
        ' After 'G' come seven cause frames (code, 16 characters), after 'Y' twelve alarm frames (hh mm).
        If u.Session = "G"c Then
            If body.Length <> 17 Then Return Nack()
            u.TextCodes(u.SessionPos) = body(0)
            u.Texts(u.SessionPos) = If(body(0) = &HFF, Nothing, Encoding.ASCII.GetString(body, 1, 16).TrimEnd())
            Return NextInSession(u, 7)
        ElseIf u.Session = "Y"c Then
            If body.Length <> 2 Then Return Nack()
            If body(0) = &HFF AndAlso body(1) = &HFF Then
                u.Alarms(u.SessionPos) = Nothing
            ElseIf Bcd(body(0)) < 24 AndAlso Bcd(body(1)) < 60 Then
                u.Alarms(u.SessionPos) = String.Format("{0:00}:{1:00}", Bcd(body(0)), Bcd(body(1)))
            Else
                Return Nack()
            End If
            Return NextInSession(u, 12)
        End If
        If body.Length = 0 Then Return Nack()
        Dim data(body.Length - 2) As Byte
        Array.Copy(body, 1, data, 0, data.Length)
        Dim sta = u.Type = 4
        Select Case ChrW(body(0))
            Case "V"c
                Return Reply(u, Encoding.ASCII.GetBytes(Families(u.Type) & " " & u.Version))
            Case "N"c
                Dim n = Math.Min(u.Records.Count - u.ReadPointer, 9999)
                Return Reply(u, {ToBcd(n \ 100), ToBcd(n Mod 100)})
            Case "B"c
                Return Download(u)
            Case "I"c
                If sta Then Return Nack()
                u.AllArmed = True
                Return Ack()
            Case "C"c
                u.ReadPointer = u.Records.Count
                Return Ack()
            Case "O"c
                Return SetClock(u, data)
            Case "E"c
                Return Reply(u, {u.Errors})
            Case "R"c
                u.Errors = 0
                Return Ack()
            Case "L"c
                Return AddKey(u, data)
            Case "F"c
                If u.PendingKeys IsNot Nothing Then u.Keys = u.PendingKeys
                u.PendingKeys = Nothing
                Return Ack()
            Case "G"c, "Y"c
                If sta OrElse (body(0) = AscW("Y"c) AndAlso data.Length <> 1) Then Return Nack()
                If body(0) = AscW("Y"c) Then u.AlarmDuration = data(0)
                u.Session = ChrW(body(0))
                u.SessionPos = 0
                Return Ack()
        End Select
        If Not sta Then Return Nack()
        Select Case ChrW(body(0))
            Case "?"c
                If u.IsOld Then Return Nack()
                Dim v = New Version(u.Version)
                Return Reply(u, {CByte(v.Major), CByte(v.Minor)})
            Case "A"c
                Return Reply(u, Status(u))
            Case "P"c
                Return Reply(u, u.Configuration)
            Case "S"c
                If data.Length <> 16 Then Return Nack()
                Array.Copy(data, u.Configuration, 16)
                Return Ack()
            Case "D"c
                If data.Length <> 4 OrElse data(0) < 1 OrElse data(0) > 16 Then Return Nack()
                Dim day = Bcd(data(1)), month = Bcd(data(2))
                If day = 0 AndAlso month = 0 Then
                    u.Festivities(data(0) - 1) = Nothing
                ElseIf day >= 1 AndAlso day <= 31 AndAlso month >= 1 AndAlso month <= 12 Then
                    u.Festivities(data(0) - 1) = String.Format("{0:00}/{1:00}", day, month)
                Else
                    Return Nack()
                End If
                Return Ack()
            Case "M"c
                Return SetSlot(u.Protection, data)
            Case "K"c
                Return SetSlot(u.Levels, data)
        End Select
        Return Nack()
    End Function

    Private Function NextInSession(ByVal u As Unit, ByVal count As Integer) As Byte()
        u.SessionPos += 1
        If u.SessionPos = count Then u.Session = Nothing
        Return Ack()
    End Function

    ''' <summary>'B': one 46-character frame per record, from the read pointer (or all after 'I'),
    ''' then the end-of-download frame.</summary>
    Private Function Download(ByVal u As Unit) As Byte()
        Dim out As New List(Of Byte)
        For i = If(u.AllArmed, 0, u.ReadPointer) To u.Records.Count - 1
            Dim r = u.Records(i)
            Dim d As New List(Of Byte) From {0, u.WireAddress, ToBcd(r.Causal), r.Operation}
            For k = 0 To 7
                d.Add(Convert.ToByte(r.Key.PadRight(16, "F"c).Substring(k * 2, 2), 16))
            Next
            d.AddRange({ToBcd(r.Time.Hour), ToBcd(r.Time.Minute), ToBcd(r.Time.Day), ToBcd(r.Time.Month), ToBcd(r.Time.Year Mod 100)})
            Dim x As Byte = 0
            For Each b In d
                x = x Xor b
            Next
            d.Add(x)
            out.AddRange(Frame(u.Type, u.WireAddress, d.ToArray()))
        Next
        u.AllArmed = False
        out.AddRange(Frame(&HFF, &HFF, {&H1B, &H46}))
        Return out.ToArray()
    End Function

    ''' <summary>'O': ss mm hh weekday(Monday 1) dd MM yy, all BCD.</summary>
    Private Function SetClock(ByVal u As Unit, ByVal d As Byte()) As Byte()
        If d.Length <> 7 Then Return Nack()
        Dim t As Date
        Try
            t = New Date(2000 + Bcd(d(6)), Bcd(d(5)), Bcd(d(4)), Bcd(d(2)), Bcd(d(1)), Bcd(d(0)))
        Catch ex As ArgumentOutOfRangeException
            Return Nack()
        End Try
        If Bcd(d(3)) <> (CInt(t.DayOfWeek) + 6) Mod 7 + 1 Then Return Nack()
        u.ClockOffset = t - Now
        Return Ack()
    End Function

    ''' <summary>'L': eight key bytes, then their XOR; on STA50 a level 1-8 is sent as FF - xor + level - 1.
    ''' The table is replaced when 'F' ends the transmission.</summary>
    Private Function AddKey(ByVal u As Unit, ByVal d As Byte()) As Byte()
        If d.Length <> 9 Then Return Nack()
        Dim x As Byte = 0
        Dim code As New StringBuilder
        For i = 0 To 7
            x = x Xor d(i)
            code.Append(d(i).ToString("X2"))
        Next
        Dim level = 0
        If d(8) <> x Then
            level = (d(8) - (&HFF - x) + 1) And &HFF
            If u.Type <> 4 OrElse level < 1 OrElse level > 8 Then Return Nack()
        End If
        If u.PendingKeys Is Nothing Then u.PendingKeys = New Dictionary(Of String, Integer)
        u.PendingKeys(code.ToString()) = level
        Return Ack()
    End Function

    ''' <summary>'M'/'K': index, six mask bytes (low first), their XOR; an old device sends no index (slot 1).</summary>
    Private Function SetSlot(ByVal slots As Long(), ByVal d As Byte()) As Byte()
        If d.Length <> 7 AndAlso d.Length <> 8 Then Return Nack()
        Dim index = If(d.Length = 8, d(0), CByte(1))
        Dim first = d.Length - 7
        Dim x As Byte = 0
        Dim mask As Long = 0
        For i = 0 To 5
            x = x Xor d(first + i)
            mask = mask Or (CLng(d(first + i)) << (8 * i))
        Next
        If x <> d(d.Length - 1) OrElse index < 1 OrElse index > slots.Length Then Return Nack()
        slots(index - 1) = mask
        Return Ack()
    End Function

    ''' <summary>'A': bytes 4-11 last key, 12-16 its time (BCD hh mm dd MM yy), bit 10h of byte 17 open.</summary>
    Private Function Status(ByVal u As Unit) As Byte()
        Dim s(18) As Byte
        If u.Records.Count > 0 Then
            Dim r = u.Records(u.Records.Count - 1)
            For k = 0 To 7
                s(4 + k) = Convert.ToByte(r.Key.PadRight(16, "F"c).Substring(k * 2, 2), 16)
            Next
            s(12) = ToBcd(r.Time.Hour) : s(13) = ToBcd(r.Time.Minute) : s(14) = ToBcd(r.Time.Day)
            s(15) = ToBcd(r.Time.Month) : s(16) = ToBcd(r.Time.Year Mod 100)
        End If
        If u.IsOpen Then s(17) = &H10
        Return s
    End Function

#Region " Framing "

    Private Function Reply(ByVal u As Unit, ByVal data As Byte()) As Byte()
        Return Frame(u.Type, u.WireAddress, data)
    End Function

    Private Shared Function Ack() As Byte()
        Return Frame(&HFF, &HFF, {6})
    End Function

    Private Shared Function Nack() As Byte()
        Return Frame(&HFF, &HFF, {&H15})
    End Function

    ''' <summary>STX, type, address, data, XOR and its complement as hex pairs, ETX.</summary>
    Public Shared Function Frame(ByVal type As Byte, ByVal address As Byte, ByVal data As Byte()) As Byte()
        Dim s As New StringBuilder
        Dim x As Byte = type Xor address
        s.Append(type.ToString("X2")).Append(address.ToString("X2"))
        For Each b In data
            s.Append(b.ToString("X2"))
            x = x Xor b
        Next
        s.Append(x.ToString("X2")).Append(CByte(Not x).ToString("X2"))
        Dim out As New List(Of Byte) From {STX}
        out.AddRange(Encoding.ASCII.GetBytes(s.ToString()))
        out.Add(ETX)
        Return out.ToArray()
    End Function

    Private Shared Function FromHex(ByVal chars As Byte()) As Byte()
        If chars.Length Mod 2 <> 0 Then Return Nothing
        Dim out(chars.Length \ 2 - 1) As Byte
        For i = 0 To out.Length - 1
            Dim hi = Nibble(chars(2 * i)), lo = Nibble(chars(2 * i + 1))
            If hi < 0 OrElse lo < 0 Then Return Nothing
            out(i) = CByte(hi * 16 + lo)
        Next
        Return out
    End Function

    Private Shared Function Nibble(ByVal c As Byte) As Integer
        If c >= AscW("0"c) AndAlso c <= AscW("9"c) Then Return c - AscW("0"c)
        If c >= AscW("A"c) AndAlso c <= AscW("F"c) Then Return c - AscW("A"c) + 10
        Return -1
    End Function

    Private Shared Function Bcd(ByVal b As Byte) As Integer
        If (b >> 4) > 9 OrElse (b And &HF) > 9 Then Return 99
        Return (b >> 4) * 10 + (b And &HF)
    End Function

    Private Shared Function ToBcd(ByVal n As Integer) As Byte
        Return CByte((n \ 10) * 16 + n Mod 10)
    End Function

#End Region

End Class
