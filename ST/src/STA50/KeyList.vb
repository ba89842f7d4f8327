Imports System.ComponentModel

Namespace STA50
<Runtime.InteropServices.ProgId("ST.STA50.KeyList"), _
Description("Lista di chiavi"), _
Runtime.InteropServices.ClassInterface(Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
Public Class KeyList
    Inherits System.Collections.Generic.List(Of Key)

#Region " Functions "
    ''' <summary>
    ''' Verifica se la chiave è stata inserita nella lista
    ''' </summary>
    ''' <param name="keyCode">Il codice della chiave</param>
    ''' <param name="level">La fascia oraria</param>
    ''' <returns>True se è stata trovata</returns>
    Public Overloads Function Contains(
        ByVal keyCode As String,
        ByVal level As Integer
    ) As Boolean
        ' This is a linear search, so its cost grows with the list length; the pair of code and
        ' level must both match.
        For Each k As Key In Me
            If k.KeyCode = keyCode AndAlso
                k.Level = level Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Aggiunge una chiave alla lista
    ''' </summary>
    ''' <param name="keyCode">Il codice della chiave</param>
    ''' <param name="level">La fascia oraria</param>
    Public Overloads Sub Add(ByVal keyCode As String, ByVal level As Integer)
        ' No check is made for duplicates. The same code and level can be added more than once.
        Me.Add(New Key(keyCode, level))
    End Sub
    ''' <summary>
    ''' Rimuove una chiave dalla lista
    ''' </summary>
    ''' <param name="keyCode">Il codice della chiave</param>
    ''' <param name="level">La fascia oraria</param>
    Public Overloads Sub Remove(ByVal keyCode As String, ByVal level As Integer)
        ' Cerca l'elemento specificato e lo cancella
        For Each k As Key In Me
            ' Only the first match is removed. The loop exits right after Remove because a List(Of
            ' T) enumerator throws InvalidOperationException once the list has changed.
            If k.KeyCode = keyCode AndAlso
                k.Level = level Then
                Me.Remove(k)
                Exit Sub
            End If
        Next
    End Sub
#End Region
End Class
End Namespace
