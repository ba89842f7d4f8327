Imports System.ComponentModel

''' <summary>
''' Enumerativi dei terminali MDA e decodifica degli errori.
''' </summary>
Public Module Enums

    ''' <summary>
    ''' Posizioni dei testi sul terminale (LoadText): 0 è l'intestazione del display, 1 a 6 le
    ''' descrizioni delle causali.
    ''' </summary>
    Public Enum TextIndex As Integer
        <Description("Intestazione, visualizzata sul display")> HEADER = 0
        <Description("Descrizione causale 1")> CAUSAL_1 = 1
        <Description("Descrizione causale 2")> CAUSAL_2 = 2
        <Description("Descrizione causale 3")> CAUSAL_3 = 3
        <Description("Descrizione causale 4")> CAUSAL_4 = 4
        <Description("Descrizione causale 5")> CAUSAL_5 = 5
        <Description("Descrizione causale 6")> CAUSAL_6 = 6
    End Enum

    ''' <summary>Errori del terminale (GetErrors), un bit per errore.</summary>
    <Flags()> _
    Public Enum DeviceErrors As Byte
        <Description("Nessun errore")> NONE = 0
        <Description("Memoria di sistema guasta")> MEM_ERROR = 1
        <Description("Sovrascrittura dei dati non scaricati")> OVERWRITE = 2
        <Description("Puntatori ai dati alterati")> POINTERS = 4
        <Description("Parametri orologio non corretti")> TIME = 8
        <Description("Tabella codici chiave alterata")> KEY_TABLE = 16
        <Description("Tabella orari sirena alterata")> ALARM_TABLE = 32
        <Description("Testi alterati")> TEXTS = 64
        <Description("Errore sconosciuto")> UNKNOWN = 128
    End Enum

    ''' <summary>Giorni in cui suona un orario sirena, uno per bit.</summary>
    <Flags()> _
    Public Enum AlarmMask As Byte
        <Description("Lunedì")> MONDAY = 1
        <Description("Martedì")> TUESDAY = 2
        <Description("Mercoledì")> WEDNESDAY = 4
        <Description("Giovedì")> THURSDAY = 8
        <Description("Venerdì")> FRIDAY = 16
        <Description("Sabato")> SATURDAY = 32
        <Description("Domenica")> SUNDAY = 64
    End Enum

    ''' <summary>
    ''' NONE dà una sola riga; altrimenti una riga per ogni errore presente, in ordine di bit.
    ''' </summary>
    Public Function DecodeErrors(ByVal err As DeviceErrors) As String
        If err = DeviceErrors.NONE Then Return GetDescription(DeviceErrors.NONE)
        Dim str As New System.Text.StringBuilder
        For Each flag As DeviceErrors In System.Enum.GetValues(GetType(DeviceErrors))
            If flag <> DeviceErrors.NONE AndAlso (err And flag) = flag Then str.AppendLine(GetDescription(flag))
        Next
        Return str.ToString
    End Function

    Private Function GetDescription(ByVal value As DeviceErrors) As String
        Dim info = GetType(DeviceErrors).GetField(value.ToString)
        Dim attrs() As Object = info.GetCustomAttributes(GetType(DescriptionAttribute), False)
        Return DirectCast(attrs(0), DescriptionAttribute).Description
    End Function

End Module
