' Declares the STC50 family identifier as a public constant.
Imports System.ComponentModel

Namespace STC50
    Public Module Consts
        <Description("Il codice identificativo della famiglia")>
        Public Const FAMILY_CODE As Integer = 5
    End Module
End Namespace
