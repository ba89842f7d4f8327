' Holds the settings of an STA50 device as an object visible to COM. It combines device-wide
' values (working mode, reader type, code trimming and length, baud rate, modem, packet size) with
' three per-relay configurations. Nested byte-backed enums fix the code of each setting, and
' Description attributes give each value its Italian label. The constructor allocates and fills
' the relay array that Relays hands out.
Imports System.ComponentModel

Namespace STA50
''' <summary>
''' Exposed to COM through an automatically generated dual interface under the ProgId shown, so COM
''' clients can create it by name.
''' </summary>
<Runtime.InteropServices.ClassInterface(Runtime.InteropServices.ClassInterfaceType.AutoDual), _
Runtime.InteropServices.ProgId("ST.STA50.Configuration"), _
Description("Classe che rappresenta la configurazione di un dispositivo STA50")> _
Public Class Configuration

#Region "Enums"
    ''' <summary>
    ''' The numbering jumps from 2 to 5, so a byte of 3 or 4 casts to a value with no named member.
    ''' </summary>
    Public Enum WorkingModes As Byte
        <Description("Modo 0")> Mode0 = &H0
        <Description("Modo 1")> Mode1 = &H1
        <Description("Modo 2")> Mode2 = &H2
        <Description("Modo 5 (Relè bistabile soggetto a fascia di protezione)")> Mode5 = &H5
    End Enum
    Public Enum ReaderTypes As Byte
        <Description("Lettore di chiavi i-Button")> IButton = &H0
        <Description("Lettore badge")> Badge = &H1
        <Description("Lettore transponder")> TransponderStandard = &H2
        <Description("Lettore transponder Tectus")> TransponderTectus = &H3
        <Description("Lettore transponder Q-Five")> TransponderQ5 = &H4
    End Enum
    Public Enum BaudRates As Byte
        <Description("9600 BPS")> BPS9600 = &H0
        <Description("19200 BPS")> BPS19200
    End Enum
    Public Enum ModemTypes As Byte
        <Description("Nessuno")> None = &H0
        <Description("Modem analogico standard")> Standard
        <Description("Modem GSM")> GSM
    End Enum

    Public Class RelayConfiguration
        ''' <summary>
        ''' Reader codes use only the upper nibble (&amp;H10, &amp;H20, &amp;H30), so no member is
        ''' zero and a field left at its default matches none of them.
        ''' </summary>
        Public Enum TriggerReaders As Byte
            <Description("sul nottolino di entrata o uscita")> OnEnterAndExit = &H10
            <Description("sul nottolino di entrata")> OnEnter = &H20
            <Description("sul nottolino di uscita")> OnExit = &H30
        End Enum
        ''' <summary>
        ''' The restriction of KEY_IN3 to Mode2 exists only in its description, and setting
        ''' TriggerCommand does not check Configuration.Mode.
        ''' </summary>
        Public Enum TriggerCommands As Byte
            <Description("appoggiare la chiave")> KEY = 0
            <Description("appoggiare la chiave poi premere il pulsante 1")> IN1 = &H10
            <Description("premere il pulsante 3 e appoggiare la chiave (solo modo di funzionamento 'Modo 2')")> KEY_IN3 = &H60
            <Description("attivare/disattivare l'antifurto (ingresso 3 nello stato OFF) e appoggiare la chiave")> KEY_nIN3 = &H90
        End Enum
        ''' <summary>
        ''' The members are eleven consecutive table codes, not durations in any unit. For example,
        ''' PULSE5s is 4 and PULSE300s is 10.
        ''' </summary>
        Public Enum PulseDurations As Byte
            <Description("0.2 secondi")> PULSE200ms = &H0
            <Description("0.5 secondi")> PULSE500ms
            <Description("1 secondo")> PULSE1s
            <Description("2 secondi")> PULSE2s
            <Description("5 secondi")> PULSE5s
            <Description("15 secondi")> PULSE15s
            <Description("30 secondi")> PULSE30s
            <Description("1 minuto")> PULSE60s
            <Description("1.5 minuti")> PULSE90s
            <Description("2 minuti")> PULSE120s
            <Description("5 minuti")> PULSE300s
        End Enum
        Public Enum TriggerKeyTypes As Byte
            <Description("tutte le chiavi")> AllKeys
            <Description("le chiavi non soggette a fascia oraria")> KeysWithoutTimeLimit
            <Description("le chiavi soggette a fascia oraria")> KeysWithTimeTimeLimit
        End Enum
        Public Enum BlockConditions As Byte
            <Description("(non utilizzato)")> OFF
            <Description("IN1 è ON")> IN1
            <Description("IN2 è ON")> IN2
            <Description("IN3 è ON")> IN3

            ''' <summary>
            ''' The explicit &amp;H4 restarts the count after IN3 = 3, so the OFF conditions are 4
            ''' to 6 and each nINx equals INx plus 3.
            ''' </summary>
            <Description("IN1 è OFF")> nIN1 = &H4
            <Description("IN2 è OFF")> nIN2
            <Description("IN3 è OFF")> nIN3
        End Enum
        Public Enum Modes As Byte
            <Description("Monostabile")> Monostable = &H0
            <Description("Bistabile")> Bistable = &H10
        End Enum

        <Description("Su quale lettore scatta")> Public Property TriggerReader As TriggerReaders
        <Description("Con quale configurazione degli input scatta il relè")> Public Property TriggerCommand As TriggerCommands
        <Description("La durata dell'impulso di eccitazione del relè")> Public Property PulseDuration As PulseDurations
        <Description("Indica se il relè è abilitato o meno")> Public Property Enabled As Boolean
        <Description("Il tipo di chiave per far scattare il consenso")> Public Property TriggerKeyType As TriggerKeyTypes
        ''' <summary>
        ''' BlockCondition and Mode get their defaults from initializers, and Enabled stays False,
        ''' so a new relay is disabled, unblocked and monostable.
        ''' </summary>
        <Description("La condizione di blocco per il relè")> Public Property BlockCondition As BlockConditions = BlockConditions.OFF
        Public Property Mode As Modes = Modes.Monostable

        ''' <summary>
        ''' TriggerReader must be set here because its enum has no zero member. TriggerKeyType
        ''' starts at KeysWithTimeTimeLimit (2) rather than the zero member AllKeys.
        ''' </summary>
        Public Sub New()
            Me.PulseDuration = PulseDurations.PULSE200ms
            Me.TriggerCommand = TriggerCommands.KEY
            Me.TriggerReader = TriggerReaders.OnEnterAndExit
            Me.TriggerKeyType = TriggerKeyTypes.KeysWithTimeTimeLimit
        End Sub
    End Class
#End Region

#Region " Costruttore "
    Sub New()
        ' An upper bound of 2 gives indices 0 to 2. Filling each slot means no entry of Relays is
        ' Nothing after construction.
        ReDim Me._relayConfigurations(2)
        Me._relayConfigurations(0) = New RelayConfiguration
        Me._relayConfigurations(1) = New RelayConfiguration
        Me._relayConfigurations(2) = New RelayConfiguration
    End Sub
#End Region

#Region " Properties "
    ''' <summary>
    ''' PacketSize 0 is marked unused by its description, and CodeLength starts at 16.
    ''' </summary>
    <Description("La modalità di funzionamento della periferica")> Public Property Mode As WorkingModes = WorkingModes.Mode0
    <Description("Il tipo di lettore")> Public Property ReaderType As ReaderTypes = ReaderTypes.IButton
    <Description("Numero di caratteri da rimuovere dalla stringa del codice")> Public Property CharsToRemove As Byte = 0
    <Description("La lunghezza del codice da verificare")> Public Property CodeLength As Byte = 16
    <Description("La velocità di comunicazione")> Public Property CommunicationSpeed As BaudRates = BaudRates.BPS19200
    <Description("Il tipo di modem utilizzato")> Public Property ModemType As ModemTypes = ModemTypes.None
    <Description("Dimensione pacchetto dati (0 = non utilizzato)")> Public Property PacketSize As Byte = 0
    <Description("Le configurazioni dei relè")> Public Property Relays As RelayConfiguration()
        Get
            ' Returns the internal array itself, so Relays(1).Enabled = True directly enables the
            ' second relay of this configuration.
            Return Me._relayConfigurations
        End Get
        Set(ByVal value As RelayConfiguration())
        End Set
    End Property
    Private _relayConfigurations As RelayConfiguration()
#End Region

End Class
End Namespace
