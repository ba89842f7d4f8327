Imports System.ComponentModel

Namespace STK50
''' <summary>
''' Const values are compiled into their callers, so changing FAMILY_CODE means rebuilding them.
''' </summary>
Public Module Consts
    ''' <summary>Il codice identificativo della famiglia</summary>
    <Description("Il codice identificativo della famiglia")> _
    Public Const FAMILY_CODE As Integer = 3
End Module
End Namespace
