#Region "IN"
Imports ST.Utils
#End Region

Namespace STK50
	''' <summary>
	''' Richiesta attivazione o disattivazione dell'allarme attivo
	''' </summary>
	''' <remarks></remarks>
	Public Class SetAlarmStartRequest : Inherits STRequest

		''' <summary>
		''' Durata allarme
		''' </summary>
		Private _duration As Byte = 1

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
			' Without a duration, the field default of 1 is sent.
			MyBase.New(type, address, Asc("Y"))
		End Sub

		''' <summary>
		''' Costruisce una nuova istanza, specificando la durata dell'allarme
		''' </summary>
		''' <param name="type">Tipo di periferica</param>
		''' <param name="address">Indirizzo periferica</param>
		''' <param name="duration">Durata allarme</param>
		''' <remarks></remarks>
		Public Sub New(ByVal type As ST.Enums.DeviceType, ByVal address As Integer, ByVal duration As Byte)
			MyBase.New(type, address, Asc("Y"))
			_duration = duration
		End Sub

		''' <summary>
		''' Restituisce la struttura di bytes che rappresenta la richiesta da trasmettere nel canale di comunicazione 
		''' </summary>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Overrides Function GetBytes() As Byte()
			Dim _data As Byte() = New Byte(0) {}

			' The duration goes out as the raw byte, with no BCD conversion or range check, unlike
			' the time fields of SetAlarmRequest.
			_data(0) = _duration

			Me.Data = _data
			Return MyBase.GetBytes()
		End Function
	End Class
End Namespace
