' Reads the firmware version, the FirmVer parameter, as text.
Imports Obraria.HAL

Public Class GetVersionRequest
	Inherits C3Request

       Public Overrides ReadOnly Property ResponseType() As System.Type
           Get
               Return GetType(GetVersionResponse)
           End Get
       End Property

       Public Sub New(ByVal address As Integer)
           MyBase.New(address)
       End Sub

#Region "M: Send"
       Public Overrides Function [Send](ByVal deviceHandle As IntPtr) As C3Response
           Dim res As ParamCollection
           res = Plcommpro.GetParams(deviceHandle, Enums.Parameters.FirmVer)

           ' When the read does not return exactly one value, the response carries an empty string
           ' instead of a DeviceExceptionResponse, and PullLastError is not called.
           If res.Count = 1 Then
               Return New GetVersionResponse(Me.Address, res.Item(Enums.Parameters.FirmVer).ToString())
           Else
               Return New GetVersionResponse(Me.Address, "")
           End If
       End Function
#End Region

   End Class
