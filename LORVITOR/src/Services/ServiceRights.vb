Namespace Services
    ''' <summary>Rappresenta diritti utente su servizio.</summary>
    <Flags()> Public Enum ServiceRights As Integer
        ''' <summary>Richiedere configurazione servizio.</summary>
        QueryConfig = 1
        ''' <summary>Richiedere modifica configurazione servizio.</summary>
        ChangeConfig = 2
        ''' <summary>Richiede stato servizio.</summary>
        QueryStatus = 4
        ''' <summary> Richiede enumerazione dipendenti servizio. </summary>
        EnumerateDependants = 8
        ''' <summary> Richiede avvio servizio. </summary>
        Start = 16
        ''' <summary> Richiede arresto servizio. </summary>
        [Stop] = 32
        ''' <summary> Richiede messa in pausa o ripristino esecuzione servizio. </summary>
        PauseContinue = 64
        ''' <summary> Richiedere informazioni servizio. </summary>
        Interrogate = 128
        ''' <summary> Richiede invio comandi utente al servizio. </summary>
        UserDefinedControl = 256
        ''' <summary> Richiedere eliminazione servizio. </summary>
        Delete = &H10000
        ''' <summary> Maschera standard. </summary>
        StandardRightsRequired = &HF0000
        ''' <summary> Richiede tutti i diritti.</summary>
        AllAccess = ServiceRights.QueryConfig Or ServiceRights.ChangeConfig Or _
                         ServiceRights.QueryStatus Or ServiceRights.EnumerateDependants Or _
                         ServiceRights.Start Or ServiceRights.Stop Or _
                         ServiceRights.PauseContinue Or ServiceRights.Interrogate Or _
                         ServiceRights.UserDefinedControl Or ServiceRights.StandardRightsRequired
    End Enum
End Namespace
