#Region "IN"
Imports ST.Utils
#End Region

Namespace STK50
	''' <summary>
	''' Risposta della richiesta di numero di record
	''' </summary>
	''' <remarks></remarks>
	Public Class GetCountResponse : Inherits STResponse

		''' <summary>
		''' Numero registrazione 
		''' </summary>
		Private _count As Integer

		''' <summary>
		''' Restituisce o imposta il numero di registrazioni
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property Count() As Integer
			Get
				Return _count
			End Get
			Set(ByVal Value As Integer)
				_count = Value
			End Set
		End Property

		''' <summary>
		''' Imposta le proprietà che dipendono dal set di bytes ricevuti
		''' </summary>
		''' <param name="args">Set di bytes ricevuti</param>
		''' <remarks></remarks>
		Public Overrides Sub SetProperties(ByVal args As Byte())
			MyBase.SetProperties(args)

			' Exactly two data bytes hold four decimal digits, one per nibble: {&H12, &H34} gives
			' 1234. Any other length yields 0, the same as an empty terminal.
			If Data IsNot Nothing AndAlso Data.Length = 2 Then
				'2-46-46-*-30-32-46-39-31-30-41-3

				_count = (Data(0) >> 4) * 1000 + (Data(0) And &HF) * 100 + (Data(1) >> 4) * 10 + (Data(1) And &HF)
			Else
				_count = 0
			End If
		End Sub

		''' <summary>
		''' Inizializza una nuova istanza della classe <see cref="GetCountResponse" />
		''' </summary>
		''' <param name="address">Indirizzo periferica chiamante/richiedente</param>
		''' <remarks></remarks>
		Public Sub New(ByVal address As Integer)
			MyBase.New(address)
		End Sub
	End Class
End Namespace
