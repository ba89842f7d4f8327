' Reads an arbitrary set of panel parameters, given as a ParamArray, and returns them in a
' ParamCollectionResponse.
Imports Obraria.HAL

Public Class GetParamsRequest
	Inherits C3Request

#Region "P: Params"
	Public Property [Params]() As Enums.Parameters()
#End Region

       Public Overrides ReadOnly Property ResponseType() As System.Type
           Get
               Return GetType(ParamCollectionResponse)
           End Get
       End Property

       Public Sub New(ByVal address As Integer, ByVal ParamArray params As Enums.Parameters())
           MyBase.New(address)
           Me.Params = params
       End Sub

#Region "M: Send"
       Public Overrides Function [Send](ByVal deviceHandle As IntPtr) As C3Response
           ' Me. is needed because VB names ignore case, so the local params hides the Params
           ' property.
           Dim params As ParamCollection = Plcommpro.GetParams(deviceHandle, Me.Params)

           ' Any parameter missing from the reply turns the whole request into an error response.
           If params.Count = Me.Params.Length Then
               Return New ParamCollectionResponse(Me.Address, params)
           Else
               Dim errCode As Integer = Plcommpro.PullLastError()
               Return New DeviceExceptionResponse(Me.Address, errCode, C3Utils.GetErrorDescription(errCode))
           End If
       End Function
#End Region

   End Class
