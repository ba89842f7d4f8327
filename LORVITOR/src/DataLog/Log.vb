Namespace DataLog
    ''' <summary>Log su cui un oggetto ILoggable scrive i propri dati.</summary>
    Public Class Log
    End Class
End Namespace
