Namespace STK50

	''' <summary>
	''' Richiesta di lettura errori
	''' </summary>
	''' <remarks></remarks>
	Public Class GetErrorsRequest : Inherits STRequest

		''' <summary>
		''' Tipo di response associata
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Overrides ReadOnly Property ResponseType() As System.Type
			Get
				Return GetType(GetErrorsResponse)
			End Get
		End Property

		''' <summary>
		''' Costruisce una nuova istanza
		''' </summary>
		''' <param name="type">Tipo di periferica</param>
		''' <param name="address">Indirizzo periferica</param>
		''' <remarks></remarks>
		Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer)
			' Command letter E without data. GetErrorsResponse expects a single data byte and
			' falls back to UNKNOWN otherwise.
			MyBase.New(type, address, Asc("E"))
		End Sub
	End Class
End Namespace
