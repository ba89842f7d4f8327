' Holds one siren setting for the terminal: a day mask of the days it applies to and the time,
' with AlarmList as a COM-visible list of them.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Runtime.InteropServices
<ClassInterface(ClassInterfaceType.AutoDual), ProgId("MDA.Alarm"), Description("Classe che rappresenta un'orario sirena della Meridiana v4.3 o superiore")> _
Public Class Alarm
    Private _alarmMask As Enums.AlarmMask
    Private _time As Date

    Public Property DayMask() As Enums.AlarmMask
        Get
            Return _alarmMask
        End Get
        Set(ByVal value As Enums.AlarmMask)
            _alarmMask = value
        End Set
    End Property

    Public Property AlarmTime() As Date
        Get
            Return _time
        End Get
        Set(ByVal value As Date)
            _time = value
        End Set
    End Property

    Public Sub New()
        ' The default mask is the five weekdays, Monday to Friday.
        _alarmMask = Enums.AlarmMask.FRIDAY Or Enums.AlarmMask.THURSDAY Or Enums.AlarmMask.WEDNESDAY Or Enums.AlarmMask.TUESDAY Or Enums.AlarmMask.MONDAY
        _time = Nothing
        ' Nothing gives the minimum Date (midnight, year 1), so the default is 08:00 on that date.
        _time = _time.AddHours(8)
    End Sub
    Public Sub New(ByVal mask As Enums.AlarmMask, ByVal time As Date)
        _alarmMask = mask
        _time = time
    End Sub
    Public Sub New(ByVal mask As Integer, ByVal time As String)
        ' The cast does no range check, so any integer becomes the mask, including bit
        ' combinations the enum does not define.
        _alarmMask = CType(mask, Enums.AlarmMask)
        ' Date.Parse follows the current culture and throws FormatException on text it cannot
        ' read.
        _time = Date.Parse(time)
    End Sub

End Class

<ClassInterface(ClassInterfaceType.AutoDual), ProgId("MDA.AlarmList"), Description("Lista di orari sirena")> _
Public Class AlarmList
    Inherits List(Of Alarm)
End Class
