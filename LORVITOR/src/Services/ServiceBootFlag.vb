Namespace Services
    ''' <summary>Rappresenta opzioni avvio servizio</summary>
    Public Enum ServiceBootFlag
        ''' <summary>Avvio normale.</summary>
        Start = &H0
        ''' <summary>Deve avviare driver.</summary>
        SystemStart = &H1
        ''' <summary>Lancato automaticamente.</summary>
        AutoStart = &H2
        ''' <summary>Lancato solo su chiamata.</summary>
        DemandStart = &H3
        ''' <summary>Disabilitato.</summary>
        Disabled = &H4
    End Enum
End Namespace
