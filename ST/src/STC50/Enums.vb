' Descriptive enums for STC50 devices plus helpers that turn them into text. DecodeErrors maps a
' DeviceErrors flag value to the Description text of its members through EnumGetDescription, which
' reads the Description attribute and falls back to the member name. A value equal to a single
' member is described directly; any other value is split bit by bit, one line per set flag.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Text

Namespace STC50
    Public Module Enums

        ''' <summary>
        ''' Looks up the enum field by name and returns its Description attribute text, or the name
        ''' itself when the field has none. The value must match a single defined member:
        ''' Enum.GetName returns Nothing otherwise, and the field lookup then fails.
        ''' </summary>
        Private Function EnumGetDescription(ByVal enumType As Type, ByVal value As Object) As String
            Dim enumVals As Array = [Enum].GetValues(enumType)
            Dim enumName As String = [Enum].GetName(enumType, value)
            Dim info As Reflection.FieldInfo = enumType.GetField(enumName, Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public)

            Dim ret As String = enumName

            Dim attr() As Object = info.GetCustomAttributes(GetType(DescriptionAttribute), False)
            If attr.Length > 0 Then
                ret = CType(attr(0), DescriptionAttribute).Description
            End If
            Return ret
        End Function


        ''' <summary>
        ''' Indices 0 to 6 of the device's text strings: the company name shown on the display, then
        ''' six cause descriptions.
        ''' </summary>
        Public Enum TextIndex As Integer
            <Description("Nome azienda, visualizzato sul display")>
            STRING_COMPANY_NAME = 0
            <Description("Descrizione causale 1")>
            STRING_CAUSE_1 = 1
            <Description("Descrizione causale 2")>
            STRING_CAUSE_2 = 2
            <Description("Descrizione causale 3")>
            STRING_CAUSE_3 = 3
            <Description("Descrizione causale 4")>
            STRING_CAUSE_4 = 4
            <Description("Descrizione causale 5")>
            STRING_CAUSE_5 = 5
            <Description("Descrizione causale 6")>
            STRING_CAUSE_6 = 6
        End Enum

        ' Errori Dispositivo
        <Flags()>
        Public Enum DeviceErrors As Byte
            ' nessun errore
            <Description("Nessun Errore")> _
            NONE = 0
            ' memoria di sistema guasta
            <Description("Memoria di sistema guasta")>
            MEM_ERROR = 1
            ' sovrascrittura buffer stringhe dati
            <Description("Sovrascrittura buffer stringhe dati")>
            OVERWRITE = 2
            ' puntatori al buffer delle stringhe dati alterati
            <Description("puntatori al buffer delle stringhe dati alterati")>
            POINTERS = 4
            ' Tabella fasce orarie protezione alterata
            <Description("Tabella fasce orarie protezione alterata")>
            TIME_TABLE = 8
            ' Tabella fasce orarie di livello alterata
            <Description("Tabella fasce orarie di livello alterata")>
            TIME_TABLE_LEVELS = 16
            ' Parametri orologio non corretti
            <Description("Parametri orologio non corretti")>
            TIME = 32
            ' Tabella codici chiave alterata
            <Description("Tabella codici chiave alterata")>
            KEY_TABLE = 64
            ''' <summary>
            ''' UNKNOWN takes the top bit, so the eight members cover every bit of the Byte and any
            ''' nonzero value matches at least one flag.
            ''' </summary>
            <Description("Errore sconosciuto")>
            UNKNOWN = 128
        End Enum

        ''' <summary>
        ''' Single flags and NONE skip the bit checks because EnumGetDescription needs a defined
        ''' member name; 0 returns "Nessun Errore" with no line break.
        ''' </summary>
        Public Function DecodeErrors(ByVal err As DeviceErrors) As String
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
            End Select

            ' Combined values are listed in this fixed order, not by bit value, each line ending
            ' in a newline: 3 gives the MEM_ERROR line then the OVERWRITE line, while 65 lists
            ' KEY_TABLE before MEM_ERROR.
            Dim sb As New StringBuilder
            If Not (err And DeviceErrors.KEY_TABLE) = 0 Then
                sb.AppendLine(EnumGetDescription(GetType(DeviceErrors), DeviceErrors.KEY_TABLE))
            End If
            If Not (err And DeviceErrors.MEM_ERROR) = 0 Then
                sb.AppendLine(EnumGetDescription(GetType(DeviceErrors), DeviceErrors.MEM_ERROR))
            End If
            If Not (err And DeviceErrors.OVERWRITE) = 0 Then
                sb.AppendLine(EnumGetDescription(GetType(DeviceErrors), DeviceErrors.OVERWRITE))
            End If
            If Not (err And DeviceErrors.POINTERS) = 0 Then
                sb.AppendLine(EnumGetDescription(GetType(DeviceErrors), DeviceErrors.POINTERS))
            End If
            If Not (err And DeviceErrors.TIME) = 0 Then
                sb.AppendLine(EnumGetDescription(GetType(DeviceErrors), DeviceErrors.TIME))
            End If
            If Not (err And DeviceErrors.TIME_TABLE) = 0 Then
                sb.AppendLine(EnumGetDescription(GetType(DeviceErrors), DeviceErrors.TIME_TABLE))
            End If
            If Not (err And DeviceErrors.TIME_TABLE_LEVELS) = 0 Then
                sb.AppendLine(EnumGetDescription(GetType(DeviceErrors), DeviceErrors.TIME_TABLE_LEVELS))
            End If
            If Not (err And DeviceErrors.UNKNOWN) = 0 Then
                sb.AppendLine(EnumGetDescription(GetType(DeviceErrors), DeviceErrors.UNKNOWN))
            End If

            Return sb.ToString
        End Function

    End Module
End Namespace
