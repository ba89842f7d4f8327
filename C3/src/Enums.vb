' Defines the device's table and parameter names and converts between enum members and the strings
' the native library exchanges. Conversion to text uses a DescriptionAttribute on the member when
' there is one, and otherwise the member name. Conversion back tries the exact member name first,
' then each member's description. Marker attributes on Parameters members let callers tell which
' ones are read-only.
Imports System.ComponentModel
Imports System.Reflection

Public Module Enums

    ''' <summary>
    ''' Marks a Parameters member as read-only; IsReadOnlyParameter finds it by reflection.
    ''' </summary>
    Public Class ReadOnlyParamAttribute
        Inherits Attribute
        Public Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' Marks a Parameters member as write-only, as on Reboot and DateTime.
    ''' </summary>
    Public Class WriteOnlyParamAttribute
        Inherits Attribute
        Public Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' Member names double as the native table names, since none carries a description.
    ''' </summary>
    Public Enum TableNames

        user
        userauthorize
        holiday
        timezone
        transaction
        firstcard
        multimcard
        inoutfun
        templatev10

    End Enum

    ''' <summary>
    ''' Member names are sent as the device's parameter names, so renaming or respelling one changes
    ''' the text exchanged with the device.
    ''' </summary>
    Public Enum Parameters

        <ReadOnlyParamAttribute()> _
        LockCount
        <ReadOnlyParamAttribute()> _
        ReaderCount
        <ReadOnlyParamAttribute()> _
        AuxInCount
        <ReadOnlyParamAttribute()> _
        AuxOutCount
        ComPwd
        <ReadOnlyParamAttribute()> _
        FirmVer
        IPAddress
        GATEIPAddress
        NetMask
        AntiPassback
        InterLock
        Door1ForcePassWord
        Door2ForcePassWord
        Door3ForcePassWord
        Door4ForcePassWord
        Door1SupperPassWord
        Door2SupperPassWord
        Door3SupperPassWord
        Door4SupperPassWord
        Door1CloseAndLock
        Door2CloseAndLock
        Door3CloseAndLock
        Door4CloseAndLock
        Door1SensorType
        Door2SensorType
        Door3SensorType
        Door4SensorType
        Door1Drivertime
        Door2Drivertime
        Door3Drivertime
        Door4Drivertime
        Door1Detectortime
        Door2Detectortime
        Door3Detectortime
        Door4Detectortime
        Door1VerifyType
        Door2VerifyType
        Door3VerifyType
        Door4VerifyType
        Door1MultiCardOpenDoor
        Door2MultiCardOpenDoor
        Door3MultiCardOpenDoor
        Door4MultiCardOpenDoor
        Door1FirstCardOpenDoor
        Door2FirstCardOpenDoor
        Door3FirstCardOpenDoor
        Door4FirstCardOpenDoor
        Door1ValidTZ
        Door2ValidTZ
        Door3ValidTZ
        Door4ValidTZ
        Door1KeepOpenTimeZone
        Door2KeepOpenTimeZone
        Door3KeepOpenTimeZone
        Door4KeepOpenTimeZone
        Door1Intertime
        Door2Intertime
        Door3Intertime
        Door4Intertime
        Door1ReaderType
        Door2ReaderType
        Door3ReaderType
        Door4ReaderType
        WatchDog
        Door4ToDoor2
        <ReadOnlyParamAttribute()> _
        Door1CancelKeepOpenDay
        <ReadOnlyParamAttribute()> _
        Door2CancelKeepOpenDay
        <ReadOnlyParamAttribute()> _
        Door3CancelKeepOpenDay
        <ReadOnlyParamAttribute()> _
        Door4CancelKeepOpenDay
        BackupTime
        <WriteOnlyParamAttribute()> _
        Reboot
        <WriteOnlyParamAttribute()> _
        DateTime
        InBIOTowWay
    End Enum

    Public Function ParameterName(p As Parameters) As String

        Return EnumGetDescription(GetType(Parameters), p)

    End Function

    Public Function TableName(t As TableNames) As String

        Return EnumGetDescription(GetType(TableNames), t)

    End Function

    ''' <summary>
    ''' An unmatched name makes EnumGetValue return Nothing, which CType turns into the zero member,
    ''' LockCount, so a bad name looks like a real LockCount.
    ''' </summary>
    Public Function ParameterValue(name As String) As Parameters

        Return CType(EnumGetValue(GetType(Parameters), name), Parameters)

    End Function

    ''' <summary>
    ''' Reports True when the member's field carries ReadOnlyParamAttribute, where a nonzero
    ''' attribute count converts to True. The value must be a defined member, because an undefined
    ''' one has no name and the field lookup then fails.
    ''' </summary>
    Public Function IsReadOnlyParameter(p As Parameters) As Boolean

        Dim name As String
        Dim info As FieldInfo
        Dim attributes() As Object

        name = [Enum].GetName(GetType(Parameters), p)
        info = GetType(Parameters).GetField(name, BindingFlags.Public Or BindingFlags.Static)
        attributes = info.GetCustomAttributes(GetType(ReadOnlyParamAttribute), False)
        If attributes.Length Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Shared by ParameterName and TableName: starts from the member name and replaces it with the
    ''' first DescriptionAttribute text when one is present.
    ''' </summary>
    Private Function EnumGetDescription(enumType As Type, value As Object) As String

        Dim desc As String
        Dim field As FieldInfo
        Dim attributes() As Object

        desc = [Enum].GetName(enumType, value)
        field = enumType.GetField(desc, BindingFlags.Public Or BindingFlags.Static)
        attributes = field.GetCustomAttributes(GetType(DescriptionAttribute), False)
        If attributes.Length Then '?? c'e' solo gli elementi di indice 0
            desc = CType(attributes(0), DescriptionAttribute).Description
        End If

        Return desc

    End Function

    ''' <summary>
    ''' Checks names before descriptions, so a description equal to another member's name never
    ''' wins.
    ''' </summary>
    Private Function EnumGetValue(enumType As Type, name As String) As Object

        Dim val As Object
        Dim valName As String
        Dim vals As Array = [Enum].GetValues(enumType)
        Dim names As New Specialized.StringCollection
        Dim res As Boolean

        ' Contains compares exactly, so case must match.
        names.AddRange([Enum].GetNames(enumType))
        res = names.Contains(name)

        If res Then
            Return [Enum].Parse(enumType, name)
        Else
            ' The first member, in ascending value order, whose description matches is returned.
            For Each val In vals
                valName = EnumGetDescription(enumType, val)
                res = (name = valName)
                If res Then Return val
            Next
            Return Nothing
        End If

    End Function

End Module
