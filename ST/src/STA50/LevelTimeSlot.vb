' Extends TimeSlot with an integer level. Each constructor forwards the day mask and intervals to
' the matching base constructor, then stores the level, so a level time slot is built exactly like
' a plain one.
Imports System.ComponentModel

Namespace STA50
<Description("Classe che rappresenta la fascia oraria di livello di un dispositivo STA50"), _
Runtime.InteropServices.ProgId("ST.STA50.LevelTimeSlot"), _
Runtime.InteropServices.ClassInterface(Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
Public Class LevelTimeSlot
    Inherits TimeSlot

#Region " Properties "
    Private _level As Integer
    Public Property Level As Integer
        Get
            Return Me._level
        End Get
        Set(ByVal value As Integer)
            Me._level = value
        End Set
    End Property
#End Region

    ''' <inheritdoc />
    Protected Overrides Sub SetDefaults()
        MyBase.SetDefaults()
        ' Resets the level to 0 after the base defaults, so a reset slot clears both the base
        ' values and the level.
        Me._level = 0
    End Sub

#Region " Costruttori "
    ''' <inheritdoc />
    Public Sub New()
        MyBase.New()
        Me._level = 0
    End Sub
    ''' <inheritdoc />
    Public Sub New(ByVal dayMask As Enums.DayOfWeek, ByVal level As Integer, ByVal ParamArray intervals As String())
        MyBase.New(dayMask, intervals)
        ' Unlike Key.Level, which allows only 0 to 8, this level has no range check here or in its
        ' setter.
        Me._level = level
    End Sub
    ''' <inheritdoc />
    Public Sub New(ByVal dayMask As Enums.DayOfWeek, ByVal level As Integer, ByVal interval As TimeSlotInterval)
        MyBase.New(dayMask, interval)
        Me._level = level
    End Sub
    ''' <inheritdoc />
    Public Sub New(ByVal dayMask As Enums.DayOfWeek, ByVal level As Integer, ByVal intervals As IEnumerable(Of TimeSlotInterval))
        MyBase.New(dayMask, intervals)
        Me._level = level
    End Sub
#End Region
End Class
End Namespace
