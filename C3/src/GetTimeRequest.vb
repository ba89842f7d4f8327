' Reads the panel clock, the DateTime parameter, and returns it as a DateTimeResponse.
Imports Obraria.HAL

Public Class GetTimeRequest
	Inherits C3Request

       Public Overrides ReadOnly Property ResponseType() As System.Type
           Get
               Return GetType(DateTimeResponse)
           End Get
       End Property

       Public Sub New(ByVal address As Integer)
           MyBase.New(address)
       End Sub

#Region "M: Send"
       Public Overrides Function [Send](ByVal deviceHandle As IntPtr) As C3Response
           Dim params As ParamCollection = Plcommpro.GetParams(deviceHandle, Enums.Parameters.DateTime)

           ' A single returned value is converted with C3Utils.Int2Date, the same routine that
           ' dates log records; any other count becomes an error response built from
           ' PullLastError.
           If params.Count = 1 Then
               Dim d As Date = C3Utils.Int2Date(CInt(params.Item(Enums.Parameters.DateTime)))
               Return New DateTimeResponse(Me.Address, d)
           Else
               Dim errCode As Integer = Plcommpro.PullLastError()
               Return New DeviceExceptionResponse(Me.Address, errCode, C3Utils.GetErrorDescription(errCode))
           End If
       End Function
#End Region

   End Class
