Imports Obraria.HAL

''' <summary>
''' Sets the terminal's clock to the time given at construction.
''' </summary>
Public Class SetTimeRequest
    Inherits ZKTARequest

    Private ReadOnly _time As DateTime

    Public Overrides ReadOnly Property ResponseType() As System.Type
        Get
            Return GetType(BoolResponse)
        End Get
    End Property

    Public Sub New(ByVal device As ZKTABase, ByVal time As DateTime)
        MyBase.New(device)
        _time = time
    End Sub

    Public Overrides Function [Send]() As Obraria.HAL.Response
        ' Only the six calendar fields reach the SDK; milliseconds and the DateTime's Kind are not
        ' sent.
        If Device.TheDevice.SetDeviceTime2(Address, _time.Year, _time.Month, _time.Day, _time.Hour, _time.Minute, _time.Second) Then
            Return New BoolResponse(Address, True)
        End If
        ' As a result, a BoolResponse from this request is only ever True.
        Return LastError()
    End Function

End Class
