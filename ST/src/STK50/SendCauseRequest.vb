#Region "IN"
Imports ST.Utils
Imports System.Text
#End Region

Namespace STK50
	''' <summary>
	''' Richiesta di invio della descrizione causale 
	''' </summary>
	''' <remarks></remarks>
	Public Class SendCauseRequest : Inherits STRequest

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
		''' Stringa facoltativa
		''' </summary>
		Private _text As String

		''' <summary>
		''' Valore facoltativo (standard '00' o personalizzato DD con DD compreso da 01 a 63)
		''' </summary>
		Private _textIndex As Integer

		''' <summary>
		''' Costruttore di una linea vuota
		''' </summary>
		''' <param name="type">Tipo di periferica</param>
		''' <param name="address">Indirizzo periferica</param>
		''' <remarks></remarks>
		Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer)
			' Empty line: command byte and index &HFF and a fixed text instead of a caller text.
			MyBase.New(type, address, &HFF)
			_text = "00FFFFFFFFFFFFFF"
			_textIndex = &HFF
		End Sub

		''' <summary>
		''' Costruisce una nuova istanza, specificando la causale e il codice
		''' </summary>
		''' <param name="type">Tipo di periferica</param>
		''' <param name="address">Indirizzo periferica</param>
		''' <param name="code">Codice causale</param>
		''' <param name="text">Descrizione causale</param>
		''' <remarks></remarks>
		Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer, ByVal code As Integer, ByVal text As String)
			' The code becomes both the base command byte and TextIndex. GetBytes builds the frame
			' itself and never calls MyBase.GetBytes.
			MyBase.New(type, address, code)

			_text = text
			_textIndex = code
		End Sub

		''' <summary>
		''' Restituisce la stringa facoltativa
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property Text() As String
			Get
				Return _text
			End Get
			Set(ByVal Value As String)
				_text = Value
			End Set
		End Property

		''' <summary>
		''' Restituisce il valore facoltativo
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property TextIndex() As Integer
			Get
				Return _textIndex
			End Get
			Set(ByVal Value As Integer)
				_textIndex = Value
			End Set
		End Property

		''' <summary>
		''' Restituisce la struttura di bytes che rappresenta la richiesta da trasmettere nel canale di comunicazione 
		''' </summary>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Overrides Function GetBytes() As Byte()
			Dim packet As Byte()
			Dim i As Integer
			Dim temp As Byte()
			Dim index As Integer
			Dim text As Byte()
			Dim checksum As Byte
			Dim textValue As String

			' The packet is 44 bytes, with each value sent as two characters: STX, type 2, address
			' 2, index 2, text 32, checksum 2, inverted checksum 2, ETX.
			packet = New Byte(43) {}

			checksum = 0 'risultato
			i = 0 'indice

			'Preparo i dati da inviare (causale di 16 caratteri)
			textValue = _text
			' Text must not be Nothing. It is cut or space-padded to 16 characters, and non-ASCII
			' characters encode as '?'.
			If textValue.Length > 16 Then
				textValue = textValue.Substring(0, 16)
			ElseIf textValue.Length < 16 Then
				textValue = textValue.PadRight(16, " "c)
			End If
			text = Encoding.ASCII.GetBytes(textValue)

			'Carattere di inizio trasmissione
			packet(i) = &H2 : i = i + 1

			'Tipo 2 byte
			temp = ByteToASCII(CByte(Type))
			Array.Copy(temp, 0, packet, i, temp.Length)
			i = i + temp.Length
			checksum = checksum Xor CByte(Type)

			'Indirizzo 2 byte
			temp = ByteToASCII(CByte(Address))
			Array.Copy(temp, 0, packet, i, temp.Length)
			i = i + temp.Length
			checksum = checksum Xor CByte(Address)

			'Indice causale 2 byte
			temp = ByteToASCII(CByte(_textIndex))
			Array.Copy(temp, 0, packet, i, temp.Length)
			i = i + temp.Length
			checksum = checksum Xor CByte(_textIndex)

			'Causale 16 byte
			For index = 0 To text.Length - 1
				temp = ByteToASCII(text(index))
				Array.Copy(temp, 0, packet, i, temp.Length)
				i = i + temp.Length
				' The checksum XORs the raw byte values, not the characters sent for them.
				checksum = checksum Xor text(index)
			Next

			'Checksum 2 byte
			temp = ByteToASCII(checksum)
			Array.Copy(temp, 0, packet, i, temp.Length)
			i = i + temp.Length

			' The complement follows, e.g. checksum &H5A is followed by &HA5.
			temp = ByteToASCII(Not checksum)
			Array.Copy(temp, 0, packet, i, temp.Length)
			i = i + temp.Length

			'Carattere di fine trasmissione
			packet(packet.Length - 1) = &H3S

			Return packet
		End Function
	End Class
End Namespace
