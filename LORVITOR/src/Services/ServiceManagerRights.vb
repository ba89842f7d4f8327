Namespace Services
    ''' <summary>Rappresenta diritti utente sul Service Control Manager.</summary>
    <Flags()> Public Enum ServiceManagerRights As Integer
        ''' <summary> Permette connessione </summary>
        Connect = &H1
        ''' <summary> Permette creazione nuovo servizio </summary>
        CreateService = &H2
        ''' <summary> Permette eneumerazione servizi </summary>
        EnumerateService = &H4
        ''' <summary> Permette la ciclo vita servizio </summary>
        Lock = &H8
        ''' <summary> Richiede stato database ciclo vita </summary>
        QueryLockStatus = &H10
        ''' <summary> Richiede permessi modifica configurazione avvio servizio </summary>
        ModifyBootConfig = &H20
        ''' <summary> Maschera standard </summary>
        StandardRightsRequired = &HF0000
        ''' <summary> Permetti tutto </summary>
        AllAccess = ServiceManagerRights.StandardRightsRequired Or ServiceManagerRights.Connect Or ServiceManagerRights.CreateService Or _
                        ServiceManagerRights.EnumerateService Or ServiceManagerRights.Lock Or ServiceManagerRights.QueryLockStatus Or ServiceManagerRights.ModifyBootConfig
    End Enum
End Namespace
