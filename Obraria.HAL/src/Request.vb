''' <summary>
''' Classe base per tutte le richieste
''' </summary>
Public MustInherit Class Request
  Inherits Message
  Public MustOverride ReadOnly Property ResponseType() As Type
  Public MustOverride Function GetBytes() As Byte()

#Region "Constructors"

  ''' <summary>
  ''' Crea una nuova istanza di Request impostando l'indirizzo del
  ''' device sorgente
  ''' </summary>
  ''' <param name="address">Indirizzo del device</param>
  Public Sub New(ByVal address As Integer)
    MyBase.New(address)
  End Sub

#End Region

#Region "Public methods"

  Public Function CreateResponse() As Response
    ' ResponseType must derive from Response and have a public constructor taking one Integer
    ' address. Otherwise Activator or CType throws.
    Return CType(Activator.CreateInstance(ResponseType, Address), Response)
  End Function

#End Region
End Class
