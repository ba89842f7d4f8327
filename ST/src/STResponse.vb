Public MustInherit Class STResponse
    Inherits Obraria.HAL.Response

    Private _ignoreChecksum As Boolean
    Public Property IgnoreChecksum() As Boolean
        Get
            Return _ignoreChecksum
        End Get
        Set(ByVal value As Boolean)
            _ignoreChecksum = value
        End Set
    End Property

    Private _data() As Byte
    Public ReadOnly Property Data() As Byte()
        Get
            Return _data
        End Get
    End Property

    'Estrae sola la parte di payload
    Protected Function OnConvertRawFormatToData(ByVal raw() As Byte) As Byte()

        'Manipolo i dati secondo necessità
        If raw Is Nothing Then Return New Byte() {}

        'Creo un array temporaneo contenente i dati ricevuti non filtrati dal rumore
        Dim tempRaw As New List(Of Byte)
        ' Bytes other than hex digits, STX and EOT are dropped before the length check, so noise
        ' on the line does not shift the fields.
        For idx As Integer = 0 To raw.Length - 1
            If CharType.IsCharType(raw(idx), CharType.CharTypes.HexadecimalDigit) OrElse raw(idx) = Enums.ControlChars.STX OrElse raw(idx) = Enums.ControlChars.EOT Then
                tempRaw.Add(raw(idx))
            End If
        Next
        raw = tempRaw.ToArray()

        'M# e M# caratteri esadecimali + Start Of Text + Ind1 + Ind2 + Checksum + !Checksum + Carattere EOT
        If raw.Length Mod 2 = 0 AndAlso raw.Length >= 10 Then
        Else
            Throw New Exception("STResponse.OnConvertRawFormatToData: il vettore ricevuto come argomento non sembra essere una pacchetto valido")
        End If

        Dim ptr As Integer = 0
        Dim checksum, value, tempChkSum As Byte
        Dim res() As Byte
        checksum = 0
        ' An n-byte frame carries (n - 10) / 2 payload bytes. With the even-length check that
        ' means at least 10 bytes, and 14 bytes give ReDim res(1), which is two bytes.
        If raw.Length = 10 Then
            'Caso di comando senza risposta
            ReDim res(-1)
        Else
            'Carattere Stringa + Numero Caratteri
            ReDim res((raw.Length - 11) \ 2)
        End If

        'Lettura carattere di intestazione
        If raw(ptr) = Enums.ControlChars.STX = False Then
            Throw New Exception("Manca il byte di intestazione del pacchetto")
        End If
        ptr += 1

        'Lettura del tipo di dispositivo (2 bytes -> 1 byte)
        value = Utils.ASCIIToByte(raw, ptr)
        ptr += 2

        checksum = checksum Xor value

        'Lettura dell'indirizzo (2 bytes -> 1 byte)
        value = Utils.ASCIIToByte(raw, ptr)
        ptr += 2

        checksum = checksum Xor value

        'Lettura delle stringhe ricevute
        For i As Integer = 0 To res.Length - 1
            res(i) = Utils.ASCIIToByte(raw, ptr)
            ptr += 2

            checksum = checksum Xor res(i)
        Next

        tempChkSum = Utils.ASCIIToByte(raw, ptr)
        ptr += 2

        ' Each checksum field passes if it equals either the XOR or its complement, so their order
        ' is not enforced. IgnoreChecksum skips only these comparisons, and non-hex checksum
        ' characters still throw.
        If tempChkSum <> checksum AndAlso tempChkSum <> CByte(Not checksum) Then
            If _ignoreChecksum = False Then
                Throw New Exception("Checksum Errato")
            End If
        End If

        tempChkSum = Utils.ASCIIToByte(raw, ptr)
        ptr += 2

        If tempChkSum <> checksum AndAlso tempChkSum <> CByte(Not checksum) Then
            If _ignoreChecksum = False Then
                Throw New Exception("Checksum Errato")
            End If
        End If

        'Lettura carattere di terminazione
        If raw(ptr) = Enums.ControlChars.EOT = False Then
            Throw New Exception("Manca il terminatore del pacchetto")
        End If

        Return res
    End Function

    ''' <summary>
    ''' A malformed frame throws here, which leaves Data unchanged.
    ''' </summary>
    Public Overrides Sub SetProperties(ByVal args() As Byte)
        _data = OnConvertRawFormatToData(args)
    End Sub

    Public Sub New(ByVal address As Integer)
        MyBase.New(address)
    End Sub

    Public Sub New(ByVal address As Integer, ByVal ignoreChecksum As Boolean)
        MyBase.New(address)
        _ignoreChecksum = ignoreChecksum
    End Sub

End Class
