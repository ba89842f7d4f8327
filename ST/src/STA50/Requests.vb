Option Strict On

Imports System.Text
Imports System.Globalization

Namespace STA50
    ''' <summary>
    ''' Richiesta di cancellazione degli errori
    ''' </summary>
    Public Class ClearErrorsRequest
        Inherits STRequest

        Public Overrides ReadOnly Property ResponseType() As Type
            Get
                Return GetType(ACKResponse)
            End Get
        End Property

        ''' <summary>
        ''' Richiesta di cancellazione degli errori di un dispositivo STA50.
        ''' </summary>
        ''' <param name="type">Tipo di periferica lettrice.</param>
        ''' <param name="address">Indirizzo di rete del nodo.</param>
        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer)
            ' This request sets no Data. The frame carries only what the base class builds from
            ' type, address and command code; the same holds for the other parameterless requests.
            MyBase.New(type, address, &H52S)
        End Sub
    End Class
    ''' <summary>
    ''' Richiesta di cancellazione della flags di lettura da un dispositivo STA50.
    ''' </summary>
    Public Class ClearPointersRequest
        Inherits STRequest

        Public Overrides ReadOnly Property ResponseType() As Type
            Get
                Return GetType(ACKResponse)
            End Get
        End Property

        ''' <summary>
        ''' Richiesta di cancellazione della flags di lettura da un dispositivo STA50.
        ''' </summary>
        ''' <param name="type">Tipo di periferica lettrice.</param>
        ''' <param name="address">Indirizzo di rete del nodo.</param>
        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer)
            MyBase.New(type, address, &H43S)
        End Sub
    End Class
    ''' <summary>
    ''' Richiesta della configurazione. 
    ''' </summary>
    Public Class GetConfigurationRequest
        Inherits STRequest

        Public Overrides ReadOnly Property ResponseType() As Type
            Get
                Return GetType(GetConfigurationResponse)
            End Get
        End Property

        ''' <summary>
        ''' Richiesta della configurazione. 
        ''' </summary>
        ''' <param name="type">Tipo di dispositivo STA50 a cui è indirizzata la richiesta.</param>
        ''' <param name="address">Indirizzo di rete del nodo.</param>
        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer)
            MyBase.New(type, address, &H50S)
        End Sub
    End Class
    ''' <summary>
    ''' Richiesta del numero di record registrati nella memoria del dispositivo.
    ''' </summary>
    Public Class GetCountRequest
        Inherits STRequest

        Public Overrides ReadOnly Property ResponseType() As Type
            Get
                Return GetType(GetCountResponse)
            End Get
        End Property

        ''' <summary>
        ''' Richiesta del numero di record registrati nella memoria del dispositivo.
        ''' </summary>
        ''' <param name="type">Tipo di periferica cui è indirizzata la richiesta.</param>
        ''' <param name="address">Indirizzo di rete del nodo.</param>
        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer)
            MyBase.New(type, address, &H4ES)
        End Sub
    End Class
    ''' <summary>
    ''' Richiesta del registro degli errori
    ''' </summary>
    Public Class GetErrorsRequest
        Inherits STRequest

        Public Overrides ReadOnly Property ResponseType() As Type
            Get
                Return GetType(GetErrorsResponse)
            End Get
        End Property

        ''' <summary>
        ''' Richiesta degli errori presenti
        ''' </summary>
        ''' <param name="type">tipologia di dispositivo cui è indirizzata la richiesta.</param>
        ''' <param name="address">Indirizzo di rete del nodo.</param>
        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer)
            MyBase.New(type, address, &H45S)
        End Sub
    End Class
    ''' <summary>
    ''' Richiesta dei record di transazione
    ''' </summary>
    Public Class GetRecordsRequest
        Inherits STRequest

        Public Overrides ReadOnly Property ResponseType() As Type
            Get
                Return GetType(GetRecordsResponse)
            End Get
        End Property

        ''' <summary>
        ''' Richiesta di un record 
        ''' </summary>
        ''' <param name="type">Tipo di dispositivo destinatario della richiesta</param>
        ''' <param name="address">Indirizzo di rete del nodo.</param>
        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer)
            MyBase.New(type, address, &H42S)
        End Sub
    End Class
    ''' <summary>
    ''' Richiesta dello stato del dispositivo
    ''' </summary>
    Public Class GetStatusRequest
        Inherits STRequest

        Public Overrides ReadOnly Property ResponseType() As Type
            Get
                Return GetType(GetStatusResponse)
            End Get
        End Property

        ''' <summary>
        ''' Richiesta dello stato del dispositivo
        ''' </summary>
        ''' <param name="type">Tipo di dispositivo destinatario della richiesta</param>
        ''' <param name="address">Indirizzo di rete del nodo.</param>
        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer)
            MyBase.New(type, address, &H41S)
        End Sub
    End Class
    ''' <summary>
    ''' Richiesta della versione del firmware.
    ''' </summary>
    Public Class GetVersionRequest
        Inherits STRequest

        Public Overrides ReadOnly Property ResponseType() As Type
            Get
                Return GetType(GetVersionResponse)
            End Get
        End Property

        ''' <summary>
        ''' Richiesta della versione del firmware
        ''' </summary>
        ''' <param name="type">Tipo di dispositivo destinatario della richiesta</param>
        ''' <param name="address">Indirizzo di rete del nodo.</param>
        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer)
            MyBase.New(type, address, &H56S)
        End Sub
    End Class
    ''' <summary>
    ''' Richiesta di verifica della versione del firmware.
    ''' </summary>
    Public Class QueryOldDeviceRequest
        Inherits STRequest

        Public Overrides ReadOnly Property ResponseType() As Type
            Get
                Return GetType(QueryOldDeviceResponse)
            End Get
        End Property

        ''' <summary>
        ''' Richiesta di verifica del firmware.
        ''' </summary>
        ''' <param name="type">Tipo di dispositivo destinatario della richiesta</param>
        ''' <param name="address">Indirizzo di rete del nodo.</param>
        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer)
            MyBase.New(type, address, &H3FS)
        End Sub
    End Class
    ''' <summary>
    ''' Richiesta di conferma ricezione.
    ''' </summary>
    Public Class SendEndOfTransmissionRequest
        Inherits STRequest

        Public Overrides ReadOnly Property ResponseType() As Type
            Get
                Return GetType(ACKResponse)
            End Get
        End Property

        ''' <summary>
        ''' Fine della trasmissione.
        ''' </summary>
        ''' <param name="type">Tipo di periferica lettrice.</param>
        ''' <param name="address">Indirizzo di rete del nodo.</param>
        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer)
            MyBase.New(type, address, &H46S)
        End Sub
    End Class
    ''' <summary>
    ''' Richiesta di modificare la configurazione di un dispositivo STA50.
    ''' </summary>
    Public Class SetConfigurationRequest
        Inherits STRequest

        Private _configuration As Configuration
        ''' <summary>
        ''' Configurazione da trasmettere al sensore.
        ''' </summary>
        Public Property Configuration() As Configuration
            Get
                Return _configuration
            End Get
            Set(ByVal value As Configuration)
                _configuration = value
            End Set
        End Property

        Public Overrides ReadOnly Property ResponseType() As Type
            Get
                Return GetType(ACKResponse)
            End Get
        End Property

        ''' <summary>
        ''' Richiesta di modificare la configurazione di un dispositivo STA50.
        ''' </summary>
        ''' <param name="type">Tipo di dispositivo STA50 a cui è indirizzata la richiesta.</param>
        ''' <param name="address">Indirizzo di rete del nodo.</param>
        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer)
            MyBase.New(type, address, &H53S)
            ' The parameterless constructor starts from a new Configuration. The other constructor
            ' keeps the caller's object, and a Nothing there makes GetBytes throw on its first
            ' field access.
            _configuration = New Configuration
        End Sub
        ''' <summary>
        ''' Richiesta di modificare la configurazione di un dispositivo STA50.
        ''' </summary>
        ''' <param name="type">Tipo di dispositivo STA50 a cui è indirizzata la richiesta.</param>
        ''' <param name="address">Indirizzo di rete del nodo.</param>
        ''' <param name="configuration">Configurazione da impostare per il dispositivo.</param>
        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer, ByVal configuration As Configuration)
            MyBase.New(type, address, &H53S)
            _configuration = configuration
        End Sub

        ''' <summary>
        ''' Ritorna il flusso di byte che corrisponde all'oggetto.
        ''' </summary>
        ''' <remarks>
        ''' <para>Outputs the object content as an array of bytes.</para>
        ''' </remarks>
        Public Overrides Function GetBytes() As Byte()
            Dim result() As Byte
            Dim relayIndex As Integer
            Dim relay As Configuration.RelayConfiguration

            ' The frame is 16 bytes: seven settings, then three bytes per relay (relay 0 at 7–9,
            ' relay 1 at 10–12, relay 2 at 13–15). GetConfigurationResponse expects the same
            ' layout.
            ReDim result(15)

            result(0) = CType(_configuration.Mode, Byte)
            result(1) = CType(_configuration.ReaderType, Byte)
            result(2) = CType(_configuration.CommunicationSpeed, Byte)
            result(3) = CType(_configuration.ModemType, Byte)
            ' BCD in one byte holds 0–99. For example, PacketSize 32 is sent as 0x32.
            result(4) = Utils.BinaryToBCD(_configuration.PacketSize)
            result(5) = Utils.BinaryToBCD(_configuration.CharsToRemove)
            result(6) = Utils.BinaryToBCD(_configuration.CodeLength)

            For relayIndex = 0 To 2
                ' Relays must hold at least three entries; only the first three are sent.
                relay = _configuration.Relays(relayIndex)
                If relay.Enabled Then
                    ' Each byte packs two values by addition. GetConfigurationResponse splits them
                    ' with the masks F0 and 0F: TriggerReader, Mode and TriggerCommand are read
                    ' from the high nibble, and TriggerKeyType, PulseDuration and BlockCondition
                    ' from the low one. Values outside those nibbles do not round-trip.
                    result(7 + relayIndex * 3) = CType(relay.TriggerKeyType + relay.TriggerReader, Byte)
                    result(8 + relayIndex * 3) = CType(relay.PulseDuration + relay.Mode, Byte)
                    result(9 + relayIndex * 3) = CType(relay.TriggerCommand + relay.BlockCondition, Byte)
                Else
                    ' A disabled relay is sent as three zero bytes. The response treats a zero
                    ' high nibble in the first relay byte as disabled, so an enabled relay whose
                    ' TriggerReader is 0 reads back as disabled.
                    result(7 + relayIndex * 3) = CType(0, Byte)
                    result(8 + relayIndex * 3) = CType(0, Byte)
                    result(9 + relayIndex * 3) = CType(0, Byte)
                End If
            Next


            ' Data must be set before calling the base GetBytes, which builds the frame from it.
            ' Every GetBytes override here keeps this order.
            Me.Data = result

            Return MyBase.GetBytes()
        End Function
    End Class
    ''' <summary>
    ''' Richiesta di impostazione di una festività.
    ''' </summary>
    Public Class SetFestivityRequest
        Inherits STRequest

        Private _date As DateTime
        Public ReadOnly Property [Date]() As DateTime
            Get
                Return _date
            End Get
        End Property
        Private _index As Byte
        Public ReadOnly Property Index() As Byte
            Get
                Return _index
            End Get
        End Property

        Public Overrides ReadOnly Property ResponseType() As Type
            Get
                Return GetType(ACKResponse)
            End Get
        End Property

        ''' <summary>
        ''' Richiesta di impostazione di una festività.
        ''' </summary>
        ''' <param name="type">Tipo di periferica lettrice a cui è indirizzato il comando.</param>
        ''' <param name="address">Numero del nodo all'interno della rete.</param>
        ''' <param name="index">Indice della festività nella tabella delle festività.</param>
        ''' <param name="festivityDate">Data della festività.</param>
        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer, ByVal index As Integer, ByVal festivityDate As Date)
            MyBase.New(type, address, &H44S)

            _date = festivityDate
            ' The date is stored first, but any index outside 1..16 still aborts construction.
            If index < 1 OrElse index > 16 Then Throw New IndexOutOfRangeException(String.Format("il parametro index deve essere compreso tra 1 è 16"))
            _index = CType(index, Byte)
        End Sub

        Public Overrides Function GetBytes() As Byte()
            Dim result() As Byte

            ReDim result(3)
            result(0) = _index
            ' Any date before 1979, including the default Date, is sent as day 0 and month 0. The
            ' year is never sent, so an entry holds only a day and a month.
            If _date.Year < 1979 Then
                result(1) = &H0S
                result(2) = &H0S
            Else
                result(1) = Utils.BinaryToBCD(CType(_date.Day, Byte))
                result(2) = Utils.BinaryToBCD(CType(_date.Month, Byte))
            End If
            ' The last byte is always 0.
            result(3) = &H0S

            Me.Data = result

            Return MyBase.GetBytes()
        End Function

    End Class
    ''' <summary>
    ''' Richiesta di impostazione di una chiave.
    ''' </summary>
    Public Class SetKeyRequest
        Inherits STRequest

        Private _key As Key
        Public Property Key() As Key
            Get
                Return _key
            End Get
            Set(ByVal value As Key)
                _key = value
            End Set
        End Property

        Public Overrides ReadOnly Property ResponseType() As Type
            Get
                Return GetType(ACKResponse)
            End Get
        End Property

        ''' <summary>
        ''' Richiesta di aggiunta o rimozione di una chiave block da una periferica STA50.
        ''' </summary>
        ''' <param name="type">Tipo di dispositivo STA50 a cui è diretta la richiesta.</param>
        ''' <param name="address">Indirizzo di rete del nodo.</param>
        ''' <param name="key">Chiave da inserire.</param>
        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer, ByVal key As Key)
            MyBase.New(type, address, &H4CS)
            _key = key
        End Sub
        ''' <summary>
        ''' Richiesta di aggiunta o rimozione di una chiave block da una periferica STA50.
        ''' </summary>
        ''' <param name="type">Tipo di dispositivo STA50 a cui è diretta la richiesta.</param>
        ''' <param name="address">Indirizzo di rete del nodo.</param>
        ''' <param name="keyCode">Codice della chiave da inserire.</param>
        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer, ByVal keyCode As String)
            ' Without a time slot the key is created with time slot 0.
            Me.New(type, address, keyCode, 0)
        End Sub
        ''' <summary>
        ''' Richiesta di aggiunta o rimozione di una chiave block da una periferica STA50.
        ''' </summary>
        ''' <param name="type">Tipo di dispositivo STA50 a cui è diretta la richiesta.</param>
        ''' <param name="address">Indirizzo di rete del nodo.</param>
        ''' <param name="keyCode">Codice della chiave da inserire.</param>
        ''' <param name="timeSlotID">Identificativo della fascia oraria</param>
        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer, ByVal keyCode As String, ByVal timeSlotID As Integer)
            MyBase.New(type, address, &H4CS)
            ' The key code is checked only in GetBytes, so a bad code passes construction and
            ' throws only when the frame is built.
            _key = New Key(keyCode, timeSlotID)
        End Sub

        ''' <summary>
        ''' Ritorna il flusso di byte che corrisponde all'oggetto.
        ''' </summary>
        ''' <remarks>
        ''' <para>Outputs the object content as an array of bytes.</para>
        ''' </remarks>
        Public Overrides Function GetBytes() As Byte()
            ' inizializza la sequeza ritornata
            Dim result(8) As Byte
            ' calcola il check sum
            Dim checkSum As Byte
            ' byte dell'ascii esadecimale dei codici.
            Dim allKeyPart() As Byte
            ' indice temporaneo
            Dim index As Integer

            ' verifica che la chiave abbia lughezza compatibile con il device, in caso contrario effettua il padding.
            If _key.KeyCode.Length < 16 Then
                ' Codes shorter than 16 characters are padded on the right with F, and the padded
                ' code is written back into _key.KeyCode, so the key reads differently after this
                ' call. An empty code becomes sixteen F digits, which is eight FF bytes.
                _key.KeyCode = _key.KeyCode.PadRight(16, "F"c)
            ElseIf _key.KeyCode.Length > 16 Then
                ' Codes longer than 16 characters are rejected rather than truncated.
                Throw New FormatException(String.Format("Formato codice chiave non corretto. Il codice chiave per una periferica STA50 deve essere formato al massimo da 16 cifre esadecimali. La chiave con codice '{0}' non è valida.", _key.KeyCode.ToString()))
            End If
            ' estrae le cifre esadecimali.
            allKeyPart = Encoding.ASCII.GetBytes(_key.KeyCode)
            ' verifica la validità dei caratteri e li converte in byte
            If Not (Byte.TryParse(Encoding.ASCII.GetString(allKeyPart, 0, 2), NumberStyles.HexNumber, CultureInfo.InvariantCulture, result(0)) AndAlso
                Byte.TryParse(Encoding.ASCII.GetString(allKeyPart, 2, 2), NumberStyles.HexNumber, CultureInfo.InvariantCulture, result(1)) AndAlso
                Byte.TryParse(Encoding.ASCII.GetString(allKeyPart, 4, 2), NumberStyles.HexNumber, CultureInfo.InvariantCulture, result(2)) AndAlso
                Byte.TryParse(Encoding.ASCII.GetString(allKeyPart, 6, 2), NumberStyles.HexNumber, CultureInfo.InvariantCulture, result(3)) AndAlso
                Byte.TryParse(Encoding.ASCII.GetString(allKeyPart, 8, 2), NumberStyles.HexNumber, CultureInfo.InvariantCulture, result(4)) AndAlso
                Byte.TryParse(Encoding.ASCII.GetString(allKeyPart, 10, 2), NumberStyles.HexNumber, CultureInfo.InvariantCulture, result(5)) AndAlso
                Byte.TryParse(Encoding.ASCII.GetString(allKeyPart, 12, 2), NumberStyles.HexNumber, CultureInfo.InvariantCulture, result(6)) AndAlso
                Byte.TryParse(Encoding.ASCII.GetString(allKeyPart, 14, 2), NumberStyles.HexNumber, CultureInfo.InvariantCulture, result(7))) Then
                ' Each pair of characters fills one of the first eight bytes. Parsing stops at the
                ' first pair that is not hex, and this exception is thrown.
                Throw New FormatException(String.Format("Formato codice chiave non corretto. Il codice chiave per una periferica STA50 deve essere formato da 16 cifre esadecimali. La chiave con codice '{0}' non è valida in quanto contiene caratteri che non rappresentano cifre esadecimali.", _key.KeyCode.ToString()))
            End If

            ' calcola il check sum (xor tra utti gli altri)
            checkSum = &H0S
            For index = 0 To 7
                ' The base checksum is the XOR of the eight key bytes parsed above.
                checkSum = CType(result(index) Xor checkSum, Byte)
            Next

            ' paaggiunge il byte per il checksum
            If Not _key.Level = 0 Then
                ' For a non-zero level the checksum becomes (FF − xor + Level − 1), kept to one
                ' byte. Level 1 gives FF − xor. For example, xor 12 with Level 2 gives FF − 12 + 1
                ' = EE. Level 0 keeps the plain XOR.
                checkSum = CType((&HFFS - checkSum + _key.Level - 1S) And &HFFS, Byte)
            End If
            ' The frame is nine bytes: the eight key bytes, then the checksum.
            result(8) = checkSum

            Me.Data = result

            Return MyBase.GetBytes()
        End Function

    End Class
    ''' <summary>
    ''' Richiesta di impostazione di una fascia oraria di livello.
    ''' </summary>
    Public Class SetLevelTimeSlotRequest

        Inherits SetTimeSlotRequest

        Private _index As Byte

        ''' <summary>
        ''' Indice della fascia oraria nella tabella delle fasce orarie, per i dispositivi che ne supportano la gestione.
        ''' </summary>
        Public Overrides Property Index() As Byte
            Get
                Return _index
            End Get
            Set(ByVal value As Byte)
                ' Accepts 1..56 only. Zero is rejected, so a valid index is required even when
                ' IsOldDevice is set.
                If value < 1 OrElse value > 56 Then Throw New IndexOutOfRangeException("L'indice della fascia oraria deve essere un numero compreso tra 1 e 56")
                _index = value
            End Set
        End Property

        ''' <summary>
        ''' Richiesta di impostazione di una fascia oraria di livello.
        ''' </summary>
        ''' <param name="type">Tipo di dispositivo STA50 a cui è diretta la richiesta.</param>
        ''' <param name="address">Indirizzo di rete del nodo.</param>
        ''' <param name="index">Indice della fascia oraria nella tabella del dispositivo.</param>
        ''' <param name="timeSlot">Fascia oraria da inserire o rimuovere.</param>
        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer, ByVal index As Byte, ByVal timeSlot As TimeSlot)
            MyBase.New(type, address, &H4BS, index, timeSlot)
        End Sub

        ''' <summary>
        ''' Richiesta di impostazione di una fascia oraria di livello.
        ''' </summary>
        ''' <param name="type">Tipo di dispositivo STA50 a cui è diretta la richiesta.</param>
        ''' <param name="address">Indirizzo di rete del nodo.</param>
        ''' <param name="index">Indice della fascia oraria nella tabella del dispositivo.</param>
        ''' <param name="timeSlot">Fascia oraria da inserire o rimuovere.</param>
        ''' <param name="isOldDevice">Indica se la periferica è di vecchio tipo.</param>
        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer, ByVal index As Byte, ByVal timeSlot As TimeSlot, ByVal isOldDevice As Boolean)
            MyBase.New(type, address, &H4BS, index, timeSlot, isOldDevice)
        End Sub

        ''' <summary>
        ''' Ritorna il flusso di byte che corrisponde all'oggetto.
        ''' </summary>
        ''' <remarks>
        ''' <para>Outputs the object content as an array of bytes.</para>
        ''' </remarks>
        Public Overrides Function GetBytes() As Byte()
            Dim intervalMask As Long
            Dim bytes() As Byte
            Dim get_bytes() As Byte, byte_count As Integer

            ' GetIntervalMask returns 48 bits, one per half hour. BitConverter gives eight bytes
            ' in machine order and only the first six are sent. On a little-endian machine these
            ' six hold all 48 bits, with bytes(0) covering 00:00 to 03:30.
            intervalMask = GetIntervalMask()

            bytes = BitConverter.GetBytes(intervalMask)

            ' Old devices take no table index, so the frame is seven bytes. Newer devices get the
            ' index first, and the frame is eight bytes.
            If IsOldDevice Then
                ReDim get_bytes(6)
                get_bytes(0) = bytes(0)
                get_bytes(1) = bytes(1)
                get_bytes(2) = bytes(2)
                get_bytes(3) = bytes(3)
                get_bytes(4) = bytes(4)
                get_bytes(5) = bytes(5)
            Else
                ReDim get_bytes(7)
                get_bytes(0) = CType(Index, Byte)
                get_bytes(1) = bytes(0)
                get_bytes(2) = bytes(1)
                get_bytes(3) = bytes(2)
                get_bytes(4) = bytes(3)
                get_bytes(5) = bytes(4)
                get_bytes(6) = bytes(5)
            End If
            ' calcola il check sum
            byte_count = get_bytes.Length
            ' Checksum is the XOR of the six mask bytes just before it. On newer devices the
            ' leading index byte is left out. On old devices the frame is only the six mask bytes
            ' plus this checksum. Example: mask bytes 01 00 FF 00 00 00 give FF.
            get_bytes(byte_count - 1) = CType(get_bytes(byte_count - 2) Xor get_bytes(byte_count - 3) Xor get_bytes(byte_count - 4) Xor get_bytes(byte_count - 5) Xor get_bytes(byte_count - 6) Xor get_bytes(byte_count - 7), Byte)
            Me.Data = get_bytes

            Return MyBase.GetBytes()
        End Function
    End Class
    ''' <summary>
    ''' Richiesta di impostazione di una fascia oraria di protezione.
    ''' </summary>
    Public Class SetProtectionTimeSlotRequest

        Inherits SetTimeSlotRequest

        Private _index As Byte
        ''' <summary>
        ''' Indice della fascia oraria nella tabella delle fasce orarie, per i dispositivi che ne supportano la gestione.
        ''' </summary>
        Public Overrides Property Index() As Byte
            Get
                Return _index
            End Get
            Set(ByVal value As Byte)
                ' Same 1..56 rule as the level time slot request; 0 throws even for old devices.
                If value < 1 OrElse value > 56 Then Throw New IndexOutOfRangeException("L'indice della fascia oraria deve essere un numero compreso tra 1 e 56")
                _index = value
            End Set
        End Property

        ''' <summary>
        ''' Richiesta di impostazione di una fascia oraria di protezione.
        ''' </summary>
        ''' <param name="type">Tipo di dispositivo STA50 a cui è diretta la richiesta.</param>
        ''' <param name="address">Indirizzo di rete del nodo.</param>
        ''' <param name="index">Indice della fascia oraria nella tabella del dispositivo.</param>
        ''' <param name="timeSlot">Fascia oraria da inserire o rimuovere.</param>
        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer, ByVal index As Byte, ByVal timeSlot As TimeSlot)
            MyBase.New(type, address, &H4DS, index, timeSlot)
        End Sub

        ''' <summary>
        ''' Richiesta di impostazione di una fascia oraria di protezione.
        ''' </summary>
        ''' <param name="type">Tipo di dispositivo STA50 a cui è diretta la richiesta.</param>
        ''' <param name="address">Indirizzo di rete del nodo.</param>
        ''' <param name="index">Indice della fascia oraria nella tabella del dispositivo.</param>
        ''' <param name="timeSlot">Fascia oraria da inserire o rimuovere.</param>
        ''' <param name="isOldDevice">Indica se la periferica è di vecchio tipo.</param>
        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer, ByVal index As Byte, ByVal timeSlot As TimeSlot, ByVal isOldDevice As Boolean)
            MyBase.New(type, address, &H4DS, index, timeSlot, isOldDevice)
        End Sub

        ''' <summary>
        ''' Ritorna il flusso di byte che corrisponde all'oggetto.
        ''' </summary>
        ''' <remarks>
        ''' <para>Outputs the object content as an array of bytes.</para>
        ''' </remarks>
        Public Overrides Function GetBytes() As Byte()
            Dim intervalMask As Long
            Dim bytes() As Byte
            Dim get_bytes() As Byte, byte_count As Integer

            ' The mask is inverted here, so a set bit marks a half hour outside the time slot. The
            ' inversion also sets bits 48 to 63, but only the low six bytes are copied below.
            intervalMask = Not GetIntervalMask()

            bytes = BitConverter.GetBytes(intervalMask)

            If IsOldDevice Then
                ReDim get_bytes(6)
                get_bytes(0) = bytes(0)
                get_bytes(1) = bytes(1)
                get_bytes(2) = bytes(2)
                get_bytes(3) = bytes(3)
                get_bytes(4) = bytes(4)
                get_bytes(5) = bytes(5)
            Else
                ReDim get_bytes(7)
                get_bytes(0) = CType(Index, Byte)
                get_bytes(1) = bytes(0)
                get_bytes(2) = bytes(1)
                get_bytes(3) = bytes(2)
                get_bytes(4) = bytes(3)
                get_bytes(5) = bytes(4)
                get_bytes(6) = bytes(5)
            End If
            ' calcola il check sum
            byte_count = get_bytes.Length
            ' As in the level request, the checksum is the XOR of the six mask bytes, with the
            ' index byte excluded. It is computed after the inversion, so it covers the bytes
            ' actually sent.
            get_bytes(byte_count - 1) = CType(get_bytes(byte_count - 2) Xor get_bytes(byte_count - 3) Xor get_bytes(byte_count - 4) Xor get_bytes(byte_count - 5) Xor get_bytes(byte_count - 6) Xor get_bytes(byte_count - 7), Byte)
            Me.Data = get_bytes

            Return MyBase.GetBytes()
        End Function

    End Class
    ''' <summary>
    ''' Richiesta di modificare l'ora del lettore.
    ''' </summary>
    Public Class SetTimeRequest
        Inherits STRequest


        Private _time As DateTime
        Public ReadOnly Property Time() As DateTime
            Get
                Return _time
            End Get
        End Property

        Public Overrides ReadOnly Property ResponseType() As Type
            Get
                Return GetType(ACKResponse)
            End Get
        End Property

        ''' <summary>
        ''' Richiesta di modiifca dell'orario del lettore. L'orario verrà sincronizzato con quello del computer.
        ''' </summary>
        ''' <param name="type">Tipo di dispositivo STA50 a cui è diretta la richiesta.</param>
        ''' <param name="address">Indirizzo di rete del nodo.</param>
        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer)
            MyBase.New(type, address, &H4FS)
            ' Now is captured in local time at construction, not when the frame is built. A
            ' request kept before sending sets a clock that lags by that delay.
            _time = Now
        End Sub
        ''' <summary>
        ''' Richiesta di modifica dell'orario del lettore. L'orario da impostare è quello specificato dal parametro time.
        ''' </summary>
        ''' <param name="type">Tipo di dispositivo STA50 a cui è diretta la richiesta.</param>
        ''' <param name="address">Indirizzo di rete del nodo.</param>
        ''' <param name="time">Orario da settare sul lettore.</param>
        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer, ByVal time As DateTime)
            MyBase.New(type, address, &H4FS)
            _time = time
        End Sub

        ''' <summary>
        ''' Ritorna il flusso di byte che corrisponde all'oggetto.
        ''' </summary>
        ''' <remarks>
        ''' <para>Outputs the object content as an array of bytes.</para>
        ''' </remarks>
        Public Overrides Function GetBytes() As Byte()
            Dim Data() As Byte

            ReDim Data(6)

            ' All time fields are BCD: 45 seconds is sent as 0x45.
            Data(0) = Utils.BinaryToBCD(CType(_time.Second, Byte))
            Data(1) = Utils.BinaryToBCD(CType(_time.Minute, Byte))
            Data(2) = Utils.BinaryToBCD(CType(_time.Hour, Byte))
            ' The device numbers days Monday = 1 to Sunday = 7, while DayOfWeek has Sunday = 0, so
            ' every day is mapped explicitly.
            Select Case _time.DayOfWeek
                Case System.DayOfWeek.Sunday : Data(3) = Utils.BinaryToBCD(7)
                Case System.DayOfWeek.Monday : Data(3) = Utils.BinaryToBCD(1)
                Case System.DayOfWeek.Tuesday : Data(3) = Utils.BinaryToBCD(2)
                Case System.DayOfWeek.Wednesday : Data(3) = Utils.BinaryToBCD(3)
                Case System.DayOfWeek.Thursday : Data(3) = Utils.BinaryToBCD(4)
                Case System.DayOfWeek.Friday : Data(3) = Utils.BinaryToBCD(5)
                Case System.DayOfWeek.Saturday : Data(3) = Utils.BinaryToBCD(6)
            End Select

            Data(4) = Utils.BinaryToBCD(CType(_time.Day, Byte))
            Data(5) = Utils.BinaryToBCD(CType(_time.Month, Byte))
            ' Only two year digits are sent: 2024 becomes 24 and is sent as 0x24.
            Data(6) = Utils.BinaryToBCD(CType(_time.Year Mod 100, Byte))

            Me.Data = Data

            Return MyBase.GetBytes()
        End Function
    End Class
    ''' <summary>
    ''' Classe generica di richiesta di impostazione di fasce orarie per dispositivi STA50
    ''' </summary>
    Public MustInherit Class SetTimeSlotRequest
        Inherits STRequest

        Private _timeSlot As TimeSlot

        ''' <summary>
        ''' Oggetto fascia oraria da inviare al dispositivo.
        ''' </summary>
        Public Property TimeSlot() As TimeSlot
            Get
                Return _timeSlot
            End Get
            Set(ByVal value As TimeSlot)
                _timeSlot = value
            End Set
        End Property

        Private _isOldDevice As Boolean
        Public Property IsOldDevice() As Boolean
            Get
                Return _isOldDevice
            End Get
            Set(ByVal value As Boolean)
                _isOldDevice = value
            End Set
        End Property

        ''' <summary>
        ''' Indice della fascia oraria nella tabella delle fasce orarie, per i dispositivi che ne supportano la gestione.
        ''' </summary>
        Public MustOverride Property Index() As Byte

        Public Overrides ReadOnly Property ResponseType() As Type
            Get
                Return GetType(ACKResponse)
            End Get
        End Property

        ''' <summary>
        ''' Richiesta di impostazione di una fascia oraria. Verrà creata una nuova fascia oraria che dovrà essere impostata tramite proprietà.
        ''' </summary>
        ''' <param name="type">Tipo di dispositivo STA50 a cui è diretta la richiesta.</param>
        ''' <param name="address">Indirizzo di rete del nodo.</param>
        ''' <param name="command">Comando da inviare al dispositivo.</param>
        ''' <param name="index">Indice nella tabella che deve occperare la fascia oraria sul dispositivo di destinazione</param>
        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer, ByVal command As Integer, ByVal index As Byte, ByVal timeSlot As TimeSlot)
            Me.New(type, address, command, index, timeSlot, False)
        End Sub
        ''' <summary>
        ''' Richiesta di impostazione di una fascia oraria. Verrà creata una nuova fascia oraria che dovrà essere impostata tramite proprietà.
        ''' </summary>
        ''' <param name="type">Tipo di dispositivo STA50 a cui è diretta la richiesta.</param>
        ''' <param name="address">Indirizzo di rete del nodo.</param>
        ''' <param name="command">Comando da inviare al dispositivo.</param>
        ''' <param name="index">Indice nella tabella che deve occperare la fascia oraria sul dispositivo di destinazione</param>
        ''' <param name="isOldDevice">Indica se la periferica è di vecchio tipo.</param>
        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer, ByVal command As Integer, ByVal index As Byte, ByVal timeSlot As TimeSlot, ByVal isOldDevice As Boolean)
            MyBase.New(type, address, command)

            ' A Nothing time slot is replaced by an empty TimeSlot, so GetIntervalMask never
            ' dereferences Nothing.
            If timeSlot Is Nothing Then timeSlot = New TimeSlot
            _timeSlot = timeSlot
            _isOldDevice = isOldDevice
            ' Assigning through the overridable Index property runs the subclass range check. An
            ' index outside 1..56 therefore throws here, even for old devices whose frame never
            ' includes it.
            Me.Index = index
        End Sub

        ''' <summary>
        ''' Ritorna la maschera di intervalli orari.
        ''' </summary>
        Public Function GetIntervalMask() As Long
            Dim t As TimeSpan
            Dim gap As TimeSpan
            Dim result As Long
            Dim mask As Long
            Dim slot As Integer

            t = New TimeSpan(0, 0, 0)
            result = 0
            mask = 1
            gap = New TimeSpan(0, 30, 0)
            ' 48 steps of 30 minutes cover 00:00 to 23:30. Bit n stands for the half hour starting
            ' at n × 30 minutes: bit 16 is 08:00 and bit 47 is 23:30. Only the start of each half
            ' hour is tested, so a slot ending at 08:15 still sets or clears the whole 08:00 bit
            ' depending on Contains.
            For slot = 0 To 47

                ' Every bit is tested against the slot's own DayMask, so the same day selection
                ' applies to all 48 half hours.
                If _timeSlot.Contains(t, _timeSlot.DayMask) Then result += mask

                mask = mask << 1
                t += gap
            Next

            Return result
        End Function

    End Class
End Namespace
