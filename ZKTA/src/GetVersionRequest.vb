Imports Obraria.HAL

''' <summary>
''' Asks the terminal at the request address for its firmware version string.
''' </summary>
Public Class GetVersionRequest
    Inherits ZKTARequest

    Public Overrides ReadOnly Property ResponseType() As System.Type
        Get
            Return GetType(GetVersionResponse)
        End Get
    End Property

    Public Sub New(ByVal device As ZKTABase)
        MyBase.New(device)
    End Sub

    Public Overrides Function [Send]() As Obraria.HAL.Response
        Dim version As String = ""
        If Device.TheDevice.GetFirmwareVersion(Address, version) Then
            Return New GetVersionResponse(Address, version)
        End If
        ' On a false return the SDK's error is read at once, so the error belongs to this call.
        Return LastError()
    End Function

End Class
