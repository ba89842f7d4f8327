Namespace Services
    ''' <summary>Rappresenta Gravit√† di stati errore.</summary>
    Public Enum ServiceError
        ''' <summary>
        ''' Values match the Windows service error-control levels, Ignore (0) to Critical (3).
        ''' </summary>
        Ignore = &H0
        Normal = &H1
        [Severe] = &H2
        Critical = &H3
    End Enum
End Namespace
