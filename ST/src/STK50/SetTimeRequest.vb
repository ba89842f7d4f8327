#Region "IN"
Imports ST.Utils
#End Region

Namespace STK50
	''' <summary>
	''' Richiesta di impostazione della data e ora
	''' </summary>
	''' <remarks></remarks>
	Public Class SetTimeRequest : Inherits STRequest

		''' <summary>
		''' Data e ora da impostare nella periferica
		''' </summary>
		Private _time As DateTime

		''' <summary>
		''' Restituisce data e ora contenuta da questa richiesta
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property Time() As DateTime
			Get
				Return _time
			End Get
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
		''' Costruisce una nuova istanza
		''' </summary>
		''' <param name="type">Tipo di periferica</param>
		''' <param name="address">Indirizzo periferica</param>
		''' <remarks></remarks>
		Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer)
			MyBase.New(type, address, Asc("O"))
			' Now is taken when the request is built, not when it is sent, so any delay before
			' sending leaves the terminal clock behind.
			_time = Now
		End Sub

		''' <summary>
		''' Costruisce una nuova istanza, specificando data e ora da impostare 
		''' </summary>
		''' <param name="type">Tipo di periferica</param>
		''' <param name="address">Indirizzo periferica</param>
		''' <param name="time">Data e ora da impostare</param>
		''' <remarks></remarks>
		Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer, ByVal time As DateTime)
			MyBase.New(type, address, Asc("O"))
			_time = time
		End Sub

		''' <summary>
		''' Restituisce la struttura di bytes che rappresenta la richiesta da trasmettere nel canale di comunicazione 
		''' </summary>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Overrides Function GetBytes() As Byte()
			' Seven bytes in this order: seconds, minutes, hours, weekday, day, month, two-digit
			' year.
			Dim _data As Byte() = New Byte(6) {}

			_data(0) = BinaryToBCD(CByte(_time.Second)) 'Secondi
			_data(1) = BinaryToBCD(CByte(_time.Minute)) 'Minuti
			_data(2) = BinaryToBCD(CByte(_time.Hour)) 'Ore

			' Weekdays are numbered Monday 1 to Sunday 7, unlike DayOfWeek, where Sunday is 0.
			Select Case _time.DayOfWeek
				Case DayOfWeek.Sunday
					_data(3) = BinaryToBCD(7) 'Giorno della settimana
				Case DayOfWeek.Saturday
					_data(3) = BinaryToBCD(6) 'Giorno della settimana
				Case DayOfWeek.Friday
					_data(3) = BinaryToBCD(5) 'Giorno della settimana
				Case DayOfWeek.Thursday
					_data(3) = BinaryToBCD(4) 'Giorno della settimana
				Case DayOfWeek.Wednesday
					_data(3) = BinaryToBCD(3) 'Giorno della settimana
				Case DayOfWeek.Tuesday
					_data(3) = BinaryToBCD(2) 'Giorno della settimana
				Case DayOfWeek.Monday
					_data(3) = BinaryToBCD(1) 'Giorno della settimana
			End Select

			_data(4) = BinaryToBCD(CByte(_time.Day)) 'Giorno del mese
			_data(5) = BinaryToBCD(CByte(_time.Month)) 'Mese
			' Only the last two digits of the year are sent, so the century is not kept.
			_data(6) = BinaryToBCD(CByte(_time.Year Mod 100)) 'Anno

			Me.Data = _data
			Return MyBase.GetBytes()
		End Function
	End Class
End Namespace
