Namespace Enums
  ''' <summary>
  ''' Stato della connessione
  ''' </summary>
  Public Enum DeviceConnectionState
    ''' <summary>
    ''' Fase di apertura
    ''' </summary>
    Opening
    ''' <summary>
    ''' Stato aperto
    ''' </summary>
    Opened
    ''' <summary>
    ''' Fase di chiusura
    ''' </summary>
    Closing
    ''' <summary>
    ''' Stato chiuso
    ''' </summary>
    Closed
    ''' <summary>
    ''' Stato di connessione persa
    ''' </summary>
    Lost
    ''' <summary>
    ''' Connessione interrotta dal dispositivo remoto
    ''' </summary>
    Disconnected
    ''' <summary>
    ''' Modem senza segnale di rete
    ''' </summary>
    NoMobilePhoneSignal
    ''' <summary>
    ''' Connessione persa, in attesa di riaprirla
    ''' </summary>
    Reconnecting
  End Enum
End Namespace
