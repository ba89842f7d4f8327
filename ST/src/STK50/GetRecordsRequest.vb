Imports Obraria.HAL

Namespace STK50
	''' <summary>
	''' Richiesta di lettura delle ultime 10 registazioni
	''' </summary>
	''' <remarks></remarks>
	Public Class GetRecordsRequest : Inherits STRequest

		''' <summary>
		''' Nasconde o rende visibile il formato del pacchetto provvisorio
		''' </summary>
		Private _ignoreChecksum As Boolean

		''' <summary>
		''' Tipo di response associata
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Overrides ReadOnly Property ResponseType() As System.Type
			Get
				Return GetType(GetRecordsResponse)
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
		''' <remarks></remarks>
		Public Sub New( _
		  ByVal type As ST.Enums.DeviceType, _
		  ByVal address As Integer)
			' Same command letter B as GetAllRecordsRequest. Only the response class differs, and
			' GetRecordsResponse rejects the whole reply on a bad record checksum.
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
			' Kept only as a property. This class does not override GetBytes, so the flag does not
			' alter the outgoing packet.
			_ignoreChecksum = ignoreChecksum
		End Sub

	End Class
End Namespace
