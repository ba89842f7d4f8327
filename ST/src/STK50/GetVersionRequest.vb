#Region "IN"
#End Region

Namespace STK50
	''' <summary>
	''' Richiesta della versione firmware
	''' </summary>
	''' <remarks></remarks>
	Public Class GetVersionRequest : Inherits STRequest

		''' <summary>
		''' Tipo di response associata
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Overrides ReadOnly Property ResponseType() As System.Type
			Get
				Return GetType(GetVersionResponse)
			End Get
		End Property

		''' <summary>
		''' Costruisce una nuova istanza
		''' </summary>
		''' <param name="type">Tipo di periferica</param>
		''' <param name="address">Indirizzo periferica</param>
		''' <remarks></remarks>
		Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer)
			' Command letter V without data. The reply data is returned as ASCII text, and an
			' empty string means no data came back.
			MyBase.New(type, address, Asc("V"))
		End Sub
	End Class
End Namespace
