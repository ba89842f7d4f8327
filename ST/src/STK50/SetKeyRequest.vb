Imports Obraria.HAL

Namespace STK50
	''' <summary>
	''' Richiesta di definizione codice chiave
	''' </summary>
	''' <remarks></remarks>
	Public Class SetKeyRequest : Inherits STRequest

		''' <summary>
		''' Proprietà chiave 
		''' </summary>
		Private _key As Key

		''' <summary>
		''' Restituisce la chiave definita nella richiesta 
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property Key() As Key
			Get
				Return _key
			End Get
			Set(ByVal Value As Key)
				_key = Value
			End Set
		End Property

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
		''' Costruisce una nuova istanza, specificando il codice chiave
		''' </summary>
		''' <param name="type">Tipo di periferica</param>
		''' <param name="address">Indirizzo periferica</param>
		''' <param name="key">Codice chiave</param>
		''' <remarks></remarks>
		Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer, ByVal key As Key)
			MyBase.New(type, address, Asc("L"))

			_key = key
		End Sub

		''' <summary>
		''' Costruisce una nuova istanza, specificando il codice chiave
		''' </summary>
		''' <param name="type">Tipo di periferica</param>
		''' <param name="address">Indirizzo periferica</param>
		''' <param name="keyCode">Codice chiave</param>
		''' <remarks></remarks>
		Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer, ByVal keyCode As String)
			' Time slot 0 is used when none is given.
			Me.New(type, address, keyCode, 0)
		End Sub

		''' <summary>
		''' Costruisce una nuova istanza, specificando il codice chiave e indice della fascia oraria
		''' </summary>
		''' <param name="type">Tipo di periferica</param>
		''' <param name="address">Indirizzo periferica</param>
		''' <param name="keyCode">Codice chiave</param>
		''' <param name="timeSlotID">Indice della fascia oraria</param>
		''' <remarks></remarks>
		Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer, ByVal keyCode As String, ByVal timeSlotID As Integer)
			MyBase.New(type, address, Asc("L"))
			_key = New Key(keyCode, timeSlotID)
		End Sub

		''' <summary>
		''' Restituisce la struttura di bytes che rappresenta la richiesta da trasmettere nel canale di comunicazione 
		''' </summary>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Overrides Function GetBytes() As Byte()
			Dim _chkSum As Byte
			Dim _index As Integer
			Dim _data As Byte() = New Byte(8) {}
			Dim _keyCode As Byte()

			' Key must be set before GetBytes. Shorter codes are padded with F up to 16 characters
			' and written back into the Key object, so the caller's Key changes too. Longer codes
			' throw FormatException.
			If _key.KeyCode.Length < 16 Then
				_key.KeyCode = _key.KeyCode.PadRight(16, "F"c)
			ElseIf _key.KeyCode.Length > 16 Then
				Throw New FormatException(String.Format("Formato codice chiave non corretto. Il codice chiave per una periferica STA50 deve essere formato al massimo da 16 cifre esadecimali. La chiave con codice '{0}' non è valida.", _key.KeyCode.ToString))
			End If

			_keyCode = System.Text.Encoding.ASCII.GetBytes(_key.KeyCode)

			' Each pair of characters is one hex byte, filling Data(0) to Data(7). AndAlso stops
			' at the first pair that fails, and any failure throws FormatException.
			If Byte.TryParse( _
			 System.Text.Encoding.ASCII.GetString(_keyCode, 0, 2), _
			 Globalization.NumberStyles.HexNumber, _
			 Globalization.CultureInfo.InvariantCulture, _
			 _data(0)) AndAlso _
			Byte.TryParse( _
			  System.Text.Encoding.ASCII.GetString(_keyCode, 2, 2), _
			 Globalization.NumberStyles.HexNumber, _
			 Globalization.CultureInfo.InvariantCulture, _
			  _data(1)) AndAlso _
			Byte.TryParse( _
			  System.Text.Encoding.ASCII.GetString(_keyCode, 4, 2), _
			 Globalization.NumberStyles.HexNumber, _
			 Globalization.CultureInfo.InvariantCulture, _
			  _data(2)) AndAlso _
			Byte.TryParse( _
			 System.Text.Encoding.ASCII.GetString(_keyCode, 6, 2), _
			 Globalization.NumberStyles.HexNumber, _
			 Globalization.CultureInfo.InvariantCulture, _
			  _data(3)) AndAlso _
			Byte.TryParse( _
			  System.Text.Encoding.ASCII.GetString(_keyCode, 8, 2), _
			 Globalization.NumberStyles.HexNumber, _
			 Globalization.CultureInfo.InvariantCulture, _
			  _data(4)) AndAlso _
			Byte.TryParse( _
			  System.Text.Encoding.ASCII.GetString(_keyCode, 10, 2), _
			 Globalization.NumberStyles.HexNumber, _
			 Globalization.CultureInfo.InvariantCulture, _
			  _data(5)) AndAlso _
			Byte.TryParse( _
			 System.Text.Encoding.ASCII.GetString(_keyCode, 12, 2), _
			 Globalization.NumberStyles.HexNumber, _
			 Globalization.CultureInfo.InvariantCulture, _
			  _data(6)) AndAlso _
			Byte.TryParse( _
			 System.Text.Encoding.ASCII.GetString(_keyCode, 14, 2), _
			 Globalization.NumberStyles.HexNumber, _
			 Globalization.CultureInfo.InvariantCulture, _
			  _data(7)) Then
			Else
				Throw New FormatException(String.Format("Formato codice chiave non corretto. Il codice chiave per una periferica STA50 deve essere formato da 16 cifre esadecimali. La chiave con codice '{0}' non è valida in quanto contiene caratteri che non rappresentano cifre esadecimali.", _key.KeyCode.ToString))
			End If

			'Calcolo il bytes di checksum
			_chkSum = 0
			' Data(8) is the XOR of the eight key bytes. Example: "12AB" pads to 12 AB FF FF FF FF
			' FF FF; the six FF cancel, leaving &H12 Xor &HAB = &HB9.
			_index = 0
			Do
				_chkSum = _data(_index) Xor _chkSum
				_index = _index + 1
			Loop While _index <= 7

			_data(8) = _chkSum

			Me.Data = _data
			Return MyBase.GetBytes()
		End Function

	End Class
End Namespace
