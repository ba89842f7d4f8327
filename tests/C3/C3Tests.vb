Imports System.IO
Imports C3

''' <summary>
''' The C3 driver's commands against the plcommpro stand-in (stubs/plcommpro). The stand-in plays
''' one panel per local port, seeded from transaction.txt: each test takes a panel of its own.
''' </summary>
Public Class C3Tests

    ''' <summary>
    ''' Each NewPanel increments this atomically, so the first panel gets 24001 and tests running in
    ''' parallel never get the same port.
    ''' </summary>
    Private Shared _port As Integer = 24000

    Private Shared Function NewPanel(Optional ByVal doorId As Integer = 1) As C3Ethernet
        Dim dev As New C3Ethernet With {.Address = 3}
        dev.Config = New C3EthernetConfig("127.0.0.1", Threading.Interlocked.Increment(_port)) With {.DoorId = doorId}
        Return dev
    End Function

    Private Shared Function Param(ByVal dev As C3Base, ByVal p As Enums.Parameters) As String
        ' GetParams returns values keyed by parameter. CStr lets the tests compare them as text.
        Return CStr(dev.GetParams(p)(p))
    End Function

    <Fact>
    Public Sub FirmwareVersion()
        Assert.Equal("Ver 1.0 stand-in", NewPanel().GetFirmwareVersion())
    End Sub

    <Fact>
    Public Sub CountIsPerDoor()
        Dim dev = NewPanel()
        ' The seed data gives door 1 four records and door 2 two records.
        Assert.Equal(4, dev.GetCount())
        dev.Config.Item("DoorId") = 2
        Assert.Equal(2, dev.GetCount())
    End Sub

    <Fact>
    Public Sub ClearRemovesOnlyTheDoorsRecords()
        Dim dev = NewPanel(2)
        ' Clearing door 2 leaves door 1's four records, as the next lines check.
        Assert.True(dev.ClearPointers())
        Assert.Equal(0, dev.GetCount())
        dev.Config.Item("DoorId") = 1
        Assert.Equal(4, dev.GetCount())
    End Sub

    <Fact>
    Public Sub ClockIsSetAndReadBack()
        Dim dev = NewPanel()
        Dim sent As New Date(2025, 12, 31, 23, 59, 59)
        Assert.True(dev.SetDateTime(sent))
        ' The panel's clock keeps running after it is set, so the read-back time may be up to 2
        ' seconds later.
        Assert.InRange((dev.GetDateTime() - sent).TotalSeconds, 0, 2)
    End Sub

    <Fact>
    Public Sub DownloadRecordsAndTable()
        Dim dev = NewPanel()
        Dim records = dev.GetRecords()
        Assert.Equal(4, records.Length)
        Assert.Equal("1234567", records(0).Key)
        Assert.Equal(New Date(2024, 3, 4, 8, 1, 15), records(0).RecordDate)
        Assert.Equal(1, records(1).Operation)
        Assert.Equal(27, records(3).EventType)
        Assert.Equal(3, records(0).DeviceId)
        Dim table = dev.GetRecordsTable()
        Assert.Equal(4, table.Rows.Count)
        Assert.Equal(New Date(2024, 3, 4, 17, 45, 59), CDate(table.Rows(3)("RecordDate")))
        ' No pending changes means the table's rows come back already accepted.
        Assert.Null(table.GetChanges())
    End Sub

    <Fact>
    Public Sub DoorDriveTimeGoesToTheConfiguredDoor()
        Dim dev = NewPanel(2)
        Assert.True(dev.SetDoorDriverTime(9))
        ' Only door 2's drive time changes. Door 1 keeps its value of 5.
        Assert.Equal("9", Param(dev, Enums.Parameters.Door2Drivertime))
        Assert.Equal("5", Param(dev, Enums.Parameters.Door1Drivertime))
    End Sub

    <Fact>
    Public Sub DoorBeyondTheLockCountIsRefused()
        Dim ex = Assert.Throws(Of Exception)(Function() NewPanel(5).GetCount())
        Assert.EndsWith("L'id della porta deve essere minore o uguale a 4", ex.Message)
    End Sub

    <Fact>
    Public Sub NetworkSettings()
        Dim dev = NewPanel()
        Assert.True(dev.SetIP("10.1.2.3", "255.255.0.0", ""))
        Dim p = dev.GetParams(Enums.Parameters.IPAddress, Enums.Parameters.NetMask, Enums.Parameters.GATEIPAddress)
        ' The empty gateway reads back as 0.0.0.0.
        Assert.Equal({"10.1.2.3", "255.255.0.0", "0.0.0.0"}, {p(Enums.Parameters.IPAddress), p(Enums.Parameters.NetMask), p(Enums.Parameters.GATEIPAddress)})

        ' By MAC, over the broadcast: the stand-in's panel on port P has MAC 02:00:00:00:PH:PL.
        Dim port = DirectCast(dev.Config, C3EthernetConfig).Port
        ' For example, port 24010 is 0x5DCA, which gives the MAC 02:00:00:00:5D:CA.
        Assert.True(C3Base.SetIP(String.Format("02:00:00:00:{0:X2}:{1:X2}", port >> 8, port And 255), "10.9.8.7"))
        Assert.Equal("10.9.8.7", Param(dev, Enums.Parameters.IPAddress))
        ' No panel answers to this MAC, so SetIP returns False.
        Assert.False(C3Base.SetIP("02:00:00:00:00:00", "10.9.8.6"))
    End Sub

    <Fact>
    Public Sub ParametersAreReadAndWrittenSkippingReadOnlyOnes()
        Dim dev = NewPanel()
        Dim p = dev.GetParams(Enums.Parameters.LockCount, Enums.Parameters.Door3Detectortime)
        Assert.Equal("4", p(Enums.Parameters.LockCount))
        Assert.Equal("15", p(Enums.Parameters.Door3Detectortime))
        p(Enums.Parameters.LockCount) = 1
        p(Enums.Parameters.Door3Detectortime) = 20
        Assert.True(dev.SetParams(p))
        p = dev.GetParams(Enums.Parameters.LockCount, Enums.Parameters.Door3Detectortime)
        ' LockCount is read-only, so it stays 4, while Door3Detectortime takes the new value of
        ' 20.
        Assert.Equal({"4", "20"}, {p(Enums.Parameters.LockCount), p(Enums.Parameters.Door3Detectortime)})
    End Sub

    <Fact>
    Public Sub SecuritySettingsAreWrittenReadAndDeleted()
        Dim dev = NewPanel()
        Dim dst As New SecuritySettingsSchema
        dst.Keys.AddKeysRow(7, "0099887766")
        Dim tz = dst.AuthorizationTimes.NewAuthorizationTimesRow()
        tz.ID = 1
        tz.MondayFrom1 = New TimeSpan(12, 0, 0)
        tz.MondayTo1 = New TimeSpan(8, 30, 0)
        tz.SundayTo3 = New TimeSpan(23, 59, 0)
        dst.AuthorizationTimes.AddAuthorizationTimesRow(tz)
        dst.Key_Authorizations.AddKey_AuthorizationsRow(dst.Keys(0), tz, 1)
        Assert.True(dev.SetSecuritySettings(dst))

        Dim read = dev.GetSecuritySettings()
        Assert.Equal("0099887766", read.Keys.FindByID(7).Code)
        Dim rtz = read.AuthorizationTimes.FindByID(1)
        Assert.Equal({New TimeSpan(8, 30, 0), New TimeSpan(12, 0, 0)}, {rtz.MondayFrom1, rtz.MondayTo1})
        Assert.Equal({TimeSpan.Zero, New TimeSpan(23, 59, 0), TimeSpan.Zero}, {rtz.SundayFrom3, rtz.SundayTo3, rtz.TuesdayTo3})
        Assert.NotNull(read.Key_Authorizations.FindByKeyIDDoorIDTimeZoneID(7, 1, 1))

        ' Deleting the key also removes its authorization rows, but the time zone remains.
        dst.Keys(0).Delete()
        Assert.True(dev.SetSecuritySettings(dst))
        read = dev.GetSecuritySettings()
        Assert.Equal(0, read.Keys.Count)
        Assert.Equal(0, read.Key_Authorizations.Count)
        Assert.Equal(1, read.AuthorizationTimes.Count)
    End Sub

    <Fact>
    Public Sub FailedConnectionCarriesTheSdkError()
        Dim dev = NewPanel()
        DirectCast(dev.Config, C3EthernetConfig).IPAddress = "192.0.2.1"
        Dim ex = Assert.Throws(Of IOException)(Function() dev.GetFirmwareVersion())
        Assert.Equal("Open connection failed.The error is -2.", ex.Message)
        Assert.False(dev.Connected)
    End Sub

End Class
