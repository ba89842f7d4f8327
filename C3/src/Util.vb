Imports System.Text
Module Util

    ''' <summary>
    ''' Keeps printable ASCII, space, tab, CR, LF and bytes A1 to FF; other control bytes are
    ''' dropped.
    ''' </summary>
    Public Function IsPrint(b As Byte) As Boolean

        Return (b >= &H21 AndAlso b <= &H7E) OrElse b = &H20 OrElse b = &HD OrElse b = &HA OrElse b = &H9 OrElse (b >= &HA1 AndAlso b <= &HFF)

    End Function

    Public Function GetString(buf As Byte()) As String

        ' Each call uses its own builder, so concurrent calls do not interfere.
        Dim sb As New StringBuilder
        For Each b As Byte In buf
            If IsPrint(b) Then
                ' Each byte becomes the character with the same code.
                sb.Append(Convert.ToChar(b))
            End If
        Next

        Return sb.ToString

    End Function


End Module
