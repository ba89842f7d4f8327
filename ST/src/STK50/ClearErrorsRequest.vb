Imports Obraria.HAL

Namespace STK50
	''' <summary>
	''' Request di cancellazione errori
	''' </summary>
	''' <remarks></remarks>
	Public Class ClearErrorsRequest : Inherits STRequest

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
			' Command letter R, sent without data. The reply is parsed by ACKResponse, so any
			' reply other than its two fixed forms counts as failure.
			MyBase.New(type, address, Asc("R"))
		End Sub

	End Class

End Namespace
