Imports Obraria.Streams
Imports System.ComponentModel

  ''' <summary>
  ''' EventArgs rappresentante un evento di tipo cancellabile
  ''' </summary>
Public Class StreamCancelEventArgs
  Inherits System.ComponentModel.CancelEventArgs
#Region "Fields"

  ''' <summary>
  ''' Cancel comes from CancelEventArgs and starts False. A handler sets it to True to cancel.
  ''' </summary>
  Private _stream As CommunicationStream
#End Region

#Region "Public properties"

  ''' <summary>
  ''' Stream da usare in funzione dell'evento
  ''' </summary>
  ''' <value>Stream da usare per la risposta</value>
  Public ReadOnly Property Stream() As CommunicationStream
    Get
      Return _stream
    End Get
  End Property
#End Region

#Region "Constructors"

  ''' <summary>
  ''' Crea un nuovo evento cancellabile che lavora su uno stream
  ''' </summary>
  ''' <param name="stream">Stream da utilizzare</param>
  Public Sub New(ByVal stream As CommunicationStream)
    ' Stores the stream reference as given; the stream is not opened or checked here.
    Me._stream = stream
  End Sub

#End Region
End Class
