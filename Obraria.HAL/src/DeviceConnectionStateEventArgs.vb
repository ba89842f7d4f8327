''' <summary>
''' EventArgs dello stato della connessione
''' </summary>
Public Class DeviceConnectionStateEventArgs
  Inherits EventArgs

#Region "Fields"
  Private _state As Enums.DeviceConnectionState
#End Region

#Region "Public properties"
  ''' <summary>
  ''' Stato corrente della connessione
  ''' </summary>
  Public ReadOnly Property State() As Enums.DeviceConnectionState
    Get
      Return _state
    End Get
  End Property
#End Region

#Region "Constructors"
  ''' <summary>
  ''' Crea una nuova istanza di DeviceConnectionStateEventArgs impostando
  ''' lo stato
  ''' </summary>
  Public Sub New(ByVal state As Enums.DeviceConnectionState)
    ' The state is fixed at construction and is read-only for handlers.
    Me._state = state
  End Sub

#End Region
End Class
