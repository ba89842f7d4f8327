Imports ST.STK50

Public Class STK50Tests

    <Fact>
    Public Sub FirmwareVersion()
        Assert.Equal("STK50 9.1", Ethernet(Of STK50Ethernet)(20).GetFirmwareVersion())
    End Sub

End Class
