''' <summary>
''' Parses a device's comma-separated identity line into five fields. FromString splits on commas
''' and requires exactly five fields. It takes the text after the first equals sign of each field by
''' position, so field order matters and keys are ignored. Any other field count returns False and
''' assigns nothing, and a field without an equals sign throws. The constructor discards that
''' result, leaving the fields Nothing.
''' </summary>
Public Structure DeviceInfo

    Public MAC As String ' mac=00:17:61:00:01:9d,ip=192.168.0.79,sn=7687185514240020,devname=C3-200,ver=Ver 6.8.2 Jun 2 2012
    Public IP As String
    Public SerialNumber As String
    Public Device As String
    Public FirmwareVersion As String

    Public Function FromString(str As String) As Boolean

        Dim cont As Integer = 0
        Dim fields As String() = str.Split(","c)
        Dim contents As String()

        If Not fields.Length = 5 Then Return False
        contents = fields(System.Threading.Interlocked.Increment(cont) - 1).Split("="c)
        Me.MAC = contents(1)
        contents = fields(System.Threading.Interlocked.Increment(cont) - 1).Split("="c)
        Me.IP = contents(1)
        contents = fields(System.Threading.Interlocked.Increment(cont) - 1).Split("="c)
        Me.SerialNumber = contents(1)
        contents = fields(System.Threading.Interlocked.Increment(cont) - 1).Split("="c)
        Me.Device = contents(1)
        contents = fields(System.Threading.Interlocked.Increment(cont) - 1).Split("="c)
        Me.FirmwareVersion = contents(1)

        Return True

    End Function

    Public Sub New(str As String)

        Me.FromString(str)

    End Sub

End Structure
