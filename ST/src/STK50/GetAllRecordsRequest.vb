Namespace STK50
	''' <summary>
	''' Richiesta di lettura di n registazioni alla volta a partire dalla più recente
	''' </summary>
	''' <remarks></remarks>
	Public Class GetAllRecordsRequest : Inherits STRequest

		''' <summary>
		''' Nasconde o rende visibile il formato del pacchetto 
		''' </summary>
		Private _ignoreChecksum As Boolean

		''' <summary>
		''' Tipo di response associata
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		Public Overrides ReadOnly Property ResponseType() As System.Type
			Get
				Return GetType(GetAllRecordsResponse)
			End Get
		End Property

		''' <summary>
		''' Nasconde o rende visibile il formato del pacchetto 
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property IgnoreChecksum() As Boolean
			Get
				Return _ignoreChecksum
			End Get
			Set(ByVal Value As Boolean)
				_ignoreChecksum = Value
			End Set
		End Property

		''' <summary>
		''' Costruisce una nuova istanza
		''' </summary>
		''' <param name="type">Tipo di periferica</param>
		''' <param name="address">Indirizzo periferica</param>
		Public Sub New( _
		  ByVal type As ST.Enums.DeviceType, _
		  ByVal address As Integer)
			' Uses the same command letter B as GetRecordsRequest. The two differ only in the
			' response class that parses the reply.
			MyBase.New(type, address, Asc("B"))
		End Sub

		''' <summary>
		''' Costruisce una nuova istanza
		''' </summary>
		''' <param name="type">Tipo di periferica</param>
		''' <param name="address">Indirizzo periferica</param>
		''' <param name="ignoreChecksum">Ignora CRC del pacchetto</param>
		''' <remarks></remarks>
		Public Sub New( _
		  ByVal type As ST.Enums.DeviceType, _
		  ByVal address As Integer, _
		  ByVal ignoreChecksum As Boolean)
			MyBase.New(type, address, Asc("B"))
			' The flag is only stored. GetBytes is not overridden here, so the flag never changes
			' the bytes sent.
			_ignoreChecksum = ignoreChecksum
		End Sub
	End Class
End Namespace
