Namespace DataLog
    ''' <summary>Implementa capacit√† di Logging dati.</summary>
    Public Interface ILoggable
        ''' <summary>
        ''' Log instance this object writes its data to; callers may replace it.
        ''' </summary>
        Property Log() As Log
    End Interface
End Namespace
