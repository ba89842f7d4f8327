#Region "IN"
Imports ST.Utils
#End Region

Namespace STK50
	''' <summary>
	''' Richiesta di impostazione orario d'allarme
	''' </summary>
	''' <remarks></remarks>
	Public Class SetAlarmRequest : Inherits STRequest

		''' <summary>
		''' Orario impostato
		''' </summary>
		Private _alarmTime As DateTime

		''' <summary>
		''' Restituisce l'orario impostato 
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public ReadOnly Property AlarmTime() As DateTime
			Get
				Return _alarmTime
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
		''' Costruisce una nuova istanza, specificando l'orario d'allarme
		''' </summary>
		''' <param name="type">Tipo di periferica</param>
		''' <param name="address">Indirizzo periferica</param>
		''' <param name="alarmTime">Nuovo orario</param>
		''' <remarks></remarks>
		Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer, ByVal alarmTime As DateTime)
			MyBase.New(type, address)
			_alarmTime = alarmTime
		End Sub


		''' <summary>
		''' Costruisce una nuova istanza, specificando la disattivazione dell'allarme
		''' </summary>
		''' <param name="type">Tipo di periferica</param>
		''' <param name="address">Indirizzo periferica</param>
		''' <remarks></remarks>
		Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer)
			MyBase.New(type, address)
			' DateTime.MaxValue marks a disabled alarm. Passing it to the other constructor has
			' the same effect.
			_alarmTime = DateTime.MaxValue
		End Sub

		''' <summary>
		''' Restituisce la struttura di bytes che rappresenta la richiesta da trasmettere nel canale di comunicazione 
		''' </summary>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Overrides Function GetBytes() As Byte()
			Dim _data As Byte() = New Byte(1) {}

			' Only an exact MaxValue match sends &HFF &HFF. Otherwise only hour and minute go out,
			' each through BinaryToBCD, and date and seconds are dropped.
			If DateTime.Compare(_alarmTime, DateTime.MaxValue) = 0 Then
				_data(0) = &HFF
				_data(1) = &HFF
			Else
				_data(0) = BinaryToBCD(CByte(_alarmTime.Hour))
				_data(1) = BinaryToBCD(CByte(_alarmTime.Minute))
			End If

			Me.Data = _data
			Return MyBase.GetBytes()
		End Function
	End Class
End Namespace
