Imports ST.STC50

<Collection("ST")>
Public Class STC50Tests

    <Fact>
    Public Sub FirmwareVersionOverRS485()
        Using pair As New PtyPair
            Assert.Equal("STC50 9.1", Serial(Of STC50RS485)(40, pair).GetFirmwareVersion())
        End Using
    End Sub

    <Fact>
    Public Sub CountAndDownloadNewRecords()
        Dim dev = Ethernet(Of STC50Ethernet)(1)
        Assert.Equal(2, dev.GetCount())
        Dim r = dev.GetRecords()
        Assert.Equal({"A1B2C3D4E5F60708", "A1B2C3D4E5F60709"}, r.Select(Function(x) x.Key).ToArray())
        Assert.Equal(New Date(2026, 12, 2, 7, 5, 0), r(1).RecordDate)
        ' Besides the key and time, each record carries the device id, the operation code and the
        ' cause, here 1, &H11 and 4.
        Assert.Equal({1, &H11, 4}, {r(1).DeviceID, r(1).Operation, r(1).Causal})
    End Sub

    <Fact>
    Public Sub ClearPointersThenDownloadAll()
        Dim dev = Ethernet(Of STC50Ethernet)(2)
        Assert.True(dev.ClearPointers())
        Assert.Equal(0, dev.GetCount())
        ' Clearing the pointers leaves no new records, yet GetAllRecords still returns the one
        ' stored record.
        Assert.Equal(New Date(2026, 12, 4, 10, 0, 0), dev.GetAllRecords().Single().RecordDate)
    End Sub

    <Fact>
    Public Sub SetDateTime()
        Dim t As New Date(2026, 12, 29, 12, 0, 0)
        Assert.True(Ethernet(Of STC50Ethernet)(41).SetDateTime(t))
        Assert.InRange(Terminals.GetUnit(5, 41).Clock, t, t.AddSeconds(5))
    End Sub

    <Fact>
    Public Sub GetAndClearErrors()
        Dim dev = Ethernet(Of STC50Ethernet)(1)
        ' The STC50 unit at address 1 is separate from the STA50 one: it reports MEM_ERROR with
        ' OVERWRITE rather than TIME.
        Assert.Equal(Enums.DeviceErrors.MEM_ERROR Or Enums.DeviceErrors.OVERWRITE, dev.GetErrors())
        Assert.True(dev.ClearErrors())
        Assert.Equal(Enums.DeviceErrors.NONE, dev.GetErrors())
    End Sub

    <Fact>
    Public Sub UploadKeys()
        Assert.True(Ethernet(Of STC50Ethernet)(42).SetKeys(New Key("A1B2C3D4E5F60708")))
        Assert.Equal({"A1B2C3D4E5F60708"}, Terminals.GetUnit(5, 42).Keys.Keys.ToArray())
    End Sub

    <Fact>
    Public Sub UploadAlarms()
        Assert.True(Ethernet(Of STC50Ethernet)(43).SetAlarms({#6:00:00 AM#, #10:15:00 PM#}))
        ' Alarm slots past the times sent stay empty.
        Assert.Equal({"06:00", "22:15", Nothing}, Terminals.GetUnit(5, 43).Alarms.Take(3).ToArray())
    End Sub

    ''' <summary>The causes go to the STC50 terminal (the start carries its type), empty slots past the texts.</summary>
    <Fact>
    Public Sub SendCauses()
        ' The STC50 driver takes the STK50 Text type, and the number after each text is its code.
        Assert.True(Ethernet(Of STC50Ethernet)(44).SendCauses(New ST.STK50.Text("Distributore", 0), New ST.STK50.Text("Gasolio", 1)))
        Assert.Equal({"Distributore", "Gasolio", Nothing}, Terminals.GetUnit(5, 44).Texts.Take(3).ToArray())
    End Sub

End Class
