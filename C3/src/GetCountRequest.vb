' Counts the transaction rows stored for one door and returns the count as an IntResponse, after
' checking DoorId against the panel's LockCount.
Imports Obraria.HAL

Public Class GetCountRequest
	Inherits C3Request

       Public Overrides ReadOnly Property ResponseType() As System.Type
           Get
               Return GetType(IntResponse)
           End Get
       End Property

       Public Sub New(ByVal address As Integer, ByVal doorId As Integer)
           MyBase.New(address, doorId)
       End Sub

#Region "M: Send"
       Public Overrides Function [Send](ByVal deviceHandle As IntPtr) As C3Response
           'Lettura parametri
           Dim params As ParamCollection = Plcommpro.GetParams(deviceHandle, Enums.Parameters.LockCount)

           'Controllo DoorId
           If params.Count = 1 AndAlso Me.DoorId > CInt(params.Item(Enums.Parameters.LockCount)) Then
               Return New DeviceExceptionResponse(Me.Address, 0, "L'id della porta deve essere minore o uguale a " & CInt(params.Item(Enums.Parameters.LockCount)))
           End If

           ' Unlike ClearDataRequest, the DoorID filter is applied even on a single-lock panel,
           ' and the check above is skipped when LockCount cannot be read.
           Dim res As Integer = Plcommpro.GetDeviceDataCount(deviceHandle, Enums.TableName(Enums.TableNames.transaction), "DoorID=" & Me.DoorId, "")
           ' A negative result marks failure, and the error code then comes from PullLastError.
           If res >= 0 Then
               Return New IntResponse(Me.Address, res)
           Else
               Dim errCode As Integer = Plcommpro.PullLastError()
               Return New DeviceExceptionResponse(Me.Address, errCode, C3Utils.GetErrorDescription(errCode))
           End If
       End Function
#End Region

   End Class
