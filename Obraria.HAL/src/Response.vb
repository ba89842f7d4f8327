''' <summary>
''' Classe base per tutte le risposte
''' </summary>
Public MustInherit Class Response
  Inherits Message

#Region "Constructors"

  ''' <summary>
  ''' Crea una nuova istanza di Response impostando l'indirizzo del
  ''' device sorgente
  ''' </summary>
  ''' <param name="address">Indirizzo del device sorgente</param>
  Public Sub New(ByVal address As Integer)
    MyBase.New(address)
  End Sub

#End Region
#Region "Public methods"
  ''' <summary>
  ''' Does nothing here. Subclasses that parse raw bytes override it.
  ''' </summary>
  Public Overridable Sub SetProperties(ByVal args As Byte())

  End Sub
#End Region
End Class
