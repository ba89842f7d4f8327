Namespace Plugin
    ''' <summary> Interfaccia di gestione Plugins. </summary>
    Public Interface IPlugin
        ''' <summary>Nome plugin</summary>
        ReadOnly Property Name() As String
        ''' <summary>Autore plugin</summary>
        ReadOnly Property Author() As String
        ''' <summary>Versione plugin</summary>
        ReadOnly Property Version() As String
        ''' <summary>Descrizione plugin</summary>
        ReadOnly Property Description() As String

        ''' <summary>Riferimento base gestione plugins</summary>
        Property Host() As IPluginHost

        ''' <summary>Inizializza plugin</summary>
        Sub Initialize()

        ''' <summary>Rilascia risorse plugin</summary>
        Sub Dispose()

        ''' <summary> Configura plugin. </summary>
        Sub Configure(ByVal ParamArray params() As Object)
    End Interface
End Namespace
