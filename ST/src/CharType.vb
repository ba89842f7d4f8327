''' <summary>
''' Sorts single bytes into ASCII character classes through a 256-entry table of bit flags that
''' IsCharType fills on its first call; the CharTypes enum gives the bit masks, and a query is true
''' when the byte shares any bit with the mask, so combined masks such as AlphaNumericChar (&amp;H7)
''' match letters or digits.
''' </summary>
Module CharType

    Private cTypes(255) As Integer

    Function IsCharType(ByVal c As Byte, ByVal CharType As CharTypes) As Boolean
        Dim b As Integer

        ' Byte 0 gets the Space bit below, so a nonzero cTypes(0) marks the table as already
        ' filled.
        If cTypes(0) = 0 Then

            For b = Asc("A") To Asc("Z")
                cTypes(b) = 1
            Next
            For b = Asc("a") To Asc("z")
                cTypes(b) = 2
            Next
            For b = Asc("0") To Asc("9")
                ' &H1C is the DecimalDigit, sign/separator and hex bits together.
                cTypes(b) = &H1C
            Next

            'they belongs also to DecimalNumber and NumericChar
            cTypes(Asc("+")) = &H8
            cTypes(Asc("-")) = &H8
            cTypes(Asc(".")) = &H8

            For Each b In New Integer() {Asc("A"), Asc("B"), Asc("C"), Asc("D"), Asc("E"), Asc("F"), Asc("a"), Asc("b"), Asc("c"), Asc("d"), Asc("e"), Asc("f")}
                cTypes(b) = cTypes(b) Or &H10
            Next

            For Each b In New Integer() {0, 9, 10, 13, 32}
                cTypes(b) = cTypes(b) Or &H20
            Next

            For Each b In New Integer() {Asc("."), Asc(","), Asc(";"), Asc(":"), Asc("?"), Asc("!"), Asc("-"), Asc(ChrW(39)), Asc("("), Asc(")"), Asc("{"), Asc("}")}
                cTypes(b) = cTypes(b) Or &H40
            Next

        End If

        Return (cTypes(CInt(c)) And CharType) <> 0

    End Function

    <Flags()> _
    Enum CharTypes As Byte
        UpperCaseLetter = &H1
        LowerCaseLetter = &H2
        AlphaChar = &H3
        DecimalDigit = &H4
        AlphaNumericChar = &H7  'as in Regex{w}, i.e. like isalpha() + isdigit() + _
        DecimalDigitOrDecimalSeparatorOrSign = &H8
        HexadecimalDigit = &H10
        Space = &H20
        Punctuation = &H40
    End Enum

End Module
