''' <summary>
''' EventArgs evento cambiamento configurazione
''' </summary>
Public Class ConfigEventArgs
  Inherits EventArgs

#Region "Fields"
  Private _config As DeviceConfig
#End Region

#Region "Public properties"
  ''' <summary>
  ''' Nuova configurazione
  ''' </summary>
  Public ReadOnly Property Config() As DeviceConfig
    Get
      Return _config
    End Get
  End Property
#End Region

#Region "Constructors"
  ''' <summary>
  ''' Crea un nuovo ConfigEventArgs impostando la nuova configurazione
  ''' </summary>
  Public Sub New(ByVal config As DeviceConfig)
    ' Stores the reference as passed. Later changes to that config are visible through Config.
    Me._config = config
  End Sub
#End Region
End Class
