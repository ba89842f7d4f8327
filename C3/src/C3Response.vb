''' <summary>
''' Response types that request Send methods return, each passing the device address to the base
''' response. Each subclass adds one payload: a failure message, an integer, a parameter collection,
''' a success flag, a date, a version string, a security-settings dataset or a list of records.
''' Constructors that take only an address leave the payload at its type default, so callers must
''' know which constructor built the object before reading its value. Empty is one shared instance
''' with address 0, and every caller that reads it gets the same object. DateTimeResponse and
''' ParamCollectionResponse expose settable payloads. All the others are fixed once constructed.
''' Records returns a fresh array copy on each read. It still reflects later edits to the list
''' passed to its constructor, because that list is kept by reference and not copied.
''' </summary>
Public Class C3Response
    Inherits Obraria.HAL.Response

    Public Shared ReadOnly Empty As C3Response = New C3Response(0)

    Public Sub New(ByVal address As Integer)
        MyBase.New(address)
    End Sub

End Class


''' <summary>
''' A failure reported by the device or by the driver's own checks (code 0), with its text.
''' </summary>
Public Class DeviceExceptionResponse
    Inherits C3Response

    Private ReadOnly _message As String

    Public ReadOnly Property Message() As String
        Get
            Return _message
        End Get
    End Property

    Public Sub New(ByVal address As Integer, ByVal code As Integer, ByVal message As String)
        MyBase.New(address)
        _message = message
    End Sub

End Class


Public Class IntResponse
    Inherits C3Response

    Private ReadOnly _value As Integer

    Public ReadOnly Property Value() As Integer
        Get
            Return _value
        End Get
    End Property

    Public Sub New(ByVal address As Integer)
        MyBase.New(address)
    End Sub
    Public Sub New(ByVal address As Integer, ByVal value As Integer)
        MyBase.new(address)
        _value = value
    End Sub

End Class


Public Class ParamCollectionResponse
    Inherits C3Response

    Public Property Collection As ParamCollection
    Public Sub New(ByVal address As Integer)
        MyBase.New(address)
    End Sub
    Public Sub New(ByVal address As Integer, value As ParamCollection)
        MyBase.New(address)
        Collection = value
    End Sub

End Class

Public Class BoolResponse
    Inherits C3Response

    Private _success As Boolean

    Public ReadOnly Property Success() As Boolean
        Get
            Return _success
        End Get
    End Property

    Public Sub New(ByVal address As Integer)
        MyBase.New(address)
    End Sub
    Public Sub New(ByVal address As Integer, ByVal value As Boolean)
        MyBase.new(address)
        _success = value
    End Sub

End Class


Public Class DateTimeResponse
    Inherits C3Response

    Private _value As DateTime

    Public Property DateValue() As DateTime
        Get
            Return _value
        End Get
        Set(ByVal value As DateTime)
            _value = value
        End Set
    End Property

    Public Sub New(ByVal address As Integer)
        MyBase.New(address)
    End Sub
    Public Sub New(ByVal address As Integer, ByVal value As DateTime)
        MyBase.New(address)
        _value = value
    End Sub

End Class

Public Class GetVersionResponse
    Inherits C3Response
    Private _version As String
    Public ReadOnly Property Version() As String
        Get
            Return _version
        End Get
    End Property

    Public Sub New(ByVal address As Integer)
        MyBase.New(address)
    End Sub
    Public Sub New(ByVal address As Integer, ByVal ver As String)
        MyBase.New(address)
        _version = ver
    End Sub

End Class

Public Class GetSecuritySettingsResponse
    Inherits C3Response

    Private ReadOnly _dataset As SecuritySettingsSchema


    Public ReadOnly Property Dataset() As SecuritySettingsSchema
        Get
            Return _dataset
        End Get
    End Property

    Public Sub New(ByVal address As Integer, ByVal dataset As SecuritySettingsSchema)
        MyBase.New(address)
        Me._dataset = dataset
    End Sub

End Class


Public Class GetRecordsResponse
    Inherits C3Response

    Private ReadOnly _records As List(Of Record)

    Public ReadOnly Property Records() As Record()
        Get
            Return _records.ToArray()
        End Get
    End Property

    Public Sub New(ByVal address As Integer, ByVal records As List(Of Record))
        MyBase.New(address)
        _records = records
    End Sub

End Class
