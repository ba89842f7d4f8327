''' <summary>
''' Base class for requests to STK50, STA50 and STC50 devices: it holds the device type, an optional
''' command byte and a payload, and GetBytes turns them into an ASCII-hex frame. The frame is
''' rebuilt from the current fields on each call, so Data may be set after construction and before
''' sending. The layout is STX, then the type, the address, the optional command and each data byte
''' as two uppercase hex characters each, then the XOR checksum and its bitwise complement, then
''' EOT. The address comes from the base Request and must fit in a byte.
''' </summary>
Public MustInherit Class STRequest
    Inherits Obraria.HAL.Request

    Private _type As Enums.DeviceType
    Public ReadOnly Property Type() As Enums.DeviceType
        Get
            Return _type
        End Get
    End Property


    ''' <summary>
    ''' Puo essere una funzione o un numero, dipende dal campo
    ''' </summary>
    ''' <remarks></remarks>
    Private _command As Integer
    Public ReadOnly Property Command() As Integer
        Get
            Return _command
        End Get
    End Property


    ''' <summary>
    ''' Dati da trasmettere
    ''' </summary>
    ''' <remarks></remarks>
    Private _data As Byte()
    Public Property Data() As Byte()
        Get
            Return _data
        End Get
        Set(ByVal value As Byte())
            _data = value
        End Set
    End Property


    ''' <param name="type">Indica il tipo di dispositivo</param>
    Public Sub New(ByVal type As Enums.DeviceType, ByVal address As Integer)
        MyBase.New(address)
        _type = type
        ' -1 means "no command"; any negative value makes the frame leave out the command field.
        _command = -1
        _data = Nothing
    End Sub

    ''' <param name="type">Indica il tipo di dispositivo</param>
    Public Sub New(ByVal type As Enums.DeviceType, ByVal address As Integer, ByVal command As Integer)
        MyBase.New(address)
        _type = type
        _command = command
        _data = Nothing
    End Sub

    ''' <param name="type">Indica il tipo di dispositivo</param>
    Public Sub New(ByVal type As Enums.DeviceType, ByVal address As Integer, ByVal command As Integer, ByVal data() As Byte)
        MyBase.New(address)
        _type = type
        _command = command
        _data = data
    End Sub

    ''' <summary>
    ''' For n data bytes the frame is 2n + 10 bytes long, or 2n + 12 with a command. Example: STK50
    ''' (3) at address 1, with no command and no data, gives STX "03" "01" "02" "FD" EOT, since 3
    ''' Xor 1 = 2 and Not 2 = &amp;HFD.
    ''' </summary>
    Private Function OnConvertDataToRawFormat(ByVal data() As Byte) As Byte()
        Dim i As Integer = 0
        If Not data Is Nothing Then
            i = data.Length
        End If

        Dim checksum As Byte = 0
        Dim raw_idx As Integer = 0
        Dim raw_res() As Byte

        If Command < 0 Then
            ' STX + type(2) + address(2) + checksum(2) + complement(2) + EOT = 10, plus two
            ' characters per data byte; the ReDim bound is the length minus one.
            ReDim raw_res(i * 2 + 7 + 3 - 1)
        Else
            'Se e presente il comando allora la lunghezza e: valore del comando(1 byte -> 2 caratteri esadecimali) + numero dei dati(1 bytes -> 2 caratteri esadecimali)
            ReDim raw_res(i * 2 + 7 + 3 + 2 - 1)
        End If


        Dim tempArray() As Byte

        '1) Header
        raw_res(raw_idx) = Enums.ControlChars.STX
        raw_idx += 1


        '2-3) Tipo apparecchiature/funzione e indirizzo
        tempArray = ByteToASCII(CByte(Me.Type))
        Array.Copy(tempArray, 0, raw_res, raw_idx, tempArray.Length)
        raw_idx += tempArray.Length
        ' The checksum XORs the binary values, not the hex characters written into the frame.
        checksum = checksum Xor CByte(Me.Type)

        tempArray = ByteToASCII(CByte(Me.Address))
        Array.Copy(tempArray, 0, raw_res, raw_idx, tempArray.Length)
        raw_idx += tempArray.Length
        checksum = checksum Xor CByte(Me.Address)


        '4) Funzione o Comando
        If Command >= 0 Then
            ' CByte throws OverflowException for a command above 255, so a command must fit in one
            ' byte.
            tempArray = ByteToASCII(CByte(Command))
            Array.Copy(tempArray, 0, raw_res, raw_idx, tempArray.Length)
            raw_idx += tempArray.Length
            checksum = checksum Xor CByte(Command)
        End If

        '5) Numero caratteri e dati
        For i1 As Integer = 0 To i - 1
            ' When data is Nothing, i is 0, so this loop never runs and data is never indexed.
            tempArray = ByteToASCII(data(i1))
            Array.Copy(tempArray, 0, raw_res, raw_idx, tempArray.Length)
            raw_idx += tempArray.Length
            checksum = checksum Xor data(i1)
        Next

        tempArray = ByteToASCII(checksum)
        Array.Copy(tempArray, 0, raw_res, raw_idx, tempArray.Length)
        raw_idx += tempArray.Length

        ' STResponse accepts either the checksum or its complement in each of the two slots.
        tempArray = ByteToASCII(CByte(Not checksum))
        Array.Copy(tempArray, 0, raw_res, raw_idx, tempArray.Length)
        raw_idx += tempArray.Length

        '6) Terminatore
        raw_res(raw_res.Length - 1) = Enums.ControlChars.EOT

        Return raw_res
    End Function

    ''' <summary>
    ''' Each call allocates a new frame from the current Type, Address, Command and Data.
    ''' </summary>
    Public Overrides Function GetBytes() As Byte()
        Return OnConvertDataToRawFormat(_data)
    End Function

End Class
