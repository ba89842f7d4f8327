Imports Obraria.HAL

''' <summary>
''' Reads the SDK's last error, that of the call before this one.
''' </summary>
Public Class GetErrorsRequest
    Inherits ZKTARequest

    Public Overrides ReadOnly Property ResponseType() As System.Type
        Get
            Return GetType(GetErrorsResponse)
        End Get
    End Property

    Public Sub New(ByVal device As ZKTABase)
        MyBase.New(device)
    End Sub

    Public Overrides Function [Send]() As Obraria.HAL.Response
        Dim code As Integer
        Device.TheDevice.GetLastError(code)
        Return New GetErrorsResponse(Address, CType(code, DeviceErrors))
    End Function

End Class
