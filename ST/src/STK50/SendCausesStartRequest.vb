Namespace STK50
	''' <summary>
	''' Richiesta di inizio invio delle causali
	''' </summary>
	''' <remarks></remarks>
	Public Class SendCausesStartRequest : Inherits STRequest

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
			' Command letter G without data. The reply is acknowledged through ACKResponse's two
			' fixed reply forms.
			MyBase.New(type, address, Asc("G"))
		End Sub
	End Class
End Namespace
