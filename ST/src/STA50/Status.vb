' Plain data holder for the state of an STA50 device: whether it is open, when the last access
' happened and with which key. It has no logic; values are whatever callers assign.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Namespace STA50
    <Description("Classe che rappresenta lo stato di un dispositivo STA50"), ClassInterface(ClassInterfaceType.AutoDual), ProgId("ST.STA50.Status")> _
    Public Class Status

#Region "Properties"
        Private _isOpen As Boolean = False
        Public Property IsOpen() As Boolean
            Get
                Return _isOpen
            End Get
            Set(ByVal value As Boolean)
                _isOpen = value
            End Set
        End Property

        ''' <summary>
        ''' Date.MinValue is the value reported until something assigns an access time.
        ''' </summary>
        Private _lastAccessTime As Date = Date.MinValue
        Public Property LastAccessTime() As Date
            Get
                Return _lastAccessTime
            End Get
            Set(ByVal value As Date)
                _lastAccessTime = value
            End Set
        End Property

        Private _lastAccessKey As String = ""
        Public Property LastAccessKey() As String
            Get
                Return _lastAccessKey
            End Get
            Set(ByVal value As String)
                _lastAccessKey = value
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Public parameterless constructor so COM clients can create it through its ProgId; fields
        ''' keep their initializer values.
        ''' </summary>
        Public Sub New()

        End Sub

    End Class
End Namespace
