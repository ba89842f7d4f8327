#Region "IN"
Imports System.Text
#End Region

Namespace STK50
	''' <summary>
	''' Risposta della richiesta di versione firmware
	''' </summary>
	''' <remarks></remarks>
	Public Class GetVersionResponse : Inherits STResponse

		''' <summary>
		''' Versione firmware 
		''' </summary>
		Private _version As String

		''' <summary>
		''' Restituisce la versione firmware 
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property Version() As String
			Get
				Return _version
			End Get
		End Property

		''' <summary>
		''' Imposta le proprietà che dipendono dal set di bytes ricevuti
		''' </summary>
		''' <param name="args">Set di bytes ricevuti</param>
		''' <remarks></remarks>
		Public Overrides Sub SetProperties(ByVal args As Byte())
			MyBase.SetProperties(args)

			If Data IsNot Nothing AndAlso Data.Length > 0 Then
				' All data bytes are decoded as ASCII, so bytes above 127 become '?'. String.Empty
				' means no data came back, never a real version.
				_version = Encoding.ASCII.GetString(Data)
			Else
				_version = String.Empty
			End If
		End Sub

		''' <summary>
		''' Inizializza una nuova istanza della classe <see cref="GetVersionResponse" />
		''' </summary>
		''' <param name="address">Indirizzo periferica chiamante/richiedente</param>
		''' <remarks></remarks>
		Public Sub New(ByVal address As Integer)
			MyBase.New(address)
		End Sub
	End Class
End Namespace
