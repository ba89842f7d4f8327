Imports System.ComponentModel

Namespace STA50
''' <summary>
''' Classe contenitore che definisce delle costanti
''' </summary>
Public Module Consts
    ''' <summary>
    ''' Il codice identificativo della famiglia
    ''' </summary>
    <Description("Il codice identificativo della famiglia")> _
    Public Const FAMILY_CODE As Integer = 4
End Module
End Namespace
