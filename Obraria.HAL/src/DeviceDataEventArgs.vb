''' <summary>
''' EventArgs dati ricevuti
''' </summary>
Public Class DeviceDataEventArgs
  Inherits EventArgs

#Region "Fields"
  Private _buffer() As Byte
#End Region

#Region "Public properties"
  ''' <summary>
  ''' Array di byte ricevuto
  ''' </summary>
  Public ReadOnly Property Buffer() As Byte()
    Get
      Return _buffer
    End Get
  End Property
#End Region

#Region "Constructors"
  ''' <summary>
  ''' Crea una nuova istanza di DeviceDataEventArgs impostando il
  ''' vettore di byte ricevuti dal device
  ''' </summary>
  Public Sub New(ByVal buffer As Byte())
    ' Stores the caller's array itself, not a copy, so changes made by the sender or by handlers
    ' are seen by all.
    Me._buffer = buffer
  End Sub
#End Region
End Class
