Namespace STK50
	''' <summary>
	''' Richiesta del numero di record presenti
	''' </summary>
	''' <remarks></remarks>
	Public Class GetCountRequest : Inherits STRequest

		''' <summary>
		''' Tipo di response associata
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Overrides ReadOnly Property ResponseType() As System.Type
			Get
				Return GetType(GetCountResponse)
			End Get
		End Property

		''' <summary>
		''' Costruisce una nuova istanza
		''' </summary>
		''' <param name="type">Tipo di periferica</param>
		''' <param name="address">Indirizzo periferica</param>
		''' <remarks></remarks>
		Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer)
			' Command letter N without data. GetCountResponse reads the count from exactly two
			' data bytes and reports 0 for any other length.
			MyBase.New(type, address, Asc("N"))
		End Sub
	End Class
End Namespace
