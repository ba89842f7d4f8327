Namespace Services
    ''' <summary>Rappresenta stato servizio.</summary>
    Public Enum ServiceState
        ''' <summary> Stato sconosciuto.</summary>
        Unknown = -1
        ''' <summary> Specificato servizio non trovato.</summary>
        NotFound = 0
        ''' <summary> Servizio non eseguito.</summary>
        [Stop] = 1
        ''' <summary> Servizio eseguito.</summary>
        Run = 2
        ''' <summary>Servizio in fase di arresto.</summary>
        Stopping = 3
        ''' <summary>Servizio in fase di avvio.</summary>
        Starting = 4
    End Enum
End Namespace
