' An interval between two times of day, where the setters, Parse and the two-time constructor all
' pass through SetLimits, which swaps reversed bounds so Start is not after End. Parse fills it
' from text such as "8:30 - 17:00", and Duration exposes the span in seconds.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Namespace STA50
    <Description("Classe che rappresenta un intervallo di una fascia oraria di un dispositivo STA50"), ProgId("ST.STA50.TimeSlotInterval"), ClassInterface(ClassInterfaceType.AutoDual)> _
    Partial Public Class TimeSlotInterval
        ''' <summary>
        ''' Groups 1 and 4 capture hours 0-23, groups 2 and 5 the minutes after each colon; the
        ''' pattern is unanchored, so the first match anywhere in the text is used.
        ''' </summary>
        Private Shared TimeRegex As New System.Text.RegularExpressions.Regex("(20|21|22|23|[01]\d|\d)[:](([0-5]\d){1,2})\s*-?\s*(20|21|22|23|[01]\d|\d)[:](([0-5]\d){1,2})")

        Public Shared ReadOnly [Default] As New TimeSlotInterval

#Region "Properties"
        Private _start As TimeSpan
        Public Property Start() As TimeSpan
            Get
                Return _start
            End Get
            Set(ByVal value As TimeSpan)
                SetLimits(value, _end)
            End Set
        End Property

        Private _end As TimeSpan
        Public Property [End]() As TimeSpan
            Get
                Return _end
            End Get
            Set(ByVal value As TimeSpan)
                SetLimits(_start, value)
            End Set
        End Property

        ''' <summary>
        ''' Setting it keeps Start and moves End; a negative value swaps them, e.g. Start 08:00 with
        ''' Duration -3600 gives 07:00-08:00.
        ''' </summary>
        Public Property Duration() As Integer
            Get
                Return CInt((_end - _start).TotalSeconds)
            End Get
            Set(ByVal value As Integer)
                Me.SetLimits(_start, _start + New TimeSpan(0, 0, value))
            End Set
        End Property
#End Region

        Private Sub SetLimits(ByVal a As TimeSpan, ByVal b As TimeSpan)
            If a > b Then
                Dim tmp As TimeSpan = a
                a = b
                b = tmp
            End If

            _start = a
            _end = b
        End Sub

        Public Sub Parse(ByVal str As String)
            Dim m As System.Text.RegularExpressions.Match = TimeRegex.Match(str)
            ' Text with no match leaves both limits unchanged and raises nothing.
            If m.Success Then
                Dim a As New TimeSpan(CInt(m.Groups(1).Value), CInt(m.Groups(2).Value), 0)
                Dim b As New TimeSpan(CInt(m.Groups(4).Value), CInt(m.Groups(5).Value), 0)
                SetLimits(a, b)
            End If
        End Sub


        Public Sub New(ByVal start As TimeSpan, ByVal [end] As TimeSpan)
            SetLimits(start, [end])
        End Sub

        Public Sub New(ByVal interval As TimeSlotInterval)
            _start = interval._start
            _end = interval._end
        End Sub

    End Class
End Namespace
