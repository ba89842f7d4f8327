Imports System.Threading
Imports ZKTA
Imports zkemkeeper

''' <summary>
''' The ZKTA driver's commands as the program calls them, against the zkemkeeper stand-in. Each
''' test gets a terminal of its own: the stand-in plays one terminal per local port.
''' </summary>
Public Class ZKTATests

    ''' <summary>
    ''' Each NewDevice takes the next port through Interlocked.Increment. The first device uses
    ''' 14371, and no two devices get the same port, even when calls overlap.
    ''' </summary>
    Private Shared _port As Integer = 14370

    Private Shared Function NewDevice(Optional ByVal host As String = "127.0.0.1") As ZKTABase
        Dim dev As New RFIDEthernet()
        dev.Config = New ZKTAEthernetConfig(host, Interlocked.Increment(_port))
        Return dev
    End Function

    Private Shared Function Terminal(ByVal dev As ZKTABase) As DeviceState
        Return DeviceState.At(CType(dev.Config, ZKTAEthernetConfig).Port)
    End Function

    <Fact>
    Public Sub GetFirmwareVersionReadsTheTerminal()
        Dim dev = NewDevice()
        Assert.Equal(Terminal(dev).Version, dev.GetFirmwareVersion())
    End Sub

    <Fact>
    Public Sub GetCountCountsTheStoredRecords()
        ' attlog.txt seeds five records.
        Assert.Equal(5, NewDevice().GetCount())
    End Sub

    <Fact>
    Public Sub GetRecordsDownloadsTheLog()
        Dim dev = NewDevice()
        ' The address is set before the download, and each record's DeviceID is expected to equal
        ' it.
        dev.Address = 3
        Dim records = dev.GetRecords()
        Assert.Equal(5, records.Length)
        Assert.Equal(3, records(3).DeviceID)
        Assert.Equal(3, records(3).EnrollNumber)
        ' Operation holds the in/out mode as a number; cast back to InOuMode it reads Cause1.
        Assert.Equal(InOuMode.Cause1, CType(records(3).Operation, InOuMode))
        Assert.Equal(New Date(2026, 12, 1, 13, 1, 59), records(3).RecordDate)
    End Sub

    <Fact>
    Public Sub ClearPointersEmptiesTheLog()
        Dim dev = NewDevice()
        Assert.True(dev.ClearPointers())
        Assert.Equal(0, dev.GetCount())
        ' An empty log downloads as no records, not as an error.
        Assert.Empty(dev.GetRecords())
    End Sub

    <Fact>
    Public Sub SetDateTimeSetsTheTerminalClock()
        Dim dev = NewDevice()
        Dim time As New Date(2026, 3, 1, 10, 20, 30)
        Assert.True(dev.SetDateTime(time))
        Assert.InRange((Terminal(dev).Clock - time).TotalSeconds, 0, 5)
    End Sub

    <Fact>
    Public Sub SdkFailuresAreReportedAndGetErrorsDecodesThem()
        Dim dev = NewDevice()
        ' The driver throws with the SDK's error text at the end of its message. GetErrors then
        ' returns that error's code, which DecodeErrors turns back into the same text.
        Dim ex = Assert.Throws(Of Exception)(Sub() dev.SetDateTime(New Date(1999, 12, 31)))
        Assert.EndsWith("Parametro non corretto", ex.Message)
        Assert.Equal("Parametro non corretto", ZKTA.Enums.DecodeErrors(dev.GetErrors()))
        ' A register the terminal does not have: GetStatus gets ZKTAResponse.Empty.
        Assert.Throws(Of Exception)(Sub() dev.GetStatus(CType(42, StatusRegisters)))
        ' A later successful call replaces the last error, so GetErrors reflects only the most
        ' recent call.
        Assert.Equal(5, dev.GetCount())
        Assert.Equal("Successo", ZKTA.Enums.DecodeErrors(dev.GetErrors()))
    End Sub

    <Fact>
    Public Sub ClearKeysDeletesTheUsers()
        Dim dev = NewDevice()
        Terminal(dev).Users.Add(New UserEntry With {.EnrollNumber = "8", .CardNumber = "555"})
        Assert.True(dev.ClearKeys())
        Assert.Empty(Terminal(dev).Users)
        ' The driver's user-count register agrees with the emptied state.
        Assert.Equal(0, dev.GetStatus(StatusRegisters.REGISTER_USERS_COUNT))
    End Sub

    <Fact>
    Public Sub SecuritySettingsAreWrittenAndReadBack()
        Dim dev = NewDevice()
        Dim ds = dev.GetSecuritySettings()
        Assert.Equal(0, ds.Users.Rows.Count)
        ' The dataset from GetSecuritySettings is edited and sent back whole. It gains a user, a
        ' time zone with a Monday range, and an authorization linking them by user number and zone
        ' ID.
        ds.Users.AddUsersRow(7, "Anna", "0012345")
        Dim zone = ds.TimeZones.NewTimeZonesRow()
        zone.ID = 3
        zone.From(DayOfWeek.Monday) = New TimeSpan(8, 0, 0)
        zone.To(DayOfWeek.Monday) = New TimeSpan(12, 30, 0)
        ds.TimeZones.AddTimeZonesRow(zone)
        ds.Authorizations.AddAuthorizationsRow(7, 3)
        Assert.True(dev.SetSecuritySettings(ds))

        Dim back = dev.GetSecuritySettings()
        ' Users are found by user number, time zones by ID, and authorizations by the pair of
        ' both.
        Dim user = CType(back.Users.Rows.Find(7), SecuritySettingsSchema.UsersRow)
        Assert.Equal("0012345", user.CardNumber)
        Dim read = CType(back.TimeZones.Rows.Find(3), SecuritySettingsSchema.TimeZonesRow)
        Assert.Equal(New TimeSpan(12, 30, 0), read.To(DayOfWeek.Monday))
        Assert.NotNull(back.Authorizations.Rows.Find(New Object() {7, 3}))

        ' Deleted rows are removed from the terminal.
        back.Authorizations.Rows(0).Delete()
        ' SetSecuritySettings removes from the terminal the rows marked deleted in a dataset read
        ' from it, while the untouched user stays.
        read.Delete()
        Assert.True(dev.SetSecuritySettings(back))
        back = dev.GetSecuritySettings()
        Assert.Equal(0, back.Authorizations.Rows.Count)
        Assert.Equal(0, back.TimeZones.Rows.Count)
        Assert.Equal(1, back.Users.Rows.Count)
    End Sub

    <Fact>
    Public Sub AnAuthorizationForAnUnknownUserIsReported()
        Dim dev = NewDevice()
        Dim ds = dev.GetSecuritySettings()
        ' User 99 is not in the Users table, so SetSecuritySettings throws with the SDK's no-data
        ' text instead of returning False.
        ds.Authorizations.AddAuthorizationsRow(99, 1)
        Dim ex = Assert.Throws(Of Exception)(Sub() dev.SetSecuritySettings(ds))
        Assert.EndsWith("Nessun dato", ex.Message)
    End Sub

    <Fact>
    Public Sub AFailedConnectionIsReportedAsAnError()
        ' A TEST-NET address: the stand-in refuses any address that is not this machine's.
        Dim dev = NewDevice("192.0.2.1")
        ' A failed connect is reported through return values, not exceptions: False from
        ' SetDateTime, an empty version, and Connected left False.
        Assert.False(dev.SetDateTime(Now))
        Assert.Equal("", dev.GetFirmwareVersion())
        Assert.False(dev.Connected)
    End Sub

End Class
