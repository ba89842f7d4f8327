''' <summary>
''' Defines custom attributes that attach fixed metadata to declarations: a family name with a
''' numeric code, and a short description, for classes, plus a data-free marker for methods. Each
''' keeps its constructor arguments in private fields behind read-only properties, so values are set
''' only where applied. None may repeat on one target or pass to derived classes.
''' </summary>
<AttributeUsage(AttributeTargets.Class, Inherited:=False, AllowMultiple:=False)> _
Public Class DeviceFamilyAttribute
    Inherits Attribute
    Private _familyName As String
    Private _familyCode As Integer

    Public ReadOnly Property FamilyName() As String
        Get
            Return _familyName
        End Get
    End Property

    Public ReadOnly Property FamilyCode() As Integer
        Get
            Return _familyCode
        End Get
    End Property

    ''' <summary>
    ''' Stores both arguments unchecked, so a Nothing name or any integer code is kept as given.
    ''' </summary>
    Public Sub New(ByVal familyName As String, ByVal familyCode As Integer)
        _familyName = familyName
        _familyCode = familyCode
    End Sub
End Class

<AttributeUsage(AttributeTargets.Class, Inherited:=False, AllowMultiple:=False)> _
Public Class ShortDescriptionAttribute
    Inherits Attribute
    Private _shortDescription As String

    Public ReadOnly Property ShortDescription() As String
        Get
            Return _shortDescription
        End Get
    End Property

    Public Sub New(ByVal shortDescription As String)
        _shortDescription = shortDescription
    End Sub
End Class

''' <summary>
''' Carries no data, so only its presence on a method matters.
''' </summary>
<AttributeUsage(AttributeTargets.Method, Inherited:=False, AllowMultiple:=False)> _
Public Class DeviceCommandAttribute
    Inherits Attribute

    Public Sub New()
    End Sub
End Class
