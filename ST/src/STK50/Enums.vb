' Holds the STK50 text-slot and device-error enumerations and turns an error value into readable
' text. DecodeErrors gives a single flag's Description and splits combined flags into one
' described line per set bit. Both paths go through the private EnumGetDescription helper.
Imports System.ComponentModel, System.Reflection
Namespace STK50
Public Module Enums

#Region " Supporto enums "

    ''' <summary>
    ''' Looks up the value's enum field by name and returns its first Description attribute, or the
    ''' field name when there is none. A value with no named field makes GetName return Nothing, and
    ''' GetField then throws. DecodeErrors therefore passes only NONE or single defined flags.
    ''' </summary>
    Private Function EnumGetDescription(ByVal enumType As Type, ByVal value As Object) As String
        Dim vals As Array = System.Enum.GetValues(enumType)
        Dim name As String = System.Enum.GetName(enumType, value)

        Dim fldInfo As FieldInfo = enumType.GetField(name, BindingFlags.Static Or BindingFlags.Public)

        Dim des As String = name
        Dim attrs As Object() = fldInfo.GetCustomAttributes(GetType(DescriptionAttribute), False)
        If attrs.Length > 0 Then
            des = DirectCast(attrs(0), DescriptionAttribute).Description
        End If

        Return des
    End Function

#End Region

    ''' <summary>
    ''' Seven slots numbered 0 to 6, each described by its Description attribute.
    ''' </summary>
    Public Enum TextIndex As Integer
        <Description("Nome azienda, visualizzato sul display")> STRING_COMPANY_NAME = 0
        <Description("Descrizione causale 1")> STRING_CAUSE_1 = 1
        <Description("Descrizione causale 2")> STRING_CAUSE_2 = 2
        <Description("Descrizione causale 3")> STRING_CAUSE_3 = 3
        <Description("Descrizione causale 4")> STRING_CAUSE_4 = 4
        <Description("Descrizione causale 5")> STRING_CAUSE_5 = 5
        <Description("Descrizione causale 6")> STRING_CAUSE_6 = 6
    End Enum

#Region " Errori "

    ''' <summary>Codice degli errori di un dispositivo STK50</summary>
    ''' <remarks>E' possibile mettere in OR più codici di errore</remarks>
    <Flags()> _
    Public Enum DeviceErrors As Byte
        ''' <summary>Nessun errore</summary>
        <Description("Nessun Errore")> NONE = 0
        ''' <summary>
        ''' Each member is a distinct bit, and all eight bits of the Byte are used, so every Byte
        ''' value splits into these flags.
        ''' </summary>
        <Description("Memoria di sistema guasta")> MEM_ERROR = 1
        ''' <summary>Sovrascrittura buffer stringhe dati</summary>
        <Description("Sovrascrittura buffer stringhe dati")> OVERWRITE = 2
        ''' <summary>puntatori al buffer delle stringhe dati alterati</summary>
        <Description("puntatori al buffer delle stringhe dati alterati")> POINTERS = 4
        ''' <summary>Tabella fasce orarie protezione alterata</summary>
        <Description("Tabella fasce orarie protezione alterata")> TIME_TABLE = 8
        ''' <summary>Tabella fasce orarie di livello alterata</summary>
        <Description("Tabella fasce orarie di livello alterata")> TIME_TABLE_LEVELS = 16
        ''' <summary>Paramatri orologio non corretti</summary>
        <Description("Parametri orologio non corretti")> TIME = 32
        ''' <summary>Tabella codici chiave alterata</summary>
        <Description("Tabella codici chiave alterata")> KEY_TABLE = 64
        ''' <summary>Errore sconosciuto</summary>
        <Description("Errore sconosciuto")> UNKNOWN = 128
    End Enum

    Public Function DecodeErrors(ByVal err As DeviceErrors) As String
        ' NONE and each single flag return their own description with no trailing newline. Any
        ' combination falls through to Case Else.
        Select Case err
            Case DeviceErrors.NONE, _
                 DeviceErrors.KEY_TABLE, _
                 DeviceErrors.MEM_ERROR, _
                 DeviceErrors.OVERWRITE, _
                 DeviceErrors.POINTERS, _
                 DeviceErrors.TIME, _
                 DeviceErrors.TIME_TABLE, _
                 DeviceErrors.TIME_TABLE_LEVELS, _
                 DeviceErrors.UNKNOWN
                Return EnumGetDescription(GetType(DeviceErrors), err)
            Case Else
                ' Each set flag adds its description and a newline, in the fixed order below
                ' rather than by bit value. For example, 66 (KEY_TABLE + OVERWRITE) gives the
                ' key-table line and then the overwrite line.
                Dim result As New System.Text.StringBuilder
                If (err And DeviceErrors.KEY_TABLE) <> 0 Then result.AppendLine(EnumGetDescription(GetType(DeviceErrors), DeviceErrors.KEY_TABLE))
                If (err And DeviceErrors.MEM_ERROR) <> 0 Then result.AppendLine(EnumGetDescription(GetType(DeviceErrors), DeviceErrors.MEM_ERROR))
                If (err And DeviceErrors.OVERWRITE) <> 0 Then result.AppendLine(EnumGetDescription(GetType(DeviceErrors), DeviceErrors.OVERWRITE))
                If (err And DeviceErrors.POINTERS) <> 0 Then result.AppendLine(EnumGetDescription(GetType(DeviceErrors), DeviceErrors.POINTERS))
                If (err And DeviceErrors.TIME) <> 0 Then result.AppendLine(EnumGetDescription(GetType(DeviceErrors), DeviceErrors.TIME))
                If (err And DeviceErrors.TIME_TABLE) <> 0 Then result.AppendLine(EnumGetDescription(GetType(DeviceErrors), DeviceErrors.TIME_TABLE))
                If (err And DeviceErrors.TIME_TABLE_LEVELS) <> 0 Then result.AppendLine(EnumGetDescription(GetType(DeviceErrors), DeviceErrors.TIME_TABLE_LEVELS))
                If (err And DeviceErrors.UNKNOWN) <> 0 Then result.AppendLine(EnumGetDescription(GetType(DeviceErrors), DeviceErrors.UNKNOWN))
                Return result.ToString()
        End Select
    End Function

#End Region

End Module
End Namespace
