' Stand-in, not a terminal: the state of the terminals that the zkemkeeper stand-in (CZKEM.vb)
' talks to, kept in memory for the life of the process. Each port of this machine plays one
' terminal; its attendance log starts from attlog.txt beside this assembly.
Imports System.Globalization
Imports System.IO

''' <summary>One terminal: firmware version, clock, attendance log, users with their cards and
''' time zones, the 50 time zones and the count of administrative operations.</summary>
Public Class DeviceState

    Public Const TimeZoneCount As Integer = 50
    Public Const FingerprintCapacity As Integer = 1500
    Public Const UserCapacity As Integer = 3000
    Public Const RecordCapacity As Integer = 100000

    Private Shared ReadOnly _terminals As New Dictionary(Of Integer, DeviceState)

    Public Property Version As String = "Ver 6.60 Nov 30 2026"
    ''' <summary>How far the terminal's clock runs from this machine's.</summary>
    Public Property ClockOffset As TimeSpan = TimeSpan.Zero
    Public ReadOnly Log As New List(Of LogEntry)
    Public ReadOnly Users As New List(Of UserEntry)
    ''' <summary>Zones 1 to 50: for each day from Sunday, start and end as HHMMHHMM.</summary>
    Public ReadOnly TimeZones(TimeZoneCount) As String
    Public Property OperationCount As Integer

    Public ReadOnly Property Clock As Date
        Get
            Return Date.Now + ClockOffset
        End Get
    End Property

    ''' <summary>The terminal on the given port, made on first use.</summary>
    Public Shared Function At(ByVal port As Integer) As DeviceState
        SyncLock _terminals
            If Not _terminals.ContainsKey(port) Then _terminals(port) = New DeviceState()
            Return _terminals(port)
        End SyncLock
    End Function

    Public Function FindUser(ByVal enrollNumber As String) As UserEntry
        Return Users.Find(Function(u) u.EnrollNumber = enrollNumber)
    End Function

    Public Sub New()
        For i = 1 To TimeZoneCount
            TimeZones(i) = New String("0"c, 56)
        Next
        Dim dir = Path.GetDirectoryName(New Uri(GetType(DeviceState).Assembly.CodeBase).LocalPath)
        Dim file = Path.Combine(dir, "attlog.txt")
        If Not IO.File.Exists(file) Then Return
        For Each line In IO.File.ReadAllLines(file)
            Dim f = line.Split(New Char() {ControlChars.Tab, " "c}, StringSplitOptions.RemoveEmptyEntries)
            If f.Length < 5 OrElse f(0).StartsWith("#") Then Continue For
            Log.Add(New LogEntry With {
                .EnrollNumber = f(0),
                .Time = Date.ParseExact(f(1) & " " & f(2), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture),
                .InOutMode = CInt(f(3)),
                .VerifyMode = CInt(f(4))})
        Next
    End Sub

End Class

Public Class LogEntry
    Public EnrollNumber As String
    Public Time As Date
    Public InOutMode As Integer
    Public VerifyMode As Integer
End Class

Public Class UserEntry
    Public EnrollNumber As String
    Public Name As String = ""
    Public Password As String = ""
    Public Privilege As Integer
    Public Enabled As Boolean = True
    Public CardNumber As String = ""
    ''' <summary>The user's time zones: three 4-digit zone numbers, 0000 for none.</summary>
    Public TimeZones As String = "000000000000"
End Class
