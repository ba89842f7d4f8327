Imports ST.STK50

<Collection("ST")>
Public Class STK50Tests

    <Fact>
    Public Sub FirmwareVersion()
        Assert.Equal("STK50 9.1", Ethernet(Of STK50Ethernet)(20).GetFirmwareVersion())
    End Sub

    <Fact>
    Public Sub CountAndDownloadNewRecords()
        Dim dev = Ethernet(Of STK50Ethernet)(1)
        Assert.Equal(3, dev.GetCount())
        Dim r = dev.GetRecords()
        Assert.Equal(3, r.Length)
        Assert.Equal(New Date(2026, 12, 1, 8, 2, 0), r(2).RecordDate)
        Assert.Equal("00000000CAFE0001", r(2).Key)
        ' The third record's device id, operation and cause are 1, 1 and 3.
        Assert.Equal({1, 1, 3}, {r(2).DeviceID, r(2).Operation, r(2).Causal})
    End Sub

    <Fact>
    Public Sub ClearPointersThenDownloadAll()
        Dim dev = Ethernet(Of STK50Ethernet)(2)
        Assert.Equal(2, dev.GetCount())
        Assert.True(dev.ClearPointers())
        Assert.Equal(0, dev.GetCount())
        Assert.Empty(dev.GetRecords())
        ' After ClearPointers the count is zero and GetRecords returns nothing, while
        ' GetAllRecords still returns both stored records.
        Assert.Equal(2, dev.GetAllRecords().Length)
    End Sub

    <Fact>
    Public Sub SetDateTime()
        Dim t As New Date(2026, 12, 27, 18, 30, 5)
        Assert.True(Ethernet(Of STK50Ethernet)(21).SetDateTime(t))
        Assert.InRange(Terminals.GetUnit(3, 21).Clock, t, t.AddSeconds(5))
    End Sub

    <Fact>
    Public Sub GetAndClearErrors()
        Dim dev = Ethernet(Of STK50Ethernet)(1)
        Assert.Equal(Enums.DeviceErrors.POINTERS Or Enums.DeviceErrors.TIME, dev.GetErrors())
        Assert.True(dev.ClearErrors())
        Assert.Equal(Enums.DeviceErrors.NONE, dev.GetErrors())
    End Sub

    <Fact>
    Public Sub UploadKeys()
        Assert.True(Ethernet(Of STK50Ethernet)(22).SetKeys(New Key("010646950C000021"), New Key("12AB")))
        ' Keys stay in the order sent, and the short key is padded with F to 16 hex digits.
        Assert.Equal({"010646950C000021", "12ABFFFFFFFFFFFF"}, Terminals.GetUnit(3, 22).Keys.Keys.ToArray())
    End Sub

    <Fact>
    Public Sub UploadAlarms()
        ' Date.MaxValue reaches the terminal as an empty second alarm slot. The last argument
        ' becomes the unit's alarm duration.
        Assert.True(Ethernet(Of STK50Ethernet)(23).SetAlarms({#7:30:00 AM#, Date.MaxValue, #12:05:00 PM#}, 3))
        Dim u = Terminals.GetUnit(3, 23)
        Assert.Equal({"07:30", Nothing, "12:05", Nothing}, u.Alarms.Take(4).ToArray())
        Assert.Equal(3, u.AlarmDuration)
    End Sub

    ''' <summary>Fewer than seven texts: the slots past them go out empty.</summary>
    <Fact>
    Public Sub SendCauses()
        Dim u = Terminals.GetUnit(3, 24)
        u.Texts(5) = "Vecchia"
        Assert.True(Ethernet(Of STK50Ethernet)(24).SendCauses(New Text("ACME", 0), New Text("Prelievo", 1)))
        ' Texts has exactly seven slots, and the stale "Vecchia" in slot 5 is replaced by an empty
        ' slot.
        Assert.Equal({"ACME", "Prelievo", Nothing, Nothing, Nothing, Nothing, Nothing}, u.Texts)
        ' TextCodes keeps the code given with each text.
        Assert.Equal(1, u.TextCodes(1))
    End Sub

    <Fact>
    Public Sub OverRS485()
        Using pair As New PtyPair
            Dim t As New Date(2026, 12, 28, 7, 0, 0)
            ' This is the same SetDateTime as over Ethernet, sent at 9600 baud through the pty
            ' pair.
            Assert.True(Serial(Of STK50RS485)(25, pair).SetDateTime(t))
            Assert.InRange(Terminals.GetUnit(3, 25).Clock, t, t.AddSeconds(5))
        End Using
    End Sub

    <Fact>
    Public Sub DownloadOverGSM()
        Using pair As New PtyPair
            Dim dev = Gsm(Of STK50GSM)(1, pair)
            dev.Connect()
            ' The modem dials the Ethernet port, so the GSM device reads the same address-1 unit
            ' whose third key is checked in the Ethernet download test.
            Assert.Equal({"0123456789ABCDEF", "0123456789ABCDEF", "00000000CAFE0001"}, dev.GetRecords().Select(Function(r) r.Key).ToArray())
            dev.Disconnect()
        End Using
    End Sub

    ''' <summary>A reply damaged on the line fails its checksum: the driver throws.</summary>
    <Fact>
    Public Sub DamagedReplyIsReported()
        Dim line As New NoisyLine(damageReplies:=True)
        ' In the replies, NoisyLine flips the fifth byte after each byte 2 between "0" and "1".
        ' The reply's checksum then no longer matches, and the driver throws with "Checksum" in
        ' the message.
        Dim ex = Assert.ThrowsAny(Of Exception)(Function() Ethernet(Of STK50Ethernet)(26, line.Port).GetFirmwareVersion())
        Assert.Contains("Checksum", ex.Message)
    End Sub

    ''' <summary>A request damaged on the line gets the terminal's NACK: the command reports False.</summary>
    <Fact>
    Public Sub DamagedRequestGetsNack()
        Dim line As New NoisyLine(damageReplies:=False)
        ' Here the same flip hits the request, so the terminal answers NACK and SetDateTime
        ' returns False instead of throwing.
        Assert.False(Ethernet(Of STK50Ethernet)(27, line.Port).SetDateTime(New Date(2030, 1, 1)))
        ' The unit's clock was never moved to the requested year.
        Assert.True(Terminals.GetUnit(3, 27).Clock.Year < 2030)
    End Sub

End Class
