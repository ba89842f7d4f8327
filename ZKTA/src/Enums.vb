' Turns terminal result codes into readable descriptions and declares the enums the terminal
' classes share. DecodeErrors returns the DescriptionAttribute text of an exact code through
' EnumGetDescription. Any other value is split by bitwise tests against each code, giving one
' description line per match.
Imports System.Text
Imports System.ComponentModel
Imports System.Reflection

Public Module Enums

    ''' <summary>
    ''' Reads the DescriptionAttribute on the enum field named after value, falling back to the bare
    ''' name. The value must be a defined member: for any other value Enum.GetName returns Nothing
    ''' and GetField then throws ArgumentNullException.
    ''' </summary>
    Private Function EnumGetDescription(ByVal enumType As System.Type, ByVal value As Object) As String
        Dim ns As Array = [Enum].GetValues(enumType)
        Dim name As String = [Enum].GetName(enumType, value)
        Dim fi As FieldInfo = enumType.GetField(name, (BindingFlags.Static Or BindingFlags.Public))
        Dim res As String = name
        Dim objs() As Object = fi.GetCustomAttributes(GetType(DescriptionAttribute), False)
        If (objs.Length > 0) Then
            res = CType(objs(0), DescriptionAttribute).Description
        End If
        Return res
    End Function

    Public Function DecodeErrors(ByVal err As DeviceErrors) As String

        Select Case err
            ' ERROR_DATA_LENGTH is listed here, so it is described without the bit tests.
            Case DeviceErrors.ERR_INVALID_PARAM, _
                 DeviceErrors.ERR_NO_DATA, _
                 DeviceErrors.ERROR_IO, _
                 DeviceErrors.ERROR_NO_SPACE, _
                 DeviceErrors.ERROR_NOT_INIT, _
                 DeviceErrors.ERROR_DATA_LENGTH, _
                 DeviceErrors.ERROR_SIZE, _
                 DeviceErrors.ERROR_UNSUPPORT, _
                 DeviceErrors.SUCCESSED
                Return EnumGetDescription(GetType(DeviceErrors), err)
        End Select

        Dim builder As New StringBuilder

        ' Negative codes act as wide masks. For an undefined 5: 5 And 4 = 4, 5 And -2 = 4, 5 And
        ' -1 = 5, and so on, so seven of these tests match. Any nonzero input matches
        ' ERROR_NOT_INIT, since -1 has every bit set.
        If (err And DeviceErrors.ERR_INVALID_PARAM) <> 0 Then
            builder.AppendLine(EnumGetDescription(GetType(DeviceErrors), DeviceErrors.ERR_INVALID_PARAM))
        End If

        If (err And DeviceErrors.ERR_NO_DATA) <> 0 Then
            builder.AppendLine(EnumGetDescription(GetType(DeviceErrors), DeviceErrors.ERR_NO_DATA))
        End If

        If (err And DeviceErrors.ERROR_IO) <> 0 Then
            builder.AppendLine(EnumGetDescription(GetType(DeviceErrors), DeviceErrors.ERROR_IO))
        End If

        If (err And DeviceErrors.ERROR_NO_SPACE) <> 0 Then
            builder.AppendLine(EnumGetDescription(GetType(DeviceErrors), DeviceErrors.ERROR_NO_SPACE))
        End If

        If (err And DeviceErrors.ERROR_NOT_INIT) <> 0 Then
            builder.AppendLine(EnumGetDescription(GetType(DeviceErrors), DeviceErrors.ERROR_NOT_INIT))
        End If

        If (err And DeviceErrors.ERROR_SIZE) <> 0 Then
            builder.AppendLine(EnumGetDescription(GetType(DeviceErrors), DeviceErrors.ERROR_SIZE))
        End If

        If (err And DeviceErrors.ERROR_UNSUPPORT) <> 0 Then
            builder.AppendLine(EnumGetDescription(GetType(DeviceErrors), DeviceErrors.ERROR_UNSUPPORT))
        End If

        If (err And DeviceErrors.SUCCESSED) <> 0 Then
            builder.AppendLine(EnumGetDescription(GetType(DeviceErrors), DeviceErrors.SUCCESSED))
        End If

        ' Each AppendLine adds a line terminator, so the text ends with one.
        Return builder.ToString()

    End Function

    ''' <summary>
    ''' SUCCESSED is 1 and ERR_NO_DATA is 0, so zero does not mean success here. GetErrors falls
    ''' back to ERR_NO_DATA when no usable response arrives.
    ''' </summary>
    Public Enum DeviceErrors
        <Description("Successo")> SUCCESSED = 1
        <Description("Parametro non corretto")> ERR_INVALID_PARAM = 4
        <Description("Nessun dato")> ERR_NO_DATA = 0
        <Description("Non inizializzato")> ERROR_NOT_INIT = -1
        <Description("Errore di I/O")> ERROR_IO = -2
        <Description("Dimensione errata")> ERROR_SIZE = -3
        <Description("Spazio esaurito")> ERROR_NO_SPACE = -4
        <Description("Transmitted data length is incorrect")> ERROR_DATA_LENGTH = -10
        <Description("Non supportato")> ERROR_UNSUPPORT = -100
    End Enum

    Public Enum ReaderTypes
        Fingerprint
        RFID
    End Enum

    Public Enum DisplayTypes
        BlackAndWhiteLCD
        ColorTFT
    End Enum

    Public Enum InOuMode
        [In]
        Out
        Cause1
        Cause2
    End Enum

    ''' <summary>
    ''' Numbered 1 to 9 from ADMINISTRATOR_COUNT, so RECORD_COUNT is 6. GetStatus hands the member
    ''' to GetStatusRequest, and GetCount reads RECORD_COUNT.
    ''' </summary>
    Public Enum StatusRegisters
        ADMINISTRATOR_COUNT = 1
        REGISTER_USERS_COUNT
        FINGERPRINT_TEMPLATE_COUNT
        PASSWORD_COUNT
        ADMIN_MANAGEMENT_COUNT
        RECORD_COUNT
        FINGERPRINT_CAPACITY
        USERS_CAPACITY
        RECORDING_CAPACITY
    End Enum

End Module
