' Holds one device record: a key, a timestamp, an operation code, a causal code and the device
' identifier. It is a plain data holder exposed to COM with a dual class interface. It has no
' validation or behaviour of its own.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

<ProgId("MDA.Record")> _
<Description("Classe che rappresenta un record dei dispositivi Meridiana")> _
<ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class Record

#Region "Proprietà"

    Private _key As String
    Public Property Key() As String
        Get
            Return _key
        End Get
        Set(ByVal value As String)
            _key = value
        End Set
    End Property

    Private _recordDate As Date
    Public Property RecordDate() As Date
        Get
            Return _recordDate
        End Get
        Set(ByVal value As Date)
            _recordDate = value
        End Set
    End Property

    Private _operation As Integer
    Public Property Operation() As Integer
        Get
            Return _operation
        End Get
        Set(ByVal value As Integer)
            _operation = value
        End Set
    End Property

    ''' <summary>
    ''' Causal starts at -1 through its field initializer. The constructor does not touch it, so
    ''' every new Record still begins with -1 here.
    ''' </summary>
    Private _causal As Integer = -1
    Public Property Causal() As Integer
        Get
            Return _causal
        End Get
        Set(ByVal value As Integer)
            _causal = value
        End Set
    End Property

    Private _deviceID As Integer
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
    ''' Operation and DeviceID start at -1 and Key at the empty string, so a record that was never
    ''' filled can be told apart from one carrying real values such as 0.
    ''' </summary>
    Public Sub New()
        _key = ""
        _operation = -1
        ' Assigning Nothing to a Date gives its default value, Date.MinValue, not a null
        ' reference.
        _recordDate = Nothing
        _deviceID = -1
    End Sub

End Class
