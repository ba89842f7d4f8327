Namespace Plugin
    ''' <summary>Plugin trovato da PluginManager: l'assembly che lo contiene e il suo tipo.</summary>
    Public Class PluginInfo

        Private _assembly As System.Reflection.Assembly
        Private _type As System.Type

        Public Sub New(ByVal assembly As System.Reflection.Assembly, ByVal type As System.Type)
            _assembly = assembly
            _type = type
        End Sub

        Public ReadOnly Property Type() As System.Type
            Get
                Return _type
            End Get
        End Property

        ''' <summary>Crea una nuova istanza del plugin (costruttore senza parametri).</summary>
        Public Function CreateInstance() As IPlugin
            Return DirectCast(_assembly.CreateInstance(_type.FullName), IPlugin)
        End Function

    End Class
End Namespace
