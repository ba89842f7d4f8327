' Key keeps a terminal key code at least 16 characters long, right-padding shorter codes with '0',
' plus an expiration date, and keys order by code through CompareTo. KeyList adds lookup and add
' by raw string, applying the same padding so a short string still matches its stored code.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Runtime.InteropServices
<ClassInterface(ClassInterfaceType.AutoDual), ProgId("MDA.Key"), Description("Classe che rappresenta un chiave della Meridiana")> _
Public Class Key
    Implements IComparable

    Private _keyCode As String
    ''' <summary>
    ''' Stays at Date's minimum value when no expiration is given.
    ''' </summary>
    Private _expirationDate As Date = Nothing

    Public Property KeyCode() As String
        Get
            Return _keyCode
        End Get
        Set(ByVal value As String)
            SetKeyCode(value)
        End Set
    End Property

    Public Property ExpirationDate() As Date
        Get
            Return Me._expirationDate
        End Get
        Set(ByVal value As Date)
            Me._expirationDate = value
        End Set
    End Property

    Private Sub SetKeyCode(ByVal key As String)
        ' Codes of 16 or more characters are kept whole, never cut; shorter ones are padded, so
        ' "1234" becomes "1234000000000000".
        If key?.Length >= 16 Then
            _keyCode = key
        Else
            _keyCode = key.PadRight(16, "0"c)
        End If
    End Sub

    Public Sub New()
        ' The empty code pads to sixteen '0' characters.
        Me.SetKeyCode("")
    End Sub
    Public Sub New(ByVal key As String)
        Me.SetKeyCode(key)
    End Sub
    Public Sub New(ByVal key As String, ByVal expirationDate As Date)
        Me._expirationDate = expirationDate
        Me.SetKeyCode(key)
    End Sub

    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        If TypeOf obj Is Key Then
            Return _keyCode.CompareTo(CType(obj, Key)._keyCode)
        Else
            ' Any argument that is not a Key, Nothing included, returns -2, so callers should look
            ' only at the sign.
            Return -2
        End If
    End Function
End Class


<ProgId("MDA.KeyList"), ClassInterface(ClassInterfaceType.AutoDual), System.ComponentModel.Description("Lista di chiavi")> Public Class KeyList
    Inherits System.Collections.Generic.List(Of Key)
    Public Overloads Function Contains(ByVal keyCode As String) As Boolean
        For Each k In Me
            ' The argument is padded the same way as the stored code, so "1234" matches a
            ' key created from "1234".
            If (keyCode IsNot Nothing AndAlso k.KeyCode = keyCode.PadRight(16, "0"c)) Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Overloads Sub Add(ByVal keyCode As String)
        ' Wrapping the string in a Key applies the same padding that Contains uses.
        Add(New Key(keyCode))
    End Sub
End Class
