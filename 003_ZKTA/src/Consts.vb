Imports System.ComponentModel

Public Module Consts

    ''' <summary>
    ''' Used by the DeviceFamily attribute on ZKTABase for every device class here.
    ''' </summary>
    <Description("Il codice identificativo della famiglia")> _
    Public Const FamilyCode As Integer = 7

End Module
