Imports Obraria.HAL

Namespace STK50
	''' <summary>
	''' Request di invio fine trasmissione causali
	''' </summary>
	''' <remarks></remarks>
	Public Class SendEndOfTransmissionRequest : Inherits STRequest

		''' <summary>
		''' Tipo di response associata
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Overrides ReadOnly Property ResponseType() As System.Type
			Get
				Return GetType(ACKResponse)
			End Get
		End Property

		''' <summary>
		''' Costruisce una nuova istanza
		''' </summary>
		''' <param name="type">Tipo di periferica</param>
		''' <param name="address">Indirizzo periferica</param>
		''' <remarks></remarks>
		Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer)
			' Command letter F without data. Success is reported only when the reply matches one
			' of ACKResponse's two fixed forms.
			MyBase.New(type, address, Asc("F"))
		End Sub
	End Class
End Namespace
