''' <summary>
''' EventArgs evento di richiesta di parsing del buffer
''' </summary>
Public Class ParseDataEventArgs
  Inherits EventArgs

#Region "Fields"
  ''' <summary>
  ''' Response stays Nothing unless a handler assigns it. It is the only writable public member.
  ''' </summary>
  Private _receiveBuffer As List(Of Byte)
  Private _response As Response
  Private _request As Request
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
  ''' Response ottenuta dal parsing
  ''' </summary>
  Public Property Response() As Response
    Get
      Return _response
    End Get
    Set(ByVal value As Response)
      _response = value
    End Set
  End Property

  ''' <summary>
  ''' Request
  ''' </summary>
  Public ReadOnly Property Request() As Request
    Get
      Return _request
    End Get
  End Property
#End Region

#Region "Constructors"
  ''' <summary>
  ''' Crea una nuova istanza di ParseDataEventArgs impostando il
  ''' vettore di byte ricevuti dal device
  ''' </summary>
  Public Sub New(ByVal receiveBuffer As List(Of Byte), ByVal req As Request)
    ' The receive list is shared with the caller, not copied, so handlers work on the live buffer.
    Me._receiveBuffer = receiveBuffer
    Me._request = req
  End Sub
#End Region
End Class
