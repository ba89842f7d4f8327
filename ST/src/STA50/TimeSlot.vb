' A time slot pairs a day-of-week bit mask with a list of intervals, and Contains reports whether
' a given time on given days falls inside it. Every constructor copies each interval it is given
' into a new TimeSlotInterval, so the slot does not share interval objects with its caller or with
' TimeSlotInterval.Default. If building the list fails, the constructors reset to defaults and
' rethrow.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Namespace STA50
    <Description("Classe che rappresenta la fascia oraria di un dispositivo STA50"), ClassInterface(ClassInterfaceType.AutoDual), ProgId("ST.STA50.TimeSlot")> _
    Public Class TimeSlot


#Region " Properties "
        Private _intervals As New List(Of TimeSlotInterval)
        Public ReadOnly Property Intervals() As List(Of TimeSlotInterval)
            Get
                Return _intervals
            End Get
        End Property

        Private _dayMask As Enums.DayOfWeek
        Public Property DayMask() As Enums.DayOfWeek
            Get
                Return _dayMask
            End Get
            Set(ByVal value As Enums.DayOfWeek)
                _dayMask = value
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Defaults are one copy of TimeSlotInterval.Default, valid on ALL_WEEK; the list is
        ''' cleared first so it holds only that copy.
        ''' </summary>
        Protected Overridable Sub SetDefaults()
            _intervals.Clear()
            _intervals.Add(New TimeSlotInterval(TimeSlotInterval.Default))
            _dayMask = Enums.DayOfWeek.ALL_WEEK
        End Sub

        Public Sub New()
            SetDefaults()
        End Sub

        Public Sub New(ByVal dayMask As Enums.DayOfWeek, ByVal ParamArray intervals() As String)

            Try
                _intervals.Clear()

                ' Each string goes through the TimeSlotInterval string constructor; an exception
                ' there falls into the Catch below.
                For Each interval As String In intervals
                    _intervals.Add(New TimeSlotInterval(interval))
                Next

                _dayMask = dayMask
            Catch ex As Exception
                SetDefaults()
                Throw
            End Try
        End Sub

        Public Sub New(ByVal dayMask As Enums.DayOfWeek, ByVal interval As TimeSlotInterval)
            Try
                _intervals.Clear()
                _intervals.Add(New TimeSlotInterval(interval))
                _dayMask = dayMask
            Catch ex As Exception
                SetDefaults()
                Throw
            End Try
        End Sub

        Public Sub New(ByVal dayMask As Enums.DayOfWeek, ByVal intervals As IEnumerable(Of TimeSlotInterval))

            Try
                _intervals.Clear()
                For Each interval As TimeSlotInterval In intervals
                    _intervals.Add(New TimeSlotInterval(interval))
                Next
                _dayMask = dayMask
            Catch ex As Exception
                SetDefaults()
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' The day test is a bitwise And, so any shared day bit is enough. Intervals are half-open:
        ''' with 08:00-12:00, t = 08:00 matches but 12:00 does not. An empty interval list never
        ''' matches.
        ''' </summary>
        Public Function Contains(ByVal t As TimeSpan, ByVal dayMask As Enums.DayOfWeek) As Boolean
            If (Me.DayMask And dayMask) = 0 Then Return False

            For Each interval As TimeSlotInterval In _intervals
                If interval.Start <= t AndAlso t < interval.End Then
                    Return True
                End If
            Next
            Return False
        End Function
    End Class
End Namespace
