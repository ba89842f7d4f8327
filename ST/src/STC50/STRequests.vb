' Builds the request objects for the STC50 device family. Each class gives the STRequest base a
' device type, an address and usually a one-character command code, and names through ResponseType
' the response class expected back. Requests that carry a payload override GetBytes: they fill
' Data and then return the base GetBytes result. SendCauseRequest instead assembles its whole
' frame itself. Payloads are BCD values, binary bytes parsed from hex text, or single raw bytes.
Imports Obraria.HAL

Namespace STC50
    ''' <summary>
    ''' Requests every stored record with command 'B'; the reply frames are parsed by
    ''' GetAllRecordsResponse.
    ''' </summary>
    Public Class GetAllRecordsRequest
        Inherits STRequest

        Public Overrides ReadOnly Property ResponseType As System.Type
            Get
                Return GetType(GetAllRecordsResponse)
            End Get
        End Property

        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer)
            MyBase.New(type, address, CByte(Asc("B")))
        End Sub
    End Class

    ''' <summary>
    ''' Sends the same command 'B' as GetAllRecordsRequest, so the two differ only in ResponseType;
    ''' GetRecordsResponse in turn hands its parsing to GetAllRecordsResponse.
    ''' </summary>
    Public Class GetRecordsRequest
        Inherits STRequest

        Public Overrides ReadOnly Property ResponseType As System.Type
            Get
                Return GetType(GetRecordsResponse)
            End Get
        End Property

        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer)
            MyBase.New(type, address, CByte(Asc("B")))
        End Sub
    End Class

    ''' <summary>
    ''' Loads a key onto the device with command 'L' and expects only an acknowledgement back.
    ''' </summary>
    Public Class SetKeyRequest
        Inherits STRequest

        ''' <summary>
        ''' GetBytes pads KeyCode on this stored key in place, so once the request has been
        ''' serialised, Key.KeyCode reads back in its 16-character form.
        ''' </summary>
        Private _key As Key

        Public Property Key As Key
            Get
                Return _key
            End Get
            Set(ByVal value As Key)
                _key = value
            End Set
        End Property

        Public Overrides ReadOnly Property ResponseType As System.Type
            Get
                Return GetType(ACKResponse)
            End Get
        End Property

        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer, ByVal key As Key)
            MyBase.New(type, address, CByte(Asc("L")))
            _key = key
        End Sub

        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer, ByVal keyCode As String)
            ' Chains to the key-code overload with time slot 0.
            Me.New(type, address, keyCode, 0)
        End Sub

        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer, ByVal keyCode As String, ByVal timeSlotID As Integer)
            MyBase.New(type, address, CByte(Asc("L")))
            _key = New Key(keyCode, timeSlotID)
        End Sub

        Public Overrides Function GetBytes() As Byte()
            ' Nine payload bytes: indexes 0 to 7 receive the key, parsed two hex digits at a time,
            ' and index 8 receives the XOR checksum.
            Dim buffer(8) As Byte

            'assicuriamoci che il codice chiave sia lungo 16 caratteri
            'nel caso in cui non lo sia, riempiamo a destra a mezzo della 'F'
            If _key.KeyCode.Length < 16 Then
                ' For example "12AB" becomes "12ABFFFFFFFFFFFF", which parses to 12 AB FF FF FF FF
                ' FF FF.
                _key.KeyCode = _key.KeyCode.PadRight(16, "F"c)
            ElseIf _key.KeyCode.Length > 16 Then
                ' Codes longer than 16 characters are rejected rather than truncated, so the
                ' eight-byte layout never silently drops digits.
                Throw New FormatException(String.Format("Formato codice chiave non corretto. Il codice chiave per una periferica STA50 deve essere formato al massimo da 16 cifre esadecimali. La chiave con codice '{0}' non è valida.", _key.KeyCode.ToString()))
            End If

            'convertiamo il codice chiave in una sequenza ASCII
            Dim ascii = System.Text.Encoding.ASCII.GetBytes(_key.KeyCode)

            'parsiamo codice chiave
            If Byte.TryParse(System.Text.Encoding.ASCII.GetString(ascii, 0, 2), System.Globalization.NumberStyles.HexNumber, System.Globalization.CultureInfo.InvariantCulture, buffer(0)) AndAlso _
                Byte.TryParse(System.Text.Encoding.ASCII.GetString(ascii, 2, 2), System.Globalization.NumberStyles.HexNumber, System.Globalization.CultureInfo.InvariantCulture, buffer(1)) AndAlso _
                Byte.TryParse(System.Text.Encoding.ASCII.GetString(ascii, 4, 2), System.Globalization.NumberStyles.HexNumber, System.Globalization.CultureInfo.InvariantCulture, buffer(2)) AndAlso _
                Byte.TryParse(System.Text.Encoding.ASCII.GetString(ascii, 6, 2), System.Globalization.NumberStyles.HexNumber, System.Globalization.CultureInfo.InvariantCulture, buffer(3)) AndAlso _
                Byte.TryParse(System.Text.Encoding.ASCII.GetString(ascii, 8, 2), System.Globalization.NumberStyles.HexNumber, System.Globalization.CultureInfo.InvariantCulture, buffer(4)) AndAlso _
                Byte.TryParse(System.Text.Encoding.ASCII.GetString(ascii, 10, 2), System.Globalization.NumberStyles.HexNumber, System.Globalization.CultureInfo.InvariantCulture, buffer(5)) AndAlso _
                Byte.TryParse(System.Text.Encoding.ASCII.GetString(ascii, 12, 2), System.Globalization.NumberStyles.HexNumber, System.Globalization.CultureInfo.InvariantCulture, buffer(6)) AndAlso _
                Byte.TryParse(System.Text.Encoding.ASCII.GetString(ascii, 14, 2), System.Globalization.NumberStyles.HexNumber, System.Globalization.CultureInfo.InvariantCulture, buffer(7)) Then
                'il codice chiave è formato da sole cifre esadecimali come richiesto, possiamo proseguire
            Else
                ' Reached when any character pair is not hex. AndAlso stops at the first failing
                ' pair, so buffer may already hold some bytes, but the exception means GetBytes
                ' returns nothing.
                Throw New FormatException(String.Format("Formato codice chiave non corretto. Il codice chiave per una periferica STA50 deve essere formato da 16 cifre esadecimali. La chiave con codice '{0}' non è valida in quanto contiene caratteri che non rappresentano cifre esadecimali.", _key.KeyCode.ToString))
            End If

            'computiamo l'xor per l'ottenimento del CRC
            Dim checkSum As Byte = 0
            ' The checksum XORs the eight binary key bytes, not their ASCII digits. For
            ' "12FFFFFFFFFFFFFF" it is 12 XORed with seven FF bytes, which reduces to 12 xor FF =
            ' ED.
            For i = 0 To 7
                checkSum = buffer(i) Xor checkSum
            Next

            buffer(8) = checkSum

            ' Data is reassigned on every call, so a changed Key is picked up the next time the
            ' request is serialised.
            Me.Data = buffer
            Return MyBase.GetBytes
        End Function
    End Class

    ''' <summary>
    ''' Command 'I', answered only with an acknowledgement; no record data comes back on this
    ''' request.
    ''' </summary>
    Public Class StartGetAllRecordsRequest
        Inherits STRequest

        Public Overrides ReadOnly Property ResponseType As System.Type
            Get
                Return GetType(ACKResponse)
            End Get
        End Property

        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer)
            MyBase.New(type, address, CByte(Asc("I")))
        End Sub
    End Class

    ''' <summary>
    ''' Asks with command 'N' for the number of stored records; GetCountResponse decodes the BCD
    ''' count.
    ''' </summary>
    Public Class GetCountRequest
        Inherits STRequest

        Public Overrides ReadOnly Property ResponseType As System.Type
            Get
                Return GetType(GetCountResponse)
            End Get
        End Property

        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer)
            MyBase.New(type, address, CByte(Asc("N")))
        End Sub
    End Class

    ''' <summary>
    ''' Sends one text entry of up to 16 characters together with an index. Unlike the other
    ''' requests, it builds its complete frame in GetBytes instead of filling Data for the base
    ''' class.
    ''' </summary>
    Public Class SendCauseRequest
        Inherits STRequest

        Private _text As String
        Private _textIndex As Integer

        Public Property Text() As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                _text = value
            End Set
        End Property

        Public Property TextIndex() As Integer
            Get
                Return _textIndex
            End Get
            Set(ByVal value As Integer)
                _textIndex = value
            End Set
        End Property

        Public Overrides ReadOnly Property ResponseType As System.Type
            Get
                Return GetType(ACKResponse)
            End Get
        End Property

        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer)
            ' The default form uses &HFF as the command byte, and the lines below also set &HFF as
            ' the index and a fixed 16-character filler text.
            MyBase.New(type, address, &HFF)
            _text = "00FFFFFFFFFFFFFF"
            _textIndex = &HFF
        End Sub

        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer, ByVal code As Integer, ByVal text As String)
            ' The code value serves twice: as the command byte given to the base and, below, as
            ' the index written into the frame.
            MyBase.New(type, address, code)
            _text = text
            _textIndex = code
        End Sub

        Public Overrides Function GetBytes() As Byte()
            Dim CRC As Byte
            Dim idx As Integer
            Dim chunk() As Byte
            ' Forty-four bytes. The closing byte 3 is always written to the last slot, whatever
            ' position idx has reached.
            Dim buffer(43) As Byte
            CRC = 0
            idx = 0

            Dim ascii() As Byte
            Dim txt As String = _text
            ' Text is forced to exactly 16 characters: longer text is cut and shorter text is
            ' padded with spaces, so the text section always has the same size.
            If txt.Length > 16 Then
                txt = txt.Substring(0, 16)
            ElseIf txt.Length < 16 Then
                txt = txt.PadRight(16, " "c)
            End If
            ' Encoding.ASCII turns non-ASCII characters into '?', which is then written and added
            ' to the checksum like any other byte.
            ascii = System.Text.Encoding.ASCII.GetBytes(txt)

            ' The frame starts with byte 2. Each following value is written in the ASCII form
            ' returned by Utils.ByteToASCII, while the checksum collects the raw value.
            buffer(idx) = 2
            idx += 1
            '090 Code: 0x32, 0x30 <<T>>
            chunk = Utils.ByteToASCII(CByte(Me.Type))
            Array.Copy(chunk, 0, buffer, idx, chunk.Length)
            idx += chunk.Length
            CRC = CRC Xor CByte(Me.Type)
            '434 Address
            chunk = Utils.ByteToASCII(CByte(Me.Address))
            Array.Copy(chunk, 0, buffer, idx, chunk.Length)
            idx += chunk.Length
            CRC = CRC Xor CByte(Me.Address)
            '04 Timer Index
            chunk = Utils.ByteToASCII(CByte(_textIndex))
            ' CByte throws an OverflowException when the index is outside 0 to 255, so a code
            ' above 255 fails here.
            Array.Copy(chunk, 0, buffer, idx, chunk.Length)
            idx += chunk.Length
            CRC = CRC Xor CByte(_textIndex)
            '68 65 6C 6C 6F 20 31 32 33 34 35 36 37 38 39 30 Word text max 16 char
            For i = 0 To ascii.Length - 1
                chunk = Utils.ByteToASCII(ascii(i))
                Array.Copy(chunk, 0, buffer, idx, chunk.Length)
                idx += chunk.Length
                ' The checksum XORs the raw text bytes, not the ASCII characters written into the
                ' buffer.
                CRC = CRC Xor ascii(i)
            Next
            '3F Standard CRC
            chunk = Utils.ByteToASCII(CRC)
            Array.Copy(chunk, 0, buffer, idx, chunk.Length)
            idx += chunk.Length
            '30 Complemented CRC
            chunk = Utils.ByteToASCII(CByte(Not (CRC)))
            ' After the checksum the frame carries its bitwise complement; for example, a checksum
            ' of 3F is followed by C0.
            Array.Copy(chunk, 0, buffer, idx, chunk.Length)
            idx += chunk.Length
            '03 End Block
            buffer(buffer.Length - 1) = 3

            ' Data and MyBase.GetBytes are not involved, so base-class framing does not apply to
            ' this request.
            Return buffer
        End Function
    End Class

    ''' <summary>
    ''' Command 'G', answered only with an acknowledgement.
    ''' </summary>
    Public Class SendCausesStartRequest
        Inherits STRequest

        Public Overrides ReadOnly Property ResponseType As System.Type
            Get
                Return GetType(ACKResponse)
            End Get
        End Property

        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer)
            MyBase.New(type, address, CByte(Asc("G")))
        End Sub
    End Class

    ''' <summary>
    ''' Command 'F', answered only with an acknowledgement.
    ''' </summary>
    Public Class SendEndOfTransmissionRequest
        Inherits STRequest

        Public Overrides ReadOnly Property ResponseType As System.Type
            Get
                Return GetType(ACKResponse)
            End Get
        End Property

        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer)
            MyBase.New(type, address, CByte(Asc("F")))
        End Sub
    End Class

    ''' <summary>
    ''' Sets the device clock with command 'O', using seven BCD bytes.
    ''' </summary>
    Public Class SetTimeRequest
        Inherits STRequest

        Private _time As Date

        Public ReadOnly Property Time As Date
            Get
                Return _time
            End Get
        End Property

        Public Overrides ReadOnly Property ResponseType As System.Type
            Get
                Return GetType(ACKResponse)
            End Get
        End Property

        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer)
            MyBase.New(type, address, CByte(Asc("O")))
            ' Captures the clock when the request is created, not when it is serialised, so a
            ' request held back before sending carries an older time.
            _time = Now
        End Sub

        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer, ByVal time As Date)
            MyBase.New(type, address, CByte(Asc("O")))
            _time = time
        End Sub

        Public Overrides Function GetBytes() As Byte()
            Dim buffer(6) As Byte

            'cat day date month year
            'ss mm hh dd DD MM YY
            buffer(0) = Utils.BinaryToBCD(CByte(_time.Second))
            ' Layout: second, minute, hour, weekday, day, month, year. For example, 14:05:09 gives
            ' 09 05 14 in the first three bytes.
            buffer(1) = Utils.BinaryToBCD(CByte(_time.Minute))
            buffer(2) = Utils.BinaryToBCD(CByte(_time.Hour))

            'condizione per
            'LUN = 01,
            'MAR = 02,
            'MER = 03,
            'GIO = 04,
            'VEN = 05,
            'SAB = 06,
            'DOM = 07,
            Select Case _time.DayOfWeek
                ' All seven DayOfWeek values are handled, mapping Monday to 1 through Sunday to 7,
                ' whereas DayOfWeek itself numbers Sunday as 0.
                Case DayOfWeek.Sunday
                    buffer(3) = Utils.BinaryToBCD(&H7)
                Case DayOfWeek.Saturday
                    buffer(3) = Utils.BinaryToBCD(&H6)
                Case DayOfWeek.Friday
                    buffer(3) = Utils.BinaryToBCD(&H5)
                Case DayOfWeek.Thursday
                    buffer(3) = Utils.BinaryToBCD(&H4)
                Case DayOfWeek.Wednesday
                    buffer(3) = Utils.BinaryToBCD(&H3)
                Case DayOfWeek.Tuesday
                    buffer(3) = Utils.BinaryToBCD(&H2)
                Case DayOfWeek.Monday
                    buffer(3) = Utils.BinaryToBCD(&H1)
            End Select
            buffer(4) = Utils.BinaryToBCD(CByte(_time.Day))
            buffer(5) = Utils.BinaryToBCD(CByte(_time.Month))
            ' Only the last two digits of the year are sent; for example, Year Mod 100 turns 2105
            ' into 5, encoded as 05.
            buffer(6) = Utils.BinaryToBCD(CByte(_time.Year Mod 100))

            Me.Data = buffer
            Return MyBase.GetBytes
        End Function
    End Class

    ''' <summary>
    ''' Command 'V'; GetVersionResponse turns the reply data into text.
    ''' </summary>
    Public Class GetVersionRequest
        Inherits STRequest

        Public Overrides ReadOnly Property ResponseType As System.Type
            Get
                Return GetType(GetVersionResponse)
            End Get
        End Property

        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer)
            MyBase.New(type, address, CByte(Asc("V")))
        End Sub
    End Class

    ''' <summary>
    ''' Command 'E'; GetErrorsResponse maps the single data byte to Enums.DeviceErrors.
    ''' </summary>
    Public Class GetErrorsRequest
        Inherits STRequest

        Public Overrides ReadOnly Property ResponseType As System.Type
            Get
                Return GetType(GetErrorsResponse)
            End Get
        End Property

        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer)
            MyBase.New(type, address, CByte(Asc("E")))
        End Sub
    End Class

    ''' <summary>
    ''' Command 'Y' with a one-byte duration; the two-argument constructor keeps the default of 1.
    ''' </summary>
    Public Class SetAlarmStartRequest
        Inherits STRequest

        Private _duration As Byte = 1

        Public Overrides ReadOnly Property ResponseType As System.Type
            Get
                Return GetType(ACKResponse)
            End Get
        End Property

        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer)
            MyBase.New(type, address, CByte(Asc("Y")))
        End Sub

        ''' <param name="duration">Duration in tenth of second</param>
        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer, ByVal duration As Byte)
            MyBase.New(type, address, CByte(Asc("Y")))
            _duration = duration
        End Sub

        Public Overrides Function GetBytes() As Byte()
            Dim buffer(0) As Byte

            ' The duration is sent raw, not BCD-converted, so 25 goes out as &H19.
            buffer(0) = _duration

            Me.Data = buffer
            Return MyBase.GetBytes()
        End Function
    End Class

    ''' <summary>
    ''' Sets an alarm time of hour and minute. Its constructors call the two-argument base
    ''' constructor, while the other requests pass a command byte.
    ''' </summary>
    Public Class SetAlarmRequest
        Inherits STRequest

        Private _alarmTime As Date

        Public ReadOnly Property AlarmTime As Date
            Get
                Return _alarmTime
            End Get
        End Property

        Public Overrides ReadOnly Property ResponseType As System.Type
            Get
                Return GetType(ACKResponse)
            End Get
        End Property

        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer, ByVal alarmTime As Date)
            MyBase.New(type, address)
            _alarmTime = alarmTime
        End Sub

        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer)
            MyBase.New(type, address)
            ' Date.MaxValue marks "no alarm time" and is serialised as FF FF.
            _alarmTime = Date.MaxValue
        End Sub

        Public Overrides Function GetBytes() As Byte()
            Dim buffer(1) As Byte

            'cat = HH MM
            'da convertire automaticamente priva in BCD 
            If _alarmTime = Date.MaxValue Then
                buffer(0) = &HFF
                buffer(1) = &HFF
            Else
                ' Only hour and minute are used; for example, 07:30 gives 07 30 in BCD, and the
                ' date and seconds are ignored.
                buffer(0) = Utils.BinaryToBCD(CByte(_alarmTime.Hour))
                buffer(1) = Utils.BinaryToBCD(CByte(_alarmTime.Minute))
            End If

            MyBase.Data = buffer
            Return MyBase.GetBytes()
        End Function
    End Class

    ''' <summary>
    ''' Command 'C', answered only with an acknowledgement.
    ''' </summary>
    Public Class ClearPointersRequest
        Inherits STRequest

        Public Overrides ReadOnly Property ResponseType As System.Type
            Get
                Return GetType(ACKResponse)
            End Get
        End Property

        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer)
            MyBase.New(type, address, CByte(Asc("C")))
        End Sub
    End Class

    ''' <summary>
    ''' Command 'R', answered only with an acknowledgement.
    ''' </summary>
    Public Class ClearErrorsRequest
        Inherits STRequest

        Public Overrides ReadOnly Property ResponseType As System.Type
            Get
                Return GetType(ACKResponse)
            End Get
        End Property

        Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer)
            MyBase.New(type, address, CByte(Asc("R")))
        End Sub
    End Class
End Namespace
