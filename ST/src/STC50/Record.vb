' Plain data holder for one STC record: a Key string, a RecordDate, and Operation, Causal and
' DeviceID integers. Nothing is validated; the initial values stay until a caller sets them.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Namespace STC50
    <Description("Classe che rappresenta un record dei dispositivi STC"), ProgId("ST.STC50.Record"), ClassInterface(ClassInterfaceType.AutoDual)> _
    Public Class Record

#Region "Proprieties"
        Private _key As String = ""
        Public Property Key() As String
            Get
                Return _key
            End Get
            Set(ByVal value As String)
                _key = value
            End Set
        End Property

        Private _recordDate As Date = Date.MinValue
        Public Property RecordDate() As Date
            Get
                Return _recordDate
            End Get
            Set(ByVal value As Date)
                _recordDate = value
            End Set
        End Property

        ''' <summary>
        ''' Operation, Causal and DeviceID all start at -1 and RecordDate at Date.MinValue, the
        ''' values read back until assigned.
        ''' </summary>
        Private _operation As Integer = -1
        Public Property Operation() As Integer
            Get
                Return _operation
            End Get
            Set(ByVal value As Integer)
                _operation = value
            End Set
        End Property

        Private _causal As Integer = -1
        Public Property Causal() As Integer
            Get
                Return _causal
            End Get
            Set(ByVal value As Integer)
                _causal = value
            End Set
        End Property

        Private _deviceID As Integer = -1
        Public Property DeviceID() As Integer
            Get
                Return _deviceID
            End Get
            Set(ByVal value As Integer)
                _deviceID = value
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Public parameterless constructor for COM creation through the ProgId; all fields keep
        ''' their initializer values.
        ''' </summary>
        Public Sub New()

        End Sub

    End Class
End Namespace
