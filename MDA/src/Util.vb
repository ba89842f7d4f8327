Friend Module Util

    ''' <summary>Il testo ASCII dei byte ricevuti dal terminale.</summary>
    Public Function GetString(ByVal bytes As Byte()) As String
        Return System.Text.Encoding.ASCII.GetString(bytes)
    End Function

End Module
