' A list of keys that can also be searched and extended by raw code string.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Namespace STC50
    <Description("Lista di chiavi"), ProgId("ST.STC50.KeyList"), ClassInterface(ClassInterfaceType.AutoDual)> _
    Public Class KeyList
        Inherits List(Of Key)

        ''' <summary>
        ''' Linear scan returning on the first key whose code equals the argument; an empty list
        ''' returns False.
        ''' </summary>
        Public Function Contains(ByVal keyCode As String) As Boolean
            For Each k As Key In Me
                If k.KeyCode = keyCode Then
                    Return True
                End If
            Next
            Return False
        End Function

        Public Overloads Sub Add(ByVal keyCode As String)
            Me.Add(New Key(keyCode))
        End Sub
    End Class
End Namespace
