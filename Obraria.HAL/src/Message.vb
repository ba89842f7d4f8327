''' <summary>
''' Classe base di tutti i messaggi
''' </summary>
Public MustInherit Class Message
  ''' <summary>
  ''' Set only by the constructors. A value of -1 means no address.
  ''' </summary>
  Private _address As Integer
  Private _contents As Byte()

#Region "Public properties"

  ''' <summary>
  ''' Indirizzo del dispositivo sorgente dell'evento
  ''' </summary>
  Public ReadOnly Property Address() As Integer
    Get
      Return _address
    End Get
  End Property

  ''' <summary>
  ''' Contenuto del messaggio
  ''' </summary>
  Public Overridable Property Contents() As Byte()
    Get
      ' Nothing until the setter runs. Returns the stored array itself, so callers can change its
      ' bytes.
      Return _contents
    End Get
    Set(ByVal value As Byte())
      ' Stores a copy, so later changes to the caller's array do not affect the message.
      If value IsNot Nothing AndAlso value.Length > 0 Then
        _contents = New Byte(value.Length - 1) {}
        Array.Copy(value, _contents, value.Length)
      Else
        ' New Byte(-1) {} is a zero-length array, so Nothing or empty input leaves Contents
        ' non-Nothing.
        _contents = New Byte(-1) {}
      End If
    End Set
  End Property

#End Region

#Region "Constructors"

  ''' <summary>
  ''' Crea una nuova istanza di Message impostando l'indirizzo del
  ''' device sorgente
  ''' </summary>
  ''' <param name="address">Indirizzo del device</param>
  Public Sub New(ByVal address As Integer)
    Me._address = address
  End Sub

  ''' <summary>
  ''' Crea una nuova istanza di Message senza indirizzo
  ''' </summary>
  Public Sub New()
    Me._address = -1
  End Sub

#End Region

End Class
