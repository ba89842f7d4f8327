' Writes a door's monostable relay interval to the panel. Send first reads LockCount to reject a
' DoorId above the panel's lock count. It then reuses the same collection to set the one
' DoorNDrivertime parameter for that door, which is the same parameter SetDoorDriveTimeRequest
' writes.
Imports Obraria.HAL

Public Class ConfigureRealyRequest
	Inherits C3Request

#Region "P: MonostableInterval"
	Private _monostableInterval As Integer = 2
	Public Property MonostableInterval() As Integer
		Get
			Return _monostableInterval
		End Get
		Set(ByVal value As Integer)
			_monostableInterval = value
		End Set
	End Property
#End Region

       Public Overrides ReadOnly Property ResponseType() As System.Type
           Get
               Return GetType(BoolResponse)
           End Get
       End Property

       Public Sub New(ByVal address As Integer, ByVal doorId As Integer, ByVal monostableInterval As Integer)
           MyBase.New(address, doorId)
           ' The initializer value of 2 is always replaced here, since this is the class's only
           ' constructor.
           Me._monostableInterval = monostableInterval
       End Sub

#Region "M: Send"
       Public Overrides Function [Send](ByVal deviceHandle As IntPtr) As C3Response
           'Lettura parametri
           Dim params As ParamCollection = Plcommpro.GetParams(deviceHandle, Enums.Parameters.LockCount)

           'Controllo DoorId
           If params.Count = 1 AndAlso Me.DoorId > CInt(params.Item(Enums.Parameters.LockCount)) Then
               ' Reached only when LockCount was read; e.g. LockCount 2 and DoorId 3 ends here
               ' with error code 0. When LockCount cannot be read, params.Count is not 1 and the
               ' write goes ahead unchecked.
               Return New DeviceExceptionResponse(Me.Address, 0, "L'id della porta deve essere minore o uguale a " & CInt(params.Item(Enums.Parameters.LockCount)))
           End If

           'Impostazione parametri
           params.Clear()
           ' Clear has dropped LockCount so only the drive-time entry is written; a DoorId outside
           ' 1 to 4 adds nothing and SetParams receives an empty collection.
           If Me.DoorId = 1 Then
               params.Add(Enums.Parameters.Door1Drivertime, Me._monostableInterval)
           ElseIf Me.DoorId = 2 Then
               params.Add(Enums.Parameters.Door2Drivertime, Me._monostableInterval)
           ElseIf Me.DoorId = 3 Then
               params.Add(Enums.Parameters.Door3Drivertime, Me._monostableInterval)
           ElseIf Me.DoorId = 4 Then
               params.Add(Enums.Parameters.Door4Drivertime, Me._monostableInterval)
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
