Imports ST.STA50

<Collection("ST")>
Public Class STA50Tests

    <Fact>
    Public Sub Status()
        Dim s = Ethernet(Of STA50Ethernet)(1).GetStatus()
        Assert.Equal("1122334455667788", s.LastAccessKey)
        Assert.Equal(New Date(2026, 12, 1, 17, 40, 0), s.LastAccessTime)
        Assert.False(s.IsOpen)
    End Sub

    <Fact>
    Public Sub StatusOverGSM()
        Using pair As New PtyPair
            Dim dev = Gsm(Of STA50GSM)(1, pair)
            ' The GSM device dials here, before any command. Disconnect follows the last command,
            ' inside the Using block that keeps socat running.
            dev.Connect()
            Assert.Equal("1122334455667788", dev.GetStatus().LastAccessKey)
            dev.Disconnect()
        End Using
    End Sub

    <Fact>
    Public Sub FirmwareVersionOverRS485()
        Using pair As New PtyPair
            Assert.Equal("STA50 9.1", Serial(Of STA50RS485)(30, pair).GetFirmwareVersion())
        End Using
    End Sub

    ''' <summary>The program's holidays (year 2000: the year is not sent) reach the terminal as day/month.</summary>
    <Fact>
    Public Sub Festivities()
        ' Slot 12 is filled beforehand so that the check on the slots past the nine sent dates
        ' also proves stale entries are cleared.
        Dim u = Terminals.GetUnit(4, 31)
        u.Festivities(12) = "15/08"
        Assert.True(Ethernet(Of STA50Ethernet)(31).SetFestivities(New Date() {New Date(2000, 1, 1), New Date(2000, 1, 6), New Date(2000, 4, 25),
            New Date(2000, 5, 1), New Date(2000, 6, 2), New Date(2000, 8, 15), New Date(2000, 11, 1), New Date(2000, 12, 25), New Date(2000, 12, 26)}))
        ' Each date arrives as a zero-padded day, a slash and a zero-padded month, in the order
        ' sent.
        Assert.Equal({"01/01", "06/01", "25/04", "01/05", "02/06", "15/08", "01/11", "25/12", "26/12"}, u.Festivities.Take(9).ToArray())
        Assert.All(u.Festivities.Skip(9), Sub(f) Assert.Null(f))
    End Sub

    ''' <summary>As the program does: read the configuration, change it (the properties dialog), write it back.</summary>
    <Fact>
    Public Sub ConfigurationReadAndWrittenBack()
        Dim dev = Ethernet(Of STA50Ethernet)(32)
        Dim c = dev.GetConfiguration()
        Assert.Equal(Configuration.WorkingModes.Mode1, c.Mode)
        c.Mode = Configuration.WorkingModes.Mode2
        c.CodeLength = 12
        Assert.True(dev.SetConfiguration(c))
        ' Byte 0 holds the mode and byte 6 the code length. A length of 12 is stored as &H12, its
        ' decimal digits written as hex nibbles.
        Assert.Equal({2, &H12}, {Terminals.GetUnit(4, 32).Configuration(0), Terminals.GetUnit(4, 32).Configuration(6)})
        Assert.Equal(Configuration.WorkingModes.Mode2, dev.GetConfiguration().Mode)
    End Sub

    <Fact>
    Public Sub UploadKeysWithLevels()
        ' A key shorter than 16 hex digits is padded with F on the right, so "12AB" is stored as
        ' "12ABFFFFFFFFFFFF". Each stored key maps to its level.
        Assert.True(Ethernet(Of STA50Ethernet)(33).SetKeys(New Key("12AB", 0), New Key("0011223344556677", 3)))
        Dim keys = Terminals.GetUnit(4, 33).Keys
        Assert.Equal(0, keys("12ABFFFFFFFFFFFF"))
        Assert.Equal(3, keys("0011223344556677"))
    End Sub

    ''' <summary>The program's protection slots: a set bit marks a half hour outside the slot.</summary>
    <Fact>
    Public Sub ProtectionTimeSlots()
        Dim wed As New TimeSlot(Enums.DayOfWeek.MONDAY Or Enums.DayOfWeek.TUESDAY Or Enums.DayOfWeek.WEDNESDAY Or Enums.DayOfWeek.THURSDAY Or Enums.DayOfWeek.FRIDAY, New String() {"13:00 - 18:59"})
        Dim sunsat As New TimeSlot(Enums.DayOfWeek.SATURDAY Or Enums.DayOfWeek.SUNDAY, New String() {"0:00 - 7:29", "12:30 - 13:29", "18:30 - 23:59"})
        Assert.True(Ethernet(Of STA50Ethernet)(34).SetProtection(New TimeSlot() {sunsat, wed}))
        Dim p = Terminals.GetUnit(4, 34).Protection
        ' Bit n of a day's value is the half hour starting n×30 minutes after midnight. In p(0),
        ' bit 26 (13:00) lies inside the weekday slot and is clear, while bit 24 (12:00) lies
        ' outside and is set. In p(6), bit 0 (0:00) is inside the first weekend range and bit 16
        ' (8:00) is outside it.
        Assert.Equal({0L, 1L, 0L, 1L}, {(p(0) >> 26) And 1, (p(0) >> 24) And 1, (p(6) >> 0) And 1, (p(6) >> 16) And 1})
    End Sub

    <Fact>
    Public Sub LevelTimeSlots()
        Assert.True(Ethernet(Of STA50Ethernet)(35).SetLevels(New LevelTimeSlot(Enums.DayOfWeek.TUESDAY, 2, "08:00 - 12:00")))
        Dim l = Terminals.GetUnit(4, 35).Levels
        ' Levels are indexed as 7 × (level − 1) + day with Monday as 0, so Tuesday of level 2 is
        ' index 8. &HFF0000 sets bits 16 to 23, the half hours from 08:00 up to 12:00, while index
        ' 7 (Monday of the same level) stays empty.
        Assert.Equal(&HFF0000L, l(7 + 1))
        Assert.Equal(0L, l(7))
    End Sub

    ''' <summary>A device older than 9.1 answers the version query with NACK: one level frame without index.</summary>
    <Fact>
    Public Sub LevelTimeSlotsOnOldDevice()
        Dim u = Terminals.GetUnit(4, 9)
        Assert.True(Ethernet(Of STA50Ethernet)(9).SetLevels(New LevelTimeSlot(Enums.DayOfWeek.MONDAY, 1, "08:00 - 12:00")))
        ' With no index the single frame lands in Levels(0). Protection(0) staying 0 shows the
        ' frame was not taken for a protection frame.
        Assert.Equal(&HFF0000L, u.Levels(0))
        Assert.Equal(0L, u.Protection(0))
    End Sub

    <Fact>
    Public Sub CountAndDownloadRecords()
        Dim dev = Ethernet(Of STA50Ethernet)(1)
        ' The unit at address 1 holds two new records. GetRecords returns them in stored order,
        ' with operations 1 and 2.
        Assert.Equal(2, dev.GetCount())
        Dim r = dev.GetRecords()
        Assert.Equal({"1122334455667788", "1122334455667788"}, r.Select(Function(x) x.Key).ToArray())
        Assert.Equal(New Date(2026, 12, 1, 8, 15, 0), r(0).RecordDate)
        Assert.Equal({1, 2}, r.Select(Function(x) x.Operation).ToArray())
    End Sub

    <Fact>
    Public Sub ClearPointers()
        Dim dev = Ethernet(Of STA50Ethernet)(2)
        Assert.Equal(1, dev.GetCount())
        ' After ClearPointers the count of new records drops from one to zero.
        Assert.True(dev.ClearPointers())
        Assert.Equal(0, dev.GetCount())
    End Sub

    ''' <summary>The terminal refuses a weekday that does not match the date.</summary>
    <Fact>
    Public Sub SetDateTime()
        Dim t As New Date(2026, 12, 27, 23, 59, 50)
        Assert.True(Ethernet(Of STA50Ethernet)(36).SetDateTime(t))
        Assert.InRange(Terminals.GetUnit(4, 36).Clock, t, t.AddSeconds(5))
    End Sub

    <Fact>
    Public Sub GetAndClearErrors()
        Dim dev = Ethernet(Of STA50Ethernet)(1)
        ' The unit at address 1 reports two error flags; after ClearErrors the same query returns
        ' NONE.
        Assert.Equal(Enums.DeviceErrors.MEM_ERROR Or Enums.DeviceErrors.TIME, dev.GetErrors())
        Assert.True(dev.ClearErrors())
        Assert.Equal(Enums.DeviceErrors.NONE, dev.GetErrors())
    End Sub

End Class
