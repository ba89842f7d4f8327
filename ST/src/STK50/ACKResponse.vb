#Region "IN"
Imports ST.Utils
#End Region

Namespace STK50
	''' <summary>
	''' Risposta di acknowledge OK o errore
	''' </summary>
	''' <remarks></remarks>
	Public Class ACKResponse : Inherits STResponse

		''' <summary>
		''' VAlore indicante il successo dell'operazione o meno 
		''' </summary>
		Private _success As Boolean

		''' <summary>
		''' Restituisce il valore indicante il successo dell'operazione
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property Success() As Boolean
			Get
				Return _success
			End Get
		End Property

		''' <summary>
		''' Imposta le proprietà che dipendono dal set di bytes ricevuti
		''' </summary>
		''' <param name="args">Set di bytes ricevuti</param>
		''' <remarks></remarks>
		Public Overrides Sub SetProperties(ByVal args As Byte())

			'Struttura di un acknowledge OK
			'2-46-46-46-46-30-36-46-39-30-36-3


			Static _ackOK130906 As Byte() = _
				New Byte() {&H2, &H46, &H46, &H46, &H46, &H30, &H36, &H46, &H39, &H30, &H36, &H3}

			' Static locals in an instance method are kept per instance, so each table is built
			' once per ACKResponse.
			Static _ackOK130908 As Byte() = _
				New Byte() {&H2, &H46, &H46, &H46, &H46, &H30, &H36, &H30, &H36, &H46, &H39, &H3}

			' Success only when args matches one of the two forms. MyBase.SetProperties is not
			' called, so the result rests on the raw bytes alone.
			If args Is Nothing Then
				_success = False
			Else

				_success = CompareByteArray(args, _ackOK130906)
				If Not _success Then
					_success = CompareByteArray(args, _ackOK130908)
				End If
			End If
		End Sub

		''' <summary>
		''' Inizializza una nuova istanza della classe <see cref="ACKResponse" />
		''' </summary>
		''' <param name="address">Indirizzo periferica chiamante/richiedente</param>
		''' <remarks></remarks>
		Public Sub New(ByVal address As Integer)
			MyBase.New(address)
		End Sub

	End Class
End Namespace
