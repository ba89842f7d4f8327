' Turns device error bytes into readable Italian text and defines the day-of-week bit masks.
' DecodeErrors reads the Description attribute of each error member through a private reflection
' helper. A value equal to one member gives one label, and a combination of bits gives one line
' per set bit.
Imports System.ComponentModel

Namespace STA50

''' <summary>
''' Classe contenitore per gli enumerativi
''' </summary>
Public Module Enums
    ''' <summary>
    ''' Rappresenta gli errori che possono verificarsi in un dispositivo
    ''' </summary>
    <Flags()> _
    Public Enum DeviceErrors As Byte
        ''' <summary>
        ''' Each error is a single bit, so several can arrive in one byte. For example, &amp;H41 is
        ''' MEM_ERROR plus KEY_TABLE.
        ''' </summary>
        <Description("Nessun Errore")> NONE = &H0
        <Description("Memoria di sistema guasta")> MEM_ERROR = &H1
        <Description("Sovrascrittura buffer stringhe dati")> OVERWRITE = &H2
        <Description("puntatori al buffer delle stringhe dati alterati")> POINTERS = &H4
        <Description("Tabella fasce orarie protezione alterata")> TIME_TABLE = &H8
        <Description("Tabella fasce orarie di livello alterata")> TIME_TABLE_LEVELS = &H10
        <Description("Parametri orologio non corretti")> TIME = &H20
        <Description("Tabella codici chiave alterata")> KEY_TABLE = &H40
        <Description("Tabella festivita' alterata")> FESTIVITY_TABLE = &H80

        ''' <summary>
        ''' UNKNOWN is &amp;HFF, with every bit set. DecodeErrors matches it by value before any bit
        ''' test, so it never expands into eight messages.
        ''' </summary>
        <Description("Sconosciuto")> UNKNOWN = &HFF
    End Enum
    ''' <summary>
    ''' Giorni della settimana e relativi codici
    ''' </summary>
    <Flags()> _
    Public Enum DayOfWeek As Byte
        ''' <summary>
        ''' Days are bits from MONDAY (&amp;H1) up to SUNDAY (&amp;H40), so FROM_MONDAY_TO_FRIDAY is
        ''' &amp;H1F and ALL_WEEK is &amp;H7F.
        ''' </summary>
        <Description("Domenica")> SUNDAY = &H40
        <Description("Sabato")> SATURDAY = &H20
        <Description("Venerdì")> FRIDAY = &H10
        <Description("Giovedì")> THURSDAY = &H8
        <Description("Mercoledì")> WEDNESDAY = &H4
        <Description("Martedì")> TUESDAY = &H2
        <Description("Lunedì")> MONDAY = &H1

        <Description("Da Lunedì a Venerdì")> FROM_MONDAY_TO_FRIDAY = MONDAY Or TUESDAY Or WEDNESDAY Or THURSDAY Or FRIDAY
        <Description("Tutta la settimana")> ALL_WEEK = SUNDAY Or MONDAY Or SATURDAY Or TUESDAY Or WEDNESDAY Or THURSDAY Or FRIDAY
    End Enum


#Region "Private Functions"
    ''' <summary>
    ''' Returns the Description text of a member, or its name if it has none. The value must equal a
    ''' single named member, because GetName returns Nothing for combinations and GetField then
    ''' fails.
    ''' </summary>
    Private Function EnumGetDescription(ByVal enumType As Type, ByVal value As Object) As String
        Dim name As String = System.Enum.GetName(enumType, value)
        Dim info As Reflection.FieldInfo = enumType.GetField(name, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static)
        Dim attrs() As Object = info.GetCustomAttributes(GetType(ComponentModel.DescriptionAttribute), False)
        If (attrs.Length > 0) Then Return DirectCast(attrs.GetValue(0), ComponentModel.DescriptionAttribute).Description
        Return name
    End Function
#End Region
#Region "Decode Functions"
    ''' <summary>
    ''' Decodifica la stringa relativa agli errori
    ''' </summary>
    ''' <param name="err">L'errore generico</param>
    ''' <returns>La stringa leggibile</returns>
    Public Function DecodeErrors(ByVal err As Enums.DeviceErrors) As String
        ' NONE, UNKNOWN and each single-bit value map directly to their own description.
        Select Case err
            Case Enums.DeviceErrors.NONE, Enums.DeviceErrors.KEY_TABLE, Enums.DeviceErrors.MEM_ERROR, _
            Enums.DeviceErrors.OVERWRITE, Enums.DeviceErrors.POINTERS, Enums.DeviceErrors.TIME, _
            Enums.DeviceErrors.TIME_TABLE, Enums.DeviceErrors.TIME_TABLE_LEVELS, _
            Enums.DeviceErrors.FESTIVITY_TABLE, Enums.DeviceErrors.UNKNOWN
                Return EnumGetDescription(GetType(Enums.DeviceErrors), err)
            Case Else
                ' For combinations, one line is appended per set bit, in the fixed order of the
                ' tests below, with KEY_TABLE first. Each line ends in a line break, so &H41
                ' yields the key-table text, then the system-memory text, then a trailing newline.
                Dim str As New System.Text.StringBuilder
                If ((err And Enums.DeviceErrors.KEY_TABLE) <> Enums.DeviceErrors.NONE) Then _
                    str.AppendLine(EnumGetDescription(GetType(Enums.DeviceErrors), Enums.DeviceErrors.KEY_TABLE))
                If ((err And Enums.DeviceErrors.MEM_ERROR) <> Enums.DeviceErrors.NONE) Then _
                    str.AppendLine(EnumGetDescription(GetType(Enums.DeviceErrors), Enums.DeviceErrors.MEM_ERROR))
                If ((err And Enums.DeviceErrors.OVERWRITE) <> Enums.DeviceErrors.NONE) Then _
                    str.AppendLine(EnumGetDescription(GetType(Enums.DeviceErrors), Enums.DeviceErrors.OVERWRITE))
                If ((err And Enums.DeviceErrors.POINTERS) <> Enums.DeviceErrors.NONE) Then _
                    str.AppendLine(EnumGetDescription(GetType(Enums.DeviceErrors), Enums.DeviceErrors.POINTERS))
                If ((err And Enums.DeviceErrors.TIME) <> Enums.DeviceErrors.NONE) Then _
                    str.AppendLine(EnumGetDescription(GetType(Enums.DeviceErrors), Enums.DeviceErrors.TIME))
                If ((err And Enums.DeviceErrors.TIME_TABLE) <> Enums.DeviceErrors.NONE) Then _
                    str.AppendLine(EnumGetDescription(GetType(Enums.DeviceErrors), Enums.DeviceErrors.TIME_TABLE))
                If ((err And Enums.DeviceErrors.TIME_TABLE_LEVELS) <> Enums.DeviceErrors.NONE) Then _
                    str.AppendLine(EnumGetDescription(GetType(Enums.DeviceErrors), Enums.DeviceErrors.TIME_TABLE_LEVELS))
                If ((err And Enums.DeviceErrors.FESTIVITY_TABLE) <> Enums.DeviceErrors.NONE) Then _
                    str.AppendLine(EnumGetDescription(GetType(Enums.DeviceErrors), Enums.DeviceErrors.FESTIVITY_TABLE))

                Return str.ToString
        End Select
    End Function
#End Region
End Module
End Namespace
