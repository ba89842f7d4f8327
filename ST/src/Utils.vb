''' <summary>
''' Byte conversions for the ST frame format: packed BCD to and from binary, one byte to two
''' uppercase ASCII hex characters and back, and byte-array equality checks. ByteToASCII and
''' ASCIIToByte are inverses over uppercase hex; STRequest uses the first to build frames and
''' STResponse uses the second to parse them.
''' </summary>
Module Utils

    ''' <summary>
    ''' Packs a value from 0 to 99 into two BCD nibbles: 45 gives (4 &lt;&lt; 4) + 5 = &amp;H45.
    ''' </summary>
    Public Function BinaryToBCD(ByVal decimalValue As Byte) As Byte
        Return CByte(((decimalValue \ 10) << 4) + decimalValue Mod 10)
    End Function

    ''' <summary>
    ''' Unpacks BCD by weighting the high nibble by ten: &amp;H45 gives 4 * 10 + 5 = 45.
    ''' </summary>
    Public Function BCDToBinary(ByVal bcdValue As Byte) As Byte
        Return CByte((bcdValue >> 4) * 10 + (bcdValue And &HF))
    End Function

    ''' <summary>
    ''' Uppercase hex with the high nibble first, so &amp;H3A gives the bytes of "3A". Each call
    ''' returns a new array.
    ''' </summary>
    Public Function ByteToASCII(ByVal b As Byte) As Byte()
        Dim out(1) As Byte

        Dim t As Byte
        ' The low nibble goes to out(1), the second character; values 10-15 map to 'A'-'F' by
        ' offset from &H41, so &H3A gives 'A' here and '3' from the high nibble.
        t = b And Convert.ToByte("0F", 16)
        If t > 9 Then
            out(1) = CByte(t - 10 + Convert.ToByte("41", 16))
        Else
            out(1) = CByte(t + Convert.ToByte("30", 16))
        End If

        t = (b And Convert.ToByte("F0", 16)) >> 4
        If t > 9 Then
            out(0) = CByte(t - 10 + Convert.ToByte("41", 16))
        Else
            out(0) = CByte(t + Convert.ToByte("30", 16))
        End If

        Return out
    End Function

    ''' <summary>
    ''' Reads two characters starting at startIndex, the first as the high nibble; only '0'-'9' and
    ''' uppercase 'A'-'F' are accepted, so lowercase hex throws. Example: the bytes of "3A" give (3
    ''' &lt;&lt; 4) + 10 = &amp;H3A.
    ''' </summary>
    Public Function ASCIIToByte(ByVal b() As Byte, ByVal startIndex As Integer) As Byte
        Dim out As Byte
        Dim high, low As Byte

        Dim c As Byte

        If b Is Nothing Then Throw New System.NullReferenceException("ASCIIToByte: il parametro b non può essere NULL")

        ' Two bytes must be available from startIndex onward.
        If b.Length < startIndex + 2 Then Throw New Exception("ASCIIToByte: la lunghezza vel vettore b è troppo corta per procedere")

        c = b(startIndex + 1)
        out = b(startIndex)

        If c >= Convert.ToByte("30", 16) AndAlso c <= Convert.ToByte("39", 16) Then
            low = CByte(c - Convert.ToByte("30", 16))
        ElseIf c >= Convert.ToByte("41", 16) AndAlso c <= Convert.ToByte("46", 16) Then
            low = CByte(c - Convert.ToByte("41", 16) + 10)
        Else
            Throw New Exception("ASCIIToByte: trovata una cifra non esadecimale")
        End If

        If out >= Convert.ToByte("30", 16) AndAlso out <= Convert.ToByte("39", 16) Then
            high = CByte(out - Convert.ToByte("30", 16))
        ElseIf out >= Convert.ToByte("41", 16) AndAlso out <= Convert.ToByte("46", 16) Then
            high = CByte(out - Convert.ToByte("41", 16) + 10)
        Else
            Throw New Exception("ASCIIToByte: trovata una cifra non esadecimale")
        End If

        Return CByte((high << 4) + low)
    End Function

    ''' <summary>
    ''' Equal means the same length and the same bytes in order, so two empty arrays are equal; a
    ''' Nothing argument throws when its Length is read.
    ''' </summary>
    Public Function CompareByteArray(ByVal ba1() As Byte, ByVal ba2() As Byte) As Boolean
        If ba1.Length <> ba2.Length Then Return False
        For idx As Integer = 0 To ba1.Length - 1
            If ba1(idx) <> ba2(idx) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Tests whether searchForVector occurs in lookInVector at startIndex; if count differs from
    ''' its length the result is False, and a range past the end of lookInVector throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Function CompareByteArray(ByVal searchForVector() As Byte, ByVal lookInVector() As Byte, ByVal startIndex As Integer, ByVal count As Integer) As Boolean
        If count <> searchForVector.Length Then Return False
        For idx As Integer = 0 To searchForVector.Length - 1
            If searchForVector(idx) <> lookInVector(idx + startIndex) Then Return False
        Next
        Return True
    End Function


End Module
