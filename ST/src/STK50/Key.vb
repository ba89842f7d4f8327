' Represents a key by its code string. Keys are ordered by that code through IComparable, so
' sorting a list of keys orders them by code.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Namespace STK50
#Region " Classe chiave "

    ''' <summary> Classe che rappresenta una chiave STK50</summary>
    <ProgId("ST.STK50.Key")> _
    <System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
    <Description("Classe che rappresenta una chiave di un dispositivo STK50")> _
    Public Class Key : Implements IComparable

        Private _keyCode As String

        ''' <summary>Codice chiave</summary>
        Public Property KeyCode() As String
            Get
                Return _keyCode
            End Get
            Set(ByVal Value As String)
                _keyCode = Value
            End Set
        End Property

        Public Sub New()
            ' The default code is sixteen "0" characters.
            _keyCode = "0000000000000000"
        End Sub

        Public Sub New(ByVal keyCode As String)
            _keyCode = keyCode
        End Sub

        Public Sub New(ByVal keyCode As String, ByVal timeSlotID As Integer)
            _keyCode = keyCode
        End Sub

        Public Overloads Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            If TypeOf obj Is Key Then
                Return _keyCode.CompareTo(DirectCast(obj, Key)._keyCode)
            End If
            ' Anything that is not a Key, including Nothing, compares as -2 instead of raising an
            ' error. Two keys compare by their codes with String.CompareTo.
            Return -2
        End Function

    End Class

#End Region
End Namespace
