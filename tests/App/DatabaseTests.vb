Imports MySql.Data.MySqlClient
Imports Test

' DatabaseUtilities' jobs against the local MariaDB (the program's tables from Database.sql).
' Rows are told apart by device ids of this area (9100-9399).
<Collection("App")>
Public Class DatabaseTests

    Private Shared Function Sql(ByVal text As String, ParamArray args() As Object) As Object
        Using c As New MySqlConnection(New AppSettings().ConnectionString), cmd As New MySqlCommand(text, c)
            For i = 0 To args.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, args(i))
            Next
            c.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    <Fact>
    Public Sub SavesTheRecordsOfEachFamilyIntoOperations()
        ' Deletes only the ids 9100 to 9199 this test writes, so the counts below are exact on a
        ' rerun and other tests' rows are not touched.
        Sql("DELETE FROM Operations WHERE DeviceID BETWEEN @p0 AND @p1", 9100, 9199)
        Dim d = New Date(2024, 3, 4, 5, 6, 7)
        Dim du As New DatabaseUtilities
        du.MDASaveRecords({New MDA.Record With {.DeviceID = 9101, .Key = "K1", .RecordDate = d, .Operation = 1, .Causal = 2},
                           New MDA.Record With {.DeviceID = 9101, .Key = "K2", .RecordDate = d, .Operation = 1, .Causal = 3}})
        du.STA50SaveRecords({New ST.STA50.Record With {.DeviceID = 9102, .Key = "K3", .RecordDate = d, .Operation = 2, .Causal = 4}})
        du.STK50SaveRecords({New ST.STK50.Record With {.DeviceID = 9103, .Key = "K4", .RecordDate = d, .Operation = 3, .Causal = 5}})
        du.C3SaveRecords({New C3.Record With {.DeviceId = 9104, .Key = "K5", .RecordDate = d, .Operation = 4, .EventType = 6}})
        du.ZKTASaveRecords({New ZKTA.Record With {.DeviceID = 9105, .EnrollNumber = 77, .RecordDate = d, .Operation = 5}})
        ' MySqlClient returns COUNT(*) as a Long, so the expected value must be 2L and not 2.
        Assert.Equal(2L, Sql("SELECT COUNT(*) FROM Operations WHERE DeviceID = @p0 AND RecordDate = @p1", 9101, d))
        ' Both MDA records of device 9101 become separate rows. Ordered by N, they read back as K1
        ' with causal 2, then K2 with causal 3.
        Assert.Equal("1:K1:2,2:K2:3", Sql("SELECT GROUP_CONCAT(N, ':', `Key`, ':', Causal ORDER BY N) FROM Operations WHERE DeviceID = @p0", 9101))
        Assert.Equal("K3:2:4", Sql("SELECT CONCAT(`Key`, ':', Operation, ':', Causal) FROM Operations WHERE DeviceID = @p0", 9102))
        Assert.Equal("K4:3:5", Sql("SELECT CONCAT(`Key`, ':', Operation, ':', Causal) FROM Operations WHERE DeviceID = @p0", 9103))
        ' C3 stores its event type as the causal, ZKTA its enrol number as the key with causal 0.
        Assert.Equal("K5:4:6", Sql("SELECT CONCAT(`Key`, ':', Operation, ':', Causal) FROM Operations WHERE DeviceID = @p0", 9104))
        Assert.Equal("77:5:0", Sql("SELECT CONCAT(`Key`, ':', Operation, ':', Causal) FROM Operations WHERE DeviceID = @p0", 9105))
    End Sub

    <Fact>
    Public Sub ReadsTheAlarmsOfOneDevice()
        Sql("DELETE FROM Alarms WHERE DeviceID BETWEEN @p0 AND @p1", 9200, 9299)
        Dim t1 = New Date(2000, 1, 1, 7, 30, 0), t2 = New Date(2000, 1, 1, 12, 0, 0)
        Sql("INSERT INTO Alarms VALUES (@p0, @p1, @p2), (@p0, @p3, @p4), (@p5, @p1, @p6)", 9201, t1, 31, t2, 96, 9202, 1)
        Dim du As New DatabaseUtilities
        Dim alarms = du.MDAGetAlarms(9201).OrderBy(Function(a) a.AlarmTime).ToArray()
        Assert.Equal({t1, t2}, alarms.Select(Function(a) a.AlarmTime))
        Assert.Equal(MDA.Enums.AlarmMask.SATURDAY Or MDA.Enums.AlarmMask.SUNDAY, alarms(1).DayMask)
        ' STK50GetAlarms gives only the times of the same device, so the two sorted times are
        ' compared directly.
        Assert.Equal({t1, t2}, du.STK50GetAlarms(9201).OrderBy(Function(a) a))
    End Sub

    <Fact>
    Public Sub SeedsTheWorkingDaysOnceWithTheYearsWeekdays()
        ' Empties the table, so the first GetWorkingDays call below has to seed it.
        Sql("DELETE FROM WorkingDays")
        Dim v = New DatabaseUtilities().GetWorkingDays()
        ' There are 96 hex digits because 12 months take 8 digits each, that is, 32 bits per
        ' month.
        Assert.Equal(96, v.Length)
        ' January: bit d-1 of the first 8 hex digits stands for day d.
        Dim jan = Convert.ToUInt32(v.Substring(0, 8), 16)
        For d = 1 To 31
            Dim wd = New Date(Today.Year, 1, d).DayOfWeek
            ' For example, if 1 January is a Monday, bit 0 is set, and Saturday 6 January leaves
            ' bit 5 clear.
            Assert.Equal(wd <> DayOfWeek.Saturday AndAlso wd <> DayOfWeek.Sunday, (jan >> (d - 1) And 1UI) = 1UI)
        Next
        ' A second call returns the same string and adds no row, so seeding happens only once.
        Assert.Equal(v, New DatabaseUtilities().GetWorkingDays())
        Assert.Equal(1L, Sql("SELECT COUNT(*) FROM WorkingDays"))
    End Sub

    <Fact>
    Public Sub AddsHundredKeysAndReadsTheKeysOfEachFamily()
        ' The device's Address becomes its DeviceID in DeviceKeys, which is why the queries filter
        ' on 9301 and 9302.
        Dim sta As New ST.STA50.STA50Ethernet With {.Address = 9301}
        Dim md As New MDA.MDAEthernet With {.Address = 9302}
        Sql("DELETE FROM DeviceKeys WHERE DeviceID BETWEEN @p0 AND @p1", 9300, 9399)
        Dim du As New DatabaseUtilities
        Assert.True(du.Generate100Keys(sta))
        Assert.Equal(100L, Sql("SELECT COUNT(DISTINCT KeyCode, KeyID) FROM DeviceKeys WHERE DeviceFamily = @p0 AND DeviceID = @p1", sta.FamilyCode, 9301))
        ' The key ids span exactly 99, as they would for ids 1 to 100.
        Assert.Equal(99L, Sql("SELECT MAX(KeyID) - MIN(KeyID) FROM DeviceKeys WHERE DeviceID = @p0", 9301))
        Dim keys = du.GetKeys(sta)
        Assert.Equal(100, keys.Length)
        Assert.All(keys, Sub(k) Assert.IsType(Of ST.STA50.Key)(k))
        ' MDA keys come as MDA.Key, in the reverse of KeyCode order.
        Sql("INSERT INTO DeviceKeys VALUES (@p0, @p1, @p2, @p4), (@p0, @p1, @p3, @p5)", md.FamilyCode, 9302, "AA00000000000000", "BB00000000000000", 1, 2)
        Assert.Equal({"BB00000000000000", "AA00000000000000"}, du.GetKeys(md).Select(Function(k) CType(k, MDA.Key).KeyCode))
    End Sub

    <Fact>
    Public Sub ParsesTheMdaEepromDump()
        ' 22 key bytes, hh mm ss dd MM yy, operation, causal, device id (big-endian).
        Dim key = String.Concat("ABCDEFGHIJKLMNOPQRSTUV".Select(Function(c) AscW(c).ToString("X2")))
        ' 0D 2D 1E 19 0C 18 read as 13:45:30 on 25/12/24. This is followed by operation 01, causal
        ' 02 and device id 0x0102, which is 258.
        Dim good = key & "0D2D1E190C18" & "0102" & "0102"
        ' Day 0x20 is 32, which is not a valid day, so this record must be dropped.
        Dim badDay = key & "0D2D1E200C18" & "0102" & "0102"
        ' "ZZ" is not hex, so this record must be dropped.
        Dim badHex = key & "0D2D1E190C18" & "01ZZ" & "0102"
        Dim du As New DatabaseUtilities
        ' The input is good, CRLF, badDay, a space, badHex run straight into good, and then a
        ' cut-off "0D2D". Only the two good records survive.
        Dim recs = du.MDAParseEEPROMContent(good & vbCrLf & badDay & " " & badHex & good & "0D2D")
        Assert.Equal(2, recs.Length)
        Dim r = recs(0)
        Assert.Equal({"ABCDEFGHIJKLMNOPQRSTUV", "2024-12-25 13:45:30", "1", "2", "258"},
                     {r.Key, r.RecordDate.ToString("yyyy-MM-dd HH:mm:ss"), CStr(r.Operation), CStr(r.Causal), CStr(r.DeviceID)})
        ' A record stamped exactly at the lower bound is kept. Starting the range one second later
        ' leaves it out, so the lower bound is inclusive.
        Assert.Single(du.MDAParseEEPROMContent(good, New Date(2024, 12, 25, 13, 45, 30), New Date(2024, 12, 26)))
        Assert.Empty(du.MDAParseEEPROMContent(good, New Date(2024, 12, 25, 13, 45, 31), New Date(2024, 12, 26)))
    End Sub

End Class
