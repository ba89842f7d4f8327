''' <summary>
''' Responses that ZKTARequest.Send returns, each carrying the request address through the base
''' constructor and one read-only value fixed at construction. A request succeeds with the type
''' named by its ResponseType. An SDK failure instead comes back as a DeviceExceptionResponse from
''' LastError, so a caller checks the runtime type before reading a value. GetStatusRequest returns
''' the shared Empty instead when its SDK call fails.
''' </summary>
Public Class ZKTAResponse
    Inherits Obraria.HAL.Response

    ''' <summary>
    ''' A single shared instance with address 0, returned when a command fails without a device
    ''' error to report.
    ''' </summary>
    Public Shared ReadOnly Empty As ZKTAResponse = New ZKTAResponse(0)

    Public Sub New(ByVal address As Integer)
        MyBase.New(address)
    End Sub

End Class


''' <summary>
''' GetStatusRequest fills Value with the status register it read.
''' </summary>
Public Class IntResponse
    Inherits ZKTAResponse

    Private ReadOnly _value As Integer

    Public ReadOnly Property Value() As Integer
        Get
            Return _value
        End Get
    End Property

    Public Sub New(ByVal address As Integer, ByVal value As Integer)
        MyBase.New(address)
        _value = value
    End Sub

End Class


''' <summary>
''' The requests shown build it only with True; a failure arrives as a DeviceExceptionResponse
''' instead.
''' </summary>
Public Class BoolResponse
    Inherits ZKTAResponse

    Private ReadOnly _success As Boolean

    Public ReadOnly Property Success() As Boolean
        Get
            Return _success
        End Get
    End Property

    Public Sub New(ByVal address As Integer, ByVal value As Boolean)
        MyBase.New(address)
        _success = value
    End Sub

End Class


Public Class GetVersionResponse
    Inherits ZKTAResponse

    Private ReadOnly _version As String

    Public ReadOnly Property Version() As String
        Get
            Return _version
        End Get
    End Property

    Public Sub New(ByVal address As Integer, ByVal ver As String)
        MyBase.New(address)
        _version = ver
    End Sub

End Class


Public Class GetErrorsResponse
    Inherits ZKTAResponse

    ''' <summary>
    ''' The raw SDK code cast to DeviceErrors, so a code with no named member still keeps its
    ''' number.
    ''' </summary>
    Private ReadOnly _errors As DeviceErrors

    Public ReadOnly Property Errors() As DeviceErrors
        Get
            Return _errors
        End Get
    End Property

    Public Sub New(ByVal address As Integer, ByVal errors As DeviceErrors)
        MyBase.New(address)
        _errors = errors
    End Sub

End Class


Public Class GetRecordsResponse
    Inherits ZKTAResponse

    Private ReadOnly _records As List(Of Record)

    Public ReadOnly Property Records() As Record()
        Get
            ' ToArray gives a new array on each read, but the Record objects in it are shared with
            ' the list, so edits to them persist.
            Return _records.ToArray()
        End Get
    End Property

    Public Sub New(ByVal address As Integer, ByVal records As List(Of Record))
        MyBase.New(address)
        _records = records
    End Sub

End Class


Public Class GetSecuritySettingsResponse
    Inherits ZKTAResponse

    Private ReadOnly _dataset As SecuritySettingsSchema

    Public ReadOnly Property Dataset() As SecuritySettingsSchema
        Get
            ' The dataset itself, not a copy: its row states are what SetSecuritySettingsRequest
            ' reads to choose what to send.
            Return _dataset
        End Get
    End Property

    Public Sub New(ByVal address As Integer, ByVal dataset As SecuritySettingsSchema)
        MyBase.New(address)
        _dataset = dataset
    End Sub

End Class


''' <summary>
''' A failure reported by the SDK: its last error code and the code's description.
''' </summary>
Public Class DeviceExceptionResponse
    Inherits ZKTAResponse

    Private ReadOnly _errorCode As Integer
    Private ReadOnly _message As String

    Public ReadOnly Property ErrorCode() As Integer
        Get
            Return _errorCode
        End Get
    End Property

    Public ReadOnly Property Message() As String
        Get
            Return _message
        End Get
    End Property

    ''' <summary>
    ''' A new Exception carrying Message, for the callers that throw it.
    ''' </summary>
    Public ReadOnly Property Exception() As Exception
        Get
            ' Each read gives a distinct Exception object.
            Return New Exception(_message)
        End Get
    End Property

    Public Sub New(ByVal address As Integer, ByVal errorCode As Integer, ByVal message As String)
        MyBase.New(address)
        ' Kept as the raw Integer; GetRecordsRequest and GetSecuritySettingsRequest compare it
        ' with DeviceErrors.ERR_NO_DATA.
        _errorCode = errorCode
        _message = message
    End Sub

End Class
