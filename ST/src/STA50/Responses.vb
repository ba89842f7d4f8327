' Turns raw reply frames from an STA50 node into typed properties, one class for each reply type a
' request names through ResponseType. Each class overrides SetProperties, which takes the raw
' bytes. Most classes call the base SetProperties, then read Data only when its length matches the
' expected layout, and otherwise fall back to 0, "", UNKNOWN or Nothing. ACKResponse and
' GetRecordsResponse work on the raw args instead. Configuration and Status are created in the
' constructor and filled in place, so SetProperties must come after construction.
Option Strict On

Imports System.Text
Imports System.Globalization

Namespace STA50
    ''' <summary>
    ''' Risposta semplice
    ''' </summary>
    Public Class ACKResponse

        Inherits STResponse

        ''' <summary>
        ''' True only when args matches one of the two fixed frames below; null or any other content
        ''' gives False.
        ''' </summary>
        Private _success As Boolean
        Public ReadOnly Property Success() As Boolean
            Get
                Return _success
            End Get
        End Property

        Public Overrides Sub SetProperties(ByVal args() As Byte)
            ' Both frames are compared whole, and a match with either one sets Success, so Success
            ' shows that a known reply came back, not which of the two it was.
            Static successResponse() As Byte = New Byte() {&H2S, &H46S, &H46S, &H46S, &H46S, &H30S, &H36S, &H46S, &H39S, &H30S, &H36S, &H3S}
            Static errorResponse() As Byte = New Byte() {&H2S, &H46S, &H46S, &H46S, &H46S, &H30S, &H36S, &H30S, &H36S, &H46S, &H39S, &H3S}

            If args Is Nothing Then
                _success = False
            Else
                _success = Utils.CompareByteArray(args, successResponse)
                If Not _success Then _success = Utils.CompareByteArray(args, errorResponse)
            End If

        End Sub

        Public Sub New(ByVal address As Integer)
            MyBase.New(address)
        End Sub

    End Class
    ''' <summary>
    ''' Risposta alla richiesta di configurazione.
    ''' </summary>
    Public Class GetConfigurationResponse

        Inherits STResponse

        Private _configuration As Configuration
        Public Property Configuration() As Configuration
            Get
                Return _configuration
            End Get
            Set(ByVal value As Configuration)
                _configuration = value
            End Set
        End Property

        ''' <summary>
        ''' Data must be exactly 16 bytes, laid out as SetConfigurationRequest.GetBytes writes them:
        ''' bytes 0–3 are enum codes, 4–6 are BCD numbers, and 7–15 are three 3-byte relay groups.
        ''' </summary>
        Public Overrides Sub SetProperties(ByVal args() As Byte)
            Dim relayIndex As Integer
            Dim relay As Configuration.RelayConfiguration

            MyBase.SetProperties(args)

            ' With any other length the existing Configuration is replaced by Nothing, so callers
            ' must check for Nothing before reading it.
            If Not Data Is Nothing AndAlso Data.Length = 16 Then
                _configuration.Mode = CType(Data(0), Configuration.WorkingModes)
                _configuration.ReaderType = CType(Data(1), Configuration.ReaderTypes)
                _configuration.CommunicationSpeed = CType(Data(2), Configuration.BaudRates)
                _configuration.ModemType = CType(Data(3), Configuration.ModemTypes)

                ' BCD decoding mirrors the BinaryToBCD encoding used on the request side.
                _configuration.PacketSize = Utils.BCDToBinary(Data(4))
                _configuration.CharsToRemove = Utils.BCDToBinary(Data(5))
                _configuration.CodeLength = Utils.BCDToBinary(Data(6))

                ' Relay n takes bytes 7+3n, 8+3n and 9+3n; for example, relay 2 uses bytes 13, 14
                ' and 15.
                For relayIndex = 0 To 2
                    relay = _configuration.Relays(relayIndex)
                    ' A relay counts as enabled when the high nibble of its first byte is nonzero,
                    ' so a first byte of &H0F reads as disabled even though its low nibble is set.
                    relay.Enabled = (Data(7 + relayIndex * 3) And &HF0S) <> &H0S
                    ' Disabled relays get fixed defaults instead of the received nibbles, which
                    ' the request side sends as all zeros.
                    If Not relay.Enabled Then
                        relay.TriggerReader = CType(STA50.Configuration.RelayConfiguration.TriggerReaders.OnEnterAndExit, Configuration.RelayConfiguration.TriggerReaders)
                        relay.TriggerKeyType = CType(STA50.Configuration.RelayConfiguration.TriggerKeyTypes.AllKeys, Configuration.RelayConfiguration.TriggerKeyTypes)
                        relay.Mode = CType(STA50.Configuration.RelayConfiguration.Modes.Monostable, Configuration.RelayConfiguration.Modes)
                        relay.PulseDuration = CType(STA50.Configuration.RelayConfiguration.PulseDurations.PULSE200ms, Configuration.RelayConfiguration.PulseDurations)
                        relay.TriggerCommand = CType(STA50.Configuration.RelayConfiguration.TriggerCommands.KEY, Configuration.RelayConfiguration.TriggerCommands)
                        relay.BlockCondition = CType(STA50.Configuration.RelayConfiguration.BlockConditions.OFF, Configuration.RelayConfiguration.BlockConditions)
                    Else
                        ' High nibbles are kept in place and not shifted; a first byte of &H21
                        ' gives TriggerReader &H20 and TriggerKeyType &H1, so the enum values must
                        ' match those bit positions.
                        relay.TriggerReader = CType(Data(7 + relayIndex * 3) And &HF0S, Configuration.RelayConfiguration.TriggerReaders)
                        relay.TriggerKeyType = CType(Data(7 + relayIndex * 3) And &HFS, Configuration.RelayConfiguration.TriggerKeyTypes)
                        relay.Mode = CType(Data(8 + relayIndex * 3) And &HF0S, Configuration.RelayConfiguration.Modes)
                        relay.PulseDuration = CType(Data(8 + relayIndex * 3) And &HFS, Configuration.RelayConfiguration.PulseDurations)
                        relay.TriggerCommand = CType(Data(9 + relayIndex * 3) And &HF0S, Configuration.RelayConfiguration.TriggerCommands)
                        relay.BlockCondition = CType(Data(9 + relayIndex * 3) And &HFS, Configuration.RelayConfiguration.BlockConditions)
                    End If
                Next

            Else
                _configuration = Nothing
            End If
        End Sub

        Public Sub New(ByVal address As Integer)
            MyBase.New(address)
            ' Created here so SetProperties can write each field into an existing object.
            _configuration = New Configuration
        End Sub

    End Class
    ''' <summary>
    ''' Numero di record memorizzati nel lettore.
    ''' </summary>
    Public Class GetCountResponse
        Inherits STResponse

        Private _count As Integer
        Public Property Count() As Integer
            Get
                Return _count
            End Get
            Set(ByVal value As Integer)
                _count = value
            End Set
        End Property

        Public Overrides Sub SetProperties(ByVal args() As Byte)
            MyBase.SetProperties(args)
            ' Two packed-BCD bytes hold four decimal digits: {&H12, &H34} gives 1*1000 + 2*100 +
            ' 3*10 + 4 = 1234, and the largest value is 9999. Any other length gives 0.
            If Not Data Is Nothing AndAlso Data.Length = 2 Then
                _count = CType((Data(0) >> 4), Integer) * 1000 + (Data(0) And &HFS) * 100 + CType((Data(1) >> 4), Integer) * 10 + (Data(1) And &HFS)
            Else
                _count = 0
            End If
        End Sub

        Public Sub New(ByVal address As Integer)
            MyBase.New(address)
        End Sub

    End Class
    ''' <summary>
    ''' Errori registrati dal lettore
    ''' </summary>
    Public Class GetErrorsResponse
        Inherits STResponse

        Private _errors As Enums.DeviceErrors
        Public ReadOnly Property Errors() As Enums.DeviceErrors
            Get
                Return _errors
            End Get
        End Property

        Public Overrides Sub SetProperties(ByVal args() As Byte)
            MyBase.SetProperties(args)
            ' The single byte is cast directly to the DeviceErrors enum; a missing reply or one of
            ' another length maps to UNKNOWN.
            If Not Data Is Nothing AndAlso Data.Length = 1 Then
                _errors = CType(Data(0), Enums.DeviceErrors)
            Else
                _errors = Enums.DeviceErrors.UNKNOWN
            End If
        End Sub

        Public Sub New(ByVal address As Integer)
            MyBase.New(address)
        End Sub
    End Class
    ''' <summary>
    ''' Record scaricato dal lettore
    ''' </summary>
    Public Class GetRecordsResponse
        Inherits STResponse

        Private _records As List(Of Record)
        ''' <summary>
        ''' Returns a fresh array on each call, taken from the list built by the last SetProperties
        ''' call.
        ''' </summary>
        Public ReadOnly Property Records() As Record()
            Get
                Return _records.ToArray
            End Get
        End Property

        ''' <summary>
        ''' XORs the value Utils.ASCIIToByte returns at every second offset from startIndex. With
        ''' startIndex 5 and count 34 it reads offsets 5, 7, …, 37, which is 17 values. The Byte
        ''' starts at 0.
        ''' </summary>
        Private Shadows Function ComputeCheckSum(ByVal buf() As Byte, ByVal startIndex As Integer, ByVal count As Integer) As Byte
            Dim checkSum As Byte
            Dim index As Integer
            Dim start As Integer
            Dim stops As Integer
            Dim data As Byte

            start = startIndex
            stops = startIndex + count - 1
            For index = start To stops Step 2
                data = Utils.ASCIIToByte(buf, index)
                checkSum = CType(checkSum Xor data, Byte)
            Next

            Return checkSum
        End Function

        Public Overrides Sub SetProperties(ByVal args() As Byte)
            Dim index As Integer
            Dim end_recordIndex As Integer
            Dim recordIndex As Integer
            Dim sb As StringBuilder
            Dim dt As DateTime
            Dim responses As List(Of Byte)
            Dim record As Record
            Dim packet As ResponsePacket
            Dim checkData As Byte
            Dim checkSum As Byte

            ' The list is reset on every call, so results from an earlier reply never carry over.
            _records = New List(Of Record)

            If args Is Nothing OrElse args.Length <= 0 Then Exit Sub

            ' Parsing starts only if the buffer itself begins with &H2; later records are found by
            ' searching forward for each &H2 in turn.
            If args(0) <> &H2S Then Exit Sub

            responses = New List(Of Byte)

            recordIndex = 0
            end_recordIndex = 0
            sb = New StringBuilder

            Do While recordIndex >= 0

                ' cerca l'apertura del record
                recordIndex = Array.IndexOf(Of Byte)(args, &H2S, recordIndex)
                ' se trovato ...
                If recordIndex >= 0 Then
                    ' ... cerca la chiusura relativa
                    end_recordIndex = Array.IndexOf(Of Byte)(args, &H3S, recordIndex)
                    ' Only a record whose &H3 sits exactly 45 bytes after its &H2 (46 bytes
                    ' inclusive) is parsed. When no &H3 is found the difference is negative, and
                    ' that candidate is skipped.
                    If end_recordIndex - recordIndex = 45 Then

                        responses.Clear()
                        sb.Length = 0

                        For index = recordIndex To args.Length - 1
                            responses.Add(args(index))
                            If args(index) = &H3S Then Exit For
                        Next
                        ' The packet only carries RawData, which starts at this record's &H2, so
                        ' every offset below is relative to the record start.
                        packet = New ResponsePacket(ST.Enums.DeviceType.STK50, 0, 0)
                        packet.RawData = responses.ToArray()
                        record = New Record()
                        dt = New DateTime(2000, 1, 1, 0, 0, 0)
                        ' Hour, minute, day, month and two-digit year are decimal text at offsets
                        ' 29–38, added to 2000-01-01 in that order. Example:
                        ' "08","15","03","04","21" gives 2021-04-03 08:15. Because AddMonths and
                        ' AddYears clamp, day "31" with month "02" becomes 2000-02-29 before the
                        ' years are added. Non-numeric text makes CInt throw.
                        dt = dt.AddHours(CInt(Encoding.ASCII.GetString(packet.RawData, 29, 2)))
                        dt = dt.AddMinutes(CInt(Encoding.ASCII.GetString(packet.RawData, 31, 2)))
                        dt = dt.AddDays(CInt(Encoding.ASCII.GetString(packet.RawData, 33, 2)) - 1)
                        dt = dt.AddMonths(CInt(Encoding.ASCII.GetString(packet.RawData, 35, 2)) - 1)
                        dt = dt.AddYears(CInt(Encoding.ASCII.GetString(packet.RawData, 37, 2)))
                        sb.Length = 0
                        ' The key is the 16 characters at offsets 13–28, kept as text.
                        sb.Append(Encoding.ASCII.GetString(packet.RawData, 13, 16))
                        record.RecordDate = dt
                        record.Key = sb.ToString()
                        ' Operation and DeviceID are read as hex and Causal as decimal; DeviceID
                        ' adds 1 to the value sent.
                        record.Operation = Convert.ToInt32(Encoding.ASCII.GetString(packet.RawData, 11, 2), 16)
                        record.Causal = CInt(Encoding.ASCII.GetString(packet.RawData, 9, 2))
                        record.DeviceID = Convert.ToInt32(Encoding.ASCII.GetString(packet.RawData, 7, 2), 16) + 1

                        ' prende il check sum calcolato dal lettore
                        checkData = Byte.Parse(Encoding.ASCII.GetString(packet.RawData, 39, 2), NumberStyles.AllowHexSpecifier)
                        ' calcola il check sum
                        checkSum = ComputeCheckSum(packet.RawData, 5, 34)
                        ' A mismatch throws after clearing the list, so records parsed earlier in
                        ' the same buffer are dropped too.
                        If checkSum <> checkData Then
                            _records.Clear()
                            Throw New Exception(String.Format("CRC errato: atteso {0}, trovato {1}", checkData, checkSum))
                        End If

                        _records.Add(record)
                    End If

                    ' Moves the search past this &H2; when no &H2 remains, IndexOf returns -1 and
                    ' the loop ends.
                    recordIndex += 1
                End If
            Loop

        End Sub

        Public Sub New(ByVal address As Integer)
            MyBase.New(address)
        End Sub

    End Class
    ''' <summary>
    ''' Stato di una periferica STA50.
    ''' </summary>
    Public Class GetStatusResponse
        Inherits STResponse

        Private _status As Status
        Public ReadOnly Property Status() As Status
            Get
                Return _status
            End Get
        End Property

        Public Overrides Sub SetProperties(ByVal args() As Byte)
            MyBase.SetProperties(args)

            ' A valid status is exactly 19 bytes; any other length replaces Status with Nothing.
            If Not Data Is Nothing AndAlso Data.Length = 19 Then
                ' The door-open flag is bit &H10 of byte 17.
                _status.IsOpen = CBool(Data(17) And &H10S)
                _status.LastAccessKey = ""
                ' Bytes 4–11 become two uppercase hex digits each, which makes a 16-character key
                ' string.
                For i As Integer = 4 To 11
                    _status.LastAccessKey += Data(i).ToString("X02")
                Next
                ' Bytes 12–16 are BCD hour, minute, day, month and two-digit year, added to
                ' 2000-01-01 in the same order as the record dates above.
                _status.LastAccessTime = New DateTime(2000, 1, 1, 0, 0, 0)
                _status.LastAccessTime = _status.LastAccessTime.AddHours(Utils.BCDToBinary(Data(12)))
                _status.LastAccessTime = _status.LastAccessTime.AddMinutes(Utils.BCDToBinary(Data(13)))
                _status.LastAccessTime = _status.LastAccessTime.AddDays(Utils.BCDToBinary(Data(14)) - 1)
                _status.LastAccessTime = _status.LastAccessTime.AddMonths(Utils.BCDToBinary(Data(15)) - 1)
                _status.LastAccessTime = _status.LastAccessTime.AddYears(Utils.BCDToBinary(Data(16)))
            Else
                _status = Nothing
            End If

        End Sub

        Public Sub New(ByVal address As Integer)
            MyBase.New(address)
            ' Created here so SetProperties can fill its fields in place.
            _status = New Status
        End Sub

    End Class
    ''' <summary>
    ''' Versione del firmware.
    ''' </summary>
    Public Class GetVersionResponse
        Inherits STResponse

        Private _version As String
        Public ReadOnly Property Version() As String
            Get
                Return _version
            End Get
        End Property

        Public Overrides Sub SetProperties(ByVal args() As Byte)
            MyBase.SetProperties(args)
            If Not Data Is Nothing AndAlso Data.Length > 0 Then
                ' The whole payload is read as ASCII text; an empty or missing payload gives "".
                _version = Encoding.ASCII.GetString(Data)
            Else
                _version = ""
            End If
        End Sub

        Public Sub New(ByVal address As Integer)
            MyBase.New(address)
        End Sub

    End Class
    ''' <summary>
    ''' Risposta alla richiesta di verifica della versione del firmware.
    ''' </summary>
    Public Class QueryOldDeviceResponse
        Inherits STResponse

        Private _version As String
        Public ReadOnly Property Version() As String
            Get
                Return _version
            End Get
        End Property

        Private _isOldDevice As Boolean
        Public ReadOnly Property IsOldDevice() As Boolean
            Get
                Return _isOldDevice
            End Get
        End Property

        Public Overrides Sub SetProperties(ByVal args() As Byte)
            MyBase.SetProperties(args)
            If Not Data Is Nothing AndAlso Data.Length > 0 Then
                ' A lone &H15 byte marks an old device, reported as "<9.1".
                If Data.Length = 1 AndAlso Data(0) = CByte(&H15S) Then
                    _version = "<9.1"
                    _isOldDevice = True
                Else
                    ' Otherwise the first two bytes are shown as decimal major.minor, so {9, 3}
                    ' gives "9.3".
                    _version = String.Format("{0}.{1}", Data(0), Data(1))
                    _isOldDevice = False
                End If
            Else
                ' With no payload, IsOldDevice keeps its previous value, which is False on a new
                ' instance.
                _version = ""
            End If
        End Sub

        Public Sub New(ByVal address As Integer)
            MyBase.New(address)
        End Sub

    End Class
End Namespace
