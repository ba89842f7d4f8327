' Sets how long a door's lock driver stays active by writing the DoorNDrivertime parameter for the
' requested door. Send checks DoorId against LockCount, then reuses the same collection for the
' write, setting the same parameter as ConfigureRealyRequest.
Imports Obraria.HAL

Public Class SetDoorDriveTimeRequest
	Inherits C3Request

#Region "P: Time"
	Private _time As Integer
	Public Property Time() As Integer
		Get
			Return _time
		End Get
		Set(ByVal value As Integer)
			_time = value
		End Set
	End Property
#End Region

       Public Overrides ReadOnly Property ResponseType() As System.Type
           Get
               Return GetType(BoolResponse)
           End Get
       End Property

       Public Sub New(ByVal address As Integer, ByVal doorId As Integer, ByVal time As Integer)
           MyBase.New(address, doorId)

           ' Time is passed to the panel unchanged; no range check is made here.
           Me._time = time
       End Sub

#Region "M: Send"
       Public Overrides Function [Send](ByVal deviceHandle As IntPtr) As C3Response
           'Lettura parametri
           Dim params As ParamCollection = Plcommpro.GetParams(deviceHandle, Enums.Parameters.LockCount)

           'Controllo DoorId
           If params.Count = 1 AndAlso Me.DoorId > CInt(params.Item(Enums.Parameters.LockCount)) Then
               ' E.g. LockCount 2 and DoorId 4 returns this error with code 0; when LockCount
               ' cannot be read, the check is skipped.
               Return New DeviceExceptionResponse(Me.Address, 0, "L'id della porta deve essere minore o uguale a " & CInt(params.Item(Enums.Parameters.LockCount)))
           End If

           'Impostazione parametri
           params.Clear()
           ' Clear has removed LockCount; a DoorId outside 1 to 4 adds no entry, so SetParams
           ' receives an empty collection.
           If Me.DoorId = 1 Then
               params.Add(Enums.Parameters.Door1Drivertime, Me._time)
           ElseIf Me.DoorId = 2 Then
               params.Add(Enums.Parameters.Door2Drivertime, Me._time)
           ElseIf Me.DoorId = 3 Then
               params.Add(Enums.Parameters.Door3Drivertime, Me._time)
           ElseIf Me.DoorId = 4 Then
               params.Add(Enums.Parameters.Door4Drivertime, Me._time)
           End If

           'Invio richiesta
           If Plcommpro.SetParams(deviceHandle, params) Then
               Return New BoolResponse(Me.Address, True)
           Else
               Dim errCode As Integer = Plcommpro.PullLastError()
               Return New DeviceExceptionResponse(Me.Address, errCode, C3Utils.GetErrorDescription(errCode))
           End If
       End Function
#End Region

   End Class
