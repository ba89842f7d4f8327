' Writes a caller-built ParamCollection to the panel and reports success as a BoolResponse.
Imports Obraria.HAL

Public Class SetParamsRequest
	Inherits C3Request

#Region "P: Params"
	Public Property [Params]() As ParamCollection
#End Region

#Region " ReadOnly property "
       Public Overrides ReadOnly Property ResponseType() As System.Type
           Get
               Return GetType(BoolResponse)
           End Get
       End Property

       Public Sub New(ByVal address As Integer, ByVal params As ParamCollection)
           MyBase.New(address)
           ' _Params is the backing field VB generates for the auto-implemented Params property,
           ' so this sets the value without calling the property setter.
           Me._Params = params
       End Sub
#End Region

#Region "M: Send"
       Public Overrides Function [Send](ByVal deviceHandle As IntPtr) As C3Response
           ' No DoorId check is made; the collection is sent as given.
           If Plcommpro.SetParams(deviceHandle, Me._Params) Then
               Return New BoolResponse(Me.Address, True)
           Else
               Dim errCode As Integer = Plcommpro.PullLastError()
               Return New DeviceExceptionResponse(Me.Address, errCode, C3Utils.GetErrorDescription(errCode))
           End If
       End Function
#End Region

   End Class
