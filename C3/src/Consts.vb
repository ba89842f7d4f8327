' Shares the integer family code, 8, across the project.
Imports System.ComponentModel

Public Module Consts

    <Description("Il codice identificativo della famiglia")> Public Const FamilyCode As Integer = 8

End Module
