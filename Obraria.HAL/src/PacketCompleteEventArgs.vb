''' <summary>
''' EventArgs evento completamento messaggio
''' </summary>
Public Class PacketCompleteEventArgs
  Inherits EventArgs

#Region "Fields"
  ''' <summary>
  ''' Friend, so code in this library can replace the buffer after the event args are created.
  ''' </summary>
  Friend _receiveBuffer As List(Of Byte)
  Private _request As Request
  Private _isComplete As Boolean
#End Region

#Region "Public properties"
  ''' <summary>
  ''' Array di byte ricevuto
  ''' </summary>
  Public ReadOnly Property ReceiveBuffer() As List(Of Byte)
    Get
      Return _receiveBuffer
    End Get
  End Property

  ''' <summary>
  ''' Request
  ''' </summary>
  Public ReadOnly Property Request() As Request
    Get
      Return _request
    End Get
  End Property

  ''' <summary>
  ''' Indica se il messaggio è completo
  ''' </summary>
  Public Property IsComplete() As Boolean
    Get
      Return _isComplete
    End Get
    Set(ByVal value As Boolean)
      _isComplete = value
    End Set
  End Property
#End Region

#Region "Constructors"
  ''' <summary>
  ''' Crea una nuova istanza di PacketCompleteEventArgs impostando il
  ''' vettore di byte ricevuti dal device
  ''' </summary>
  Public Sub New(ByVal receiveBuffer As List(Of Byte), ByVal req As Request)
    ' The list is shared with the caller, not copied, so handlers see and can change the live
    ' receive buffer.
    Me._receiveBuffer = receiveBuffer
    Me._request = req
    ' Starts False. IsComplete is the only public member handlers can write.
    Me._isComplete = False
  End Sub
#End Region
End Class
