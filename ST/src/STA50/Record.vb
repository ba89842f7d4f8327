Imports System.ComponentModel
Namespace STA50
''' <summary>
''' Holds one record from ST devices: a key, a timestamp, operation and causal codes, and a device
''' ID, each a read/write property over a private field. The ProgId and AutoDual class interface let
''' COM clients create it and call its members. The setters do no checks, so each constructor
''' sentinel stays until a caller assigns that property.
''' </summary>
<Description("Classe che rappresenta un record dei dispositivi ST"), _
Runtime.InteropServices.ProgId("ST.STA50.Record"), _
Runtime.InteropServices.ClassInterface(Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
Public Class Record
    Private _key As String
    Private _recordDate As DateTime
    Private _operation As Integer
    Private _causal As Integer
    Private _deviceID As Integer
    ''' <summary>
    ''' Any string is accepted, including Nothing, so Key can hold Nothing after construction.
    ''' </summary>
    Public Property Key() As String
        Get
            Return Me._key
        End Get
        Set(ByVal value As String)
            Me._key = value
        End Set
    End Property
    Public Property RecordDate() As DateTime
        Get
            Return Me._recordDate
        End Get
        Set(ByVal value As DateTime)
            Me._recordDate = value
        End Set
    End Property
    Public Property Operation() As Integer
        Get
            Return Me._operation
        End Get
        Set(ByVal value As Integer)
            Me._operation = value
        End Set
    End Property
    Public Property Causal() As Integer
        Get
            Return Me._causal
        End Get
        Set(ByVal value As Integer)
            Me._causal = value
        End Set
    End Property
    Public Property DeviceID() As Integer
        Get
            Return Me._deviceID
        End Get
        Set(ByVal value As Integer)
            Me._deviceID = value
        End Set
    End Property

    ''' <summary>
    ''' The values -1, an empty string and Date.MinValue mark fields that have not been filled in
    ''' yet. Zero is not used for this because it can be a real value.
    ''' </summary>
    Public Sub New()
        Me._causal = -1
        ' Without this, _key would start as Nothing, so an unfilled key reads as an empty string.
        Me._key = ""
        Me._operation = -1
        ' A DateTime field already defaults to Date.MinValue.
        Me._recordDate = Date.MinValue
        Me._deviceID = -1
    End Sub
End Class
End Namespace
