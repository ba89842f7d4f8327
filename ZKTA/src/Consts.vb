Imports System.ComponentModel

Public Module Consts

    ''' <summary>
    ''' Used by the DeviceFamily attribute on ZKTABase for every device class here.
    ''' </summary>
    <Description("Il codice identificativo della famiglia")> _
    Public Const FamilyCode As Integer = 7

    ''' <summary>
    ''' The time zones a terminal holds, numbered from 1.
    ''' </summary>
    Public Const TimeZoneCount As Integer = 50

End Module
