Namespace STK50
	''' <summary>
	''' Risposta della richiesta di lettura degli errori
	''' </summary>
	''' <remarks></remarks>
	Public Class GetErrorsResponse : Inherits STResponse

		''' <summary>
		''' Errori rilevati 
		''' </summary>
		Private _errors As Enums.DeviceErrors

		''' <summary>
		''' Restituisce gli errori rilevati dalla periferica STK50
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property Errors() As Enums.DeviceErrors
			Get
				Return _errors
			End Get
		End Property

		''' <summary>
		''' Imposta le proprietà che dipendono dal set di bytes ricevuti
		''' </summary>
		''' <param name="args">Set di bytes ricevuti</param>
		''' <remarks></remarks>
		Public Overrides Sub SetProperties(ByVal args As Byte())
			MyBase.SetProperties(args)

			If Data IsNot Nothing AndAlso Data.Length = 1 Then
				' CType does not check that the value is a defined member, so an unlisted byte is
				' kept as its number. Any length other than one gives UNKNOWN.
				_errors = CType(Data(0), Enums.DeviceErrors)
			Else
				_errors = Enums.DeviceErrors.UNKNOWN
			End If
		End Sub

		''' <summary>
		''' Inizializza una nuova istanza della classe <see cref="GetErrorsResponse" />
		''' </summary>
		''' <param name="address">Indirizzo periferica chiamante/richiedente</param>
		''' <remarks></remarks>
		Public Sub New(ByVal address As Integer)
			MyBase.New(address)
		End Sub
	End Class
End Namespace
