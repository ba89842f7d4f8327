''' <summary>
''' CRC-16/CCITT (polinomio &amp;H1021, valore iniziale &amp;HFFFF, senza riflessione) sul testo
''' ASCII dei campi: lo calcolano le richieste e con lo stesso si verificano le risposte.
''' </summary>
Public NotInheritable Class Crc16Ccitt

    Public Shared Function ComputeChecksum(ByVal data As String) As UInt16
        Dim crc As Integer = &HFFFF
        For Each b As Byte In System.Text.Encoding.ASCII.GetBytes(data)
            crc = crc Xor (CInt(b) << 8)
            For i As Integer = 1 To 8
                If (crc And &H8000) <> 0 Then crc = ((crc << 1) Xor &H1021) And &HFFFF Else crc = (crc << 1) And &HFFFF
            Next
        Next
        Return CUShort(crc)
    End Function

End Class
