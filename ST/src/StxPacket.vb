Imports Obraria.HAL
Imports System.ComponentModel

''' <summary>
''' Frame layout is STX, sender, destination, data, XOR checksum, complement of the checksum, ETX.
''' Every byte except STX and ETX is sent as two ASCII hex digits, so n data bytes give a frame of
''' 10 + 2n characters.
''' </summary>
Friend Class ResponsePacket
    Inherits Packet
    ''' <summary>
    ''' When True, checksum mismatches are accepted, but the STX, ETX and length checks still apply.
    ''' </summary>
    Private _ignoreChecksum As Boolean
    Public Property IgnoreChecksum() As Boolean
        Get
            Return _ignoreChecksum
        End Get
        Set(ByVal value As Boolean)
            _ignoreChecksum = value
        End Set
    End Property
    ''' <summary>
    ''' Returns only the data bytes. Sender and destination go into the checksum but are not kept. A
    ''' Nothing input gives an empty array.
    ''' </summary>
    Protected Overrides Function OnConvertRawFormatToData(ByVal raw As Byte()) As Byte()
        Dim _data As Byte()
        Dim cmd As Integer
        Dim CS As Byte
        Dim temp As Byte
        Dim index As Integer

        If raw Is Nothing Then
            Return New Byte(-1) {}
        End If

        'rimuovo i caratteri ASCII non esadecimali e i separatori dall'
        'inizio alla fine del vettore ricevuto
        Dim tmpList As New List(Of Byte)
        For i = 0 To raw.Length - 1
            ' Keeps hex digits, STX (2) and ETX (3), so separators, CR/LF and other noise anywhere
            ' in the frame are dropped. Lowercase a-f also pass this filter, but ASCIIToByte
            ' rejects them.
            If CharType.IsCharType(raw(i), CharType.CharTypes.HexadecimalDigit) OrElse raw(i) = 2 OrElse raw(i) = 3 Then
                tmpList.Add(raw(i))
            End If
        Next
        raw = tmpList.ToArray

        'se la lunghezza non è pari o è troppo corta, non posso convertire
        If Not (raw.Length Mod 2 = 0 AndAlso raw.Length >= 11) Then
            ' Frames are 10 + 2n characters, so the even test plus the minimum of 11 require at
            ' least one data byte, that is 12 characters.
            Throw New Exception(String.Format("ResponsePacket.OnConvertRawFormatToData: il vettore ricevuto come argomento non sembra essere una pacchetto valido (lunghezza pacchetto: {0}", raw.Length))
        End If

        'STX|Trasm|Dest|CMD|Data|checksum|checksum||ETX

        'posiziono la variabile d'appoggio sul primo byte
        index = 0
        CS = 0  'Inizializzazione per calcolo checksum
        cmd = 0

        'definizione dello spazio necessario
        If raw.Length = 11 Then
            _data = New Byte(-1) {}
        Else
            ' For an even length L the upper bound (L - 11) \ 2 gives (L - 10) / 2 elements, e.g.
            ' 14 characters give 2 data bytes.
            _data = New Byte((raw.Length - 11) \ 2) {}
        End If

        'analisi del pacchetto:
        'spaceholder per le informazioni del pacchetto
        'se solo la lunghezza del pacchetto è > 0 allora faccio
        'il resto

        'parto con lo STX
        If raw(index) <> 2 Then
            ' STX must be the first byte left after filtering, so only non-hex noise may come
            ' before it.
            Throw New Exception("Manca il byte di intestazione del pacchetto")
        End If
        index += 1

        'Trasm
        temp = ASCIIToByte(raw, index)
        index += 2          'uno yte occupa due caratteri nella onda esadecimale
        ' The checksum is the XOR of sender, destination and every data byte.
        CS = CS Xor temp

        'Dest
        temp = ASCIIToByte(raw, index)
        index += 2          'uno yte occupa due caratteri nella onda esadecimale
        CS = CS Xor temp

        'Data
        'converto solo la parte binaria del segnale
        For i = 0 To _data.Length - 1
            _data(i) = ASCIIToByte(raw, index)
            index += 2
            CS = CS Xor _data(i)
        Next

        'converto il primo e il cecksum
        temp = ASCIIToByte(raw, index)
        index += 2          'uno yte occupa due caratteri nella onda esadecimale
        ' Each of the two checksum bytes may hold CS or its complement, e.g. CS = &H5A accepts
        ' &H5A or &HA5 in either position, so their order is not checked.
        If temp <> CS AndAlso temp <> CByte(Not CS) Then
            If Not _ignoreChecksum Then
                Throw New Exception("Checksum Errato")
            End If
        End If

        'controllo anche con il checksum invertito
        temp = ASCIIToByte(raw, index)
        index += 2          'uno yte occupa due caratteri nella onda esadecimale
        If temp <> CS AndAlso temp <> CByte(Not CS) Then
            If Not _ignoreChecksum Then
                Throw New Exception("Checksum Errato")
            End If
        End If

        ' index is now 9 + 2n, the last position of a 10 + 2n frame, so ETX must be the final
        ' byte.
        If raw(index) <> 3 Then
            Throw New Exception("Manca il terminatore del pacchetto")
        End If

        'Se il programma è arrivato a questo punto allora il
        'pacchetto è valido e può essere restituito il suo contenuto
        Return _data

    End Function

    ''' <summary>
    ''' data must not be Nothing. Command is not written: Type and Address fill the two positions
    ''' that parsing reads as Trasm and Dest.
    ''' </summary>
    Protected Overrides Function OnConvertDataToRawFormat(ByVal data() As Byte) As Byte()
        'calcolare lo spazio massimo possibile
        'STX(1)+type(2)+address(2)+data*2+CS(2)+CS(2)(invertito)+ETX(1)
        Dim _raw As Byte() = New Byte(data.Length * 2 + 10 - 1) {}
        Dim cs As Byte
        Dim index As Integer
        Dim _temp As Byte()

        cs = 0
        index = 0

        _raw(index) = 2       'STX
        index += 1

        'Type: conversione ad ASCII
        _temp = ByteToASCII(CByte(Type))           '10 -> 0A -> (0x30,0x41)
        ' ByteToASCII returns one shared buffer, so its two characters are copied out before the
        ' next call.
        Array.Copy(_temp, 0, _raw, index, _temp.Length)
        index += _temp.Length
        ' CByte throws OverflowException for values outside 0-255, so Type and Address must fit in
        ' one byte.
        cs = cs Xor CByte(Type)

        'Address: conversione ad ASCII
        _temp = ByteToASCII(CByte(Address))
        Array.Copy(_temp, 0, _raw, index, _temp.Length)
        index += _temp.Length
        cs = cs Xor CByte(Address)

        'Data
        For i As Integer = 0 To data.Length - 1
            _temp = ByteToASCII(data(i))
            Array.Copy(_temp, 0, _raw, index, _temp.Length)
            index += _temp.Length
            cs = cs Xor data(i)
        Next

        'CheckSum
        _temp = ByteToASCII(cs)
        Array.Copy(_temp, 0, _raw, index, _temp.Length)
        index += _temp.Length
        ' The complement follows the checksum, e.g. cs = &H5A is sent as "5A" then "A5".
        _temp = ByteToASCII(CByte(Not cs))
        Array.Copy(_temp, 0, _raw, index, _temp.Length)
        index += _temp.Length

        'Terminatore
        _raw(_raw.Length - 1) = 3       'ETX

        'restituisci il risultato
        Return _raw
    End Function

    ''' <summary>
    ''' A bare acknowledgement has exactly one data byte, ASCII ACK (&amp;H06).
    ''' </summary>
    Public Sub AssertACK()
        If Data.Length <> 1 OrElse Data(0) <> &H6 Then
            Throw New Exception("Era atteso ACK ma non è stato ricevuto")
        End If
    End Sub

    'costruttori
    Public Sub New(ByVal type As Enums.DeviceType, ByVal address As Integer, ByVal command As Integer)
        MyBase.New(type, address, command)
    End Sub
    Public Sub New(ByVal type As Enums.DeviceType, ByVal address As Integer, ByVal command As Integer, ByVal data() As Byte)
        MyBase.New(type, address, command, data)
    End Sub

End Class

''' <summary>
''' Keeps Data and RawData in step: setting either one runs the derived converter to rebuild the
''' other. The base converters return Nothing.
''' </summary>
MustInherit Class Packet

    Private _type As Enums.DeviceType
    Private _address As Integer
    Private _command As Integer
    Private _data As Byte()
    Private _rawData As Byte()

    Public ReadOnly Property Type() As Enums.DeviceType
        Get
            Return _type
        End Get
    End Property

    Public ReadOnly Property Address() As Integer
        Get
            Return _address
        End Get
    End Property

    Public ReadOnly Property Command() As Integer
        Get
            Return _command
        End Get
    End Property

    Public Property Data() As Byte()
        Get
            Return _data
        End Get
        Set(ByVal value As Byte())
            _data = value
            _rawData = OnConvertDataToRawFormat(_data)
        End Set
    End Property

    Public Property RawData() As Byte()
        Get
            Return _rawData
        End Get
        Set(ByVal value As Byte())
            _rawData = value
            ' _rawData is stored before parsing, so if the parse throws it holds the new frame
            ' while _data keeps the old value.
            _data = OnConvertRawFormatToData(_rawData)
        End Set
    End Property

    ''' <summary>
    ''' Gives two uppercase hex characters, high nibble first, e.g. &amp;H3C gives "3C". Each
    ''' call returns a new array.
    ''' </summary>
    Protected Shared Function ByteToASCII(ByVal b As Byte) As Byte()
        Dim tmp(1) As Byte
        Dim c As Byte

        c = b And &HF
        If c > 9 Then
            tmp(1) = c - 10 + Asc("A")
        Else
            tmp(1) = c + Asc("0")
        End If

        c = (b And &HF0) >> 4
        If c > 9 Then
            tmp(0) = c - 10 + Asc("A")
        Else
            tmp(0) = c + Asc("0")
        End If

        Return tmp
    End Function

    ''' <summary>
    ''' Reads b(startIndex) as the high nibble and b(startIndex + 1) as the low nibble. Only 0-9 and
    ''' A-F are accepted, e.g. "3F" gives 63.
    ''' </summary>
    Protected Shared Function ASCIIToByte(ByVal b() As Byte, ByVal startIndex As Integer) As Byte
        Dim c, d As Byte
        Dim f As Byte
        Dim h As Byte

        If b Is Nothing Then
            Throw New Exception("ASCIIToByte: il parametro b non può essere NULL")
        End If

        If b.Length < startIndex + 2 Then
            Throw New Exception("ASCIIToByte: la lunghezza vel vettore b è troppo corta per procedere")
        End If

        f = b(startIndex + 1)
        d = b(startIndex)

        If f >= Asc("0") AndAlso f <= Asc("9") Then
            c = f - Asc("0")
        ElseIf f >= Asc("A") AndAlso f <= Asc("F") Then
            c = f - Asc("A") + 10
        Else
            Throw New Exception("ASCIIToByte: trovata una cifra non esadecimale")
        End If

        If d >= Asc("0") AndAlso d <= Asc("9") Then
            h = d - Asc("0")
        ElseIf d >= Asc("A") AndAlso d <= Asc("F") Then
            h = d - Asc("A") + 10
        Else
            Throw New Exception("ASCIIToByte: trovata una cifra non esadecimale")
        End If

        Return (h << 4) + c
    End Function


    ''' <summary>
    ''' funzione virtuale, di default non fa niente
    ''' dovrebbe essere sovrascritta nella classe derivata
    ''' e implementare la conversione a partire dalla
    ''' struttura di byte (data) presa subito dopo il codice comando.
    ''' Non vengono quindi considerati nella conversione l'indirizzo
    ''' del destinatario ed il codice di comando.
    ''' </summary>
    Protected Overridable Function OnConvertRawFormatToData(ByVal raw() As Byte) As Byte()
        Return Nothing
    End Function

    ''' <summary>
    ''' procedura virtuale, di default non fa niente.
    ''' dovrebbe essere implementata nella classe deribata
    ''' e convertire i byte contenuti nel vettore Data
    ''' in un formato binario che poi verrà suddiviso in bytes
    ''' e scritto nel campo data
    ''' </summary>
    Protected Overridable Function OnConvertDataToRawFormat(ByVal data() As Byte) As Byte()
        Return Nothing
    End Function

    'CORE VIRTUAL METHOD
    '-------------------
    'Metodi virtuali per la scomposizione/composizione dei dati
    'Occorre sovrascrivere la funzione OnConvertRawFormatToData e
    'OnConvertDataToRawFormat


    ''' <summary>
    ''' Cambia l'indirizzo del pacchetto e ricostruisce il binario
    ''' </summary>
    Public Sub ChangeAddress(ByVal newAddress As Integer)
        'cambio l'indirizzo interno
        _address = newAddress
        'ricostriusco il _RawData interno
        Data = Data
    End Sub

    'COSTRUTTORI
    '-----------
    Public Sub New(ByVal type As Enums.DeviceType, ByVal address As Integer, ByVal command As Integer)
        _type = type
        _address = address
        _command = command
        ' This runs the overridable encoder from the base constructor, before any derived
        ' constructor body has run.
        Me.Data = New Byte(-1) {}
    End Sub

    Public Sub New(ByVal type As Enums.DeviceType, ByVal address As Integer, ByVal command As Integer, ByVal data() As Byte)
        _type = type
        _address = address
        _command = command
        Me.Data = data
    End Sub

End Class
