''' <summary>
''' Risposta associata ad un evento d'errore
''' </summary>
Public Class ExceptionResponse
  Inherits Response
  ''' <summary>
  ''' Every constructor sets this; the message-only overload wraps its text in a new Exception.
  ''' </summary>
  Private _exception As Exception

#Region "Properties"

  ''' <summary>
  ''' Exception associata
  ''' </summary>
  Public ReadOnly Property Exception() As Exception
    Get
      Return _exception
    End Get
  End Property
#End Region

#Region "Constructors"

  Public Sub New(ByVal exception As Exception)
    ' -1 is the same address Message assigns when no device address is given.
    MyBase.New(-1)
    Me._exception = exception
  End Sub

  Public Sub New(ByVal message As String)
    MyBase.New(-1)
    Me._exception = New Exception(message)
  End Sub

  Public Sub New(ByVal exception As Exception, ByVal address As Integer)
    ' Keeps the failing device's address, unlike the other overloads.
    MyBase.New(address)
    Me._exception = exception
  End Sub

#End Region

End Class
