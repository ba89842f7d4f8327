' A device key identified only by its code string, ordered by that string.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Namespace STC50
    <Description("Classe che rappresenta una chiave di un dispositivo STC50"), ClassInterface(ClassInterfaceType.AutoDual), ProgId("ST.STC50.Key")> _
    Public Class Key
        Implements IComparable

#Region " Properties "
        Private _keyCode As String
        Public Property KeyCode() As String
            Get
                Return _keyCode
            End Get
            Set(ByVal value As String)
                _keyCode = value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Without an argument the code is sixteen '0' characters.
        ''' </summary>
        Public Sub New()
            _keyCode = "0000000000000000"
        End Sub

        Public Sub New(ByVal keyCode As String)
            _keyCode = keyCode
        End Sub

        Public Sub New(ByVal keyCode As String, ByVal timeSlotID As Integer)
            _keyCode = keyCode
        End Sub

        ''' <summary>
        ''' Keys compare by String.CompareTo on their codes, which is culture-sensitive; anything
        ''' that is not a Key, Nothing included, gives -2, and a Key whose code is Nothing throws
        ''' when compared.
        ''' </summary>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            If TypeOf obj Is Key Then
                Return _keyCode.CompareTo(DirectCast(obj, Key)._keyCode)
            Else
                Return -2
            End If
        End Function
    End Class
End Namespace
