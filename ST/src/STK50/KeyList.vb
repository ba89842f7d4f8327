' A List of Key with lookup and add by code string.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Namespace STK50
#Region " Lista chiavi lettura "

    <ProgId("ST.STK50.KeyList")> _
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
    <Description("Lista di chiavi")> _
    Public Class KeyList : Inherits List(Of Key)

        ''' <summary>
        ''' A linear scan over every key. Duplicates are allowed, so True means at least one match.
        ''' </summary>
        Public Function Contains(ByVal keyCode As String) As Boolean
            For Each item As Key In Me
                If item.KeyCode = keyCode Then Return True
            Next
            Return False
        End Function

        Public Overloads Sub Add(ByVal keyCode As String)
            Add(New Key(keyCode))
        End Sub

    End Class

#End Region
End Namespace
