' Represents one key as a code string paired with a time-slot level. It orders keys for sorting by
' code first, then by level.
Imports System.ComponentModel

Namespace STA50
<Description("Classe che rappresenta una chiave di un dispositivo STA50"), _
Runtime.InteropServices.ProgId("ST.STA50.Key"), _
Runtime.InteropServices.ClassInterface(Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
Public Class Key
    Implements IComparable

    Public Sub New()
        Me._keyCode = "0000000000000000"
        Me._level = 0
    End Sub
    Public Sub New(ByVal keyCode As String, ByVal level As Integer)
        Me._keyCode = keyCode
        Me._level = level
    End Sub
    Private _keyCode As String
    Private _level As Integer
    Public Property KeyCode As String
        Get
            Return Me._keyCode
        End Get
        Set(ByVal value As String)
            Me._keyCode = value
        End Set
    End Property
    Public Property Level As Integer
        Get
            Return Me._level
        End Get
        Set(ByVal value As Integer)
            ' Only 0 to 8 are accepted: 0 means no time slot and 1 to 8 pick one. Any other value
            ' throws IndexOutOfRangeException and keeps the previous level.
            If (value >= 0 AndAlso value <= 8) Then
                Me._level = value
            Else
                Throw New IndexOutOfRangeException("L'ID della fascia oraria deve essere un numero compreso tra 1 è 8, oppure 0 per indicare che non la si vuole usare")
            End If
        End Set
    End Property

    ' Standard comparison function
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        If TypeOf obj Is Key Then
            ' Codes compare with the culture-sensitive String.CompareTo, and equal codes fall back
            ' to level. A non-Key argument, including Nothing, returns -2.
            Dim c As Integer = _keyCode.CompareTo(DirectCast(obj, Key)._keyCode)
            If c = 0 Then Return _level.CompareTo(DirectCast(obj, Key)._level)
            Return c
        End If
        Return -2
    End Function
End Class
End Namespace
