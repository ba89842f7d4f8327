''' <summary>
''' Risposta associata ad un valore di tipo variabile
''' </summary>
Public Class ObjectResponse
  Inherits Response

  Private _result As Object

#Region "Properties"

  ''' <summary>
  ''' Valore associato alla risposta
  ''' </summary>
  Public Property Result() As Object
    Get
      Return _result
    End Get
    Set(ByVal value As Object)
      _result = value
    End Set
  End Property

  ''' <summary>
  ''' Only calls the base method, which does nothing, so the bytes never reach Result.
  ''' </summary>
  Public Overrides Sub SetProperties(ByVal args() As Byte)
    MyBase.SetProperties(args)
  End Sub

#End Region

#Region "Constructors"

  ''' <summary>
  ''' Crea una nuova istanza di ObjectResponse impostando il valore di result
  ''' </summary>
  ''' <param name="obj">Oggetto associato ad una risposta</param>
  Public Sub New(ByVal obj As Object)
    ' Address is 0 here, not the -1 used for no address elsewhere.
    MyBase.New(0)
    Me._result = obj
  End Sub

#End Region
End Class
