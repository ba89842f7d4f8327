Imports Obraria.HAL

''' <summary>
''' Deletes stored transaction records for one door, or the whole table on a single-lock panel.
''' </summary>
Public Class ClearDataRequest
	Inherits C3Request

       Public Overrides ReadOnly Property ResponseType() As System.Type
           Get
               Return GetType(BoolResponse)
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
           If params.Count = 1 AndAlso Me.DoorId > CInt(params(Enums.Parameters.LockCount)) Then
               ' Error code 0 marks this local door-id check, not a device error. The check is
               ' skipped when the lock count could not be read.
               Return New DeviceExceptionResponse(Me.Address, 0, "L'id della porta deve essere minore o uguale a " & CInt(params(Enums.Parameters.LockCount)))
           End If

           Dim condition As String
           condition = "*"
           ' With one lock every record belongs to that door, so "*" clears everything. With more
           ' locks, or when the lock count could not be read, only the DoorId rows are deleted.
           If params.Count <> 1 OrElse CInt(params(Enums.Parameters.LockCount)) > 1 Then 'E' una centralina ORACLE
               condition = "DoorID=" & Me.DoorId
           End If

           'Invio richiesta
           If Plcommpro.DeleteDeviceData(deviceHandle, Enums.TableName(Enums.TableNames.transaction), condition, "") >= 0 Then
               Return New BoolResponse(Me.Address, True)
           Else
               ' A negative result means failure; the device's last error is read right away so
               ' it belongs to this call.
               Dim errCode As Integer = Plcommpro.PullLastError()
               Return New DeviceExceptionResponse(Me.Address, errCode, C3Utils.GetErrorDescription(errCode))
           End If
       End Function
#End Region

   End Class
