Namespace Plugin
    ''' <summary>
    ''' Host side of the plugin contract; each plugin is handed in through Register.
    ''' </summary>
    Public Interface IPluginHost
        ''' <summary> Registra plugin. </summary>
        Sub Register(ByVal plg As IPlugin)
    End Interface
End Namespace
