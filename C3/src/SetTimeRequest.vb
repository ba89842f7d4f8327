' Sets the device clock by sending a single DateTime parameter through SetParams. It returns a
' successful BoolResponse, or a DeviceExceptionResponse built from the device's last error code.
Imports Obraria.HAL

Public Class SetTimeRequest
    Inherits C3Request

    Private _time As DateTime

    Public Property Time() As DateTime
        Get
            Return _time
        End Get
        Set(ByVal value As DateTime)
            _time = value
        End Set
    End Property


    Public Sub New(ByVal address As Integer, ByVal time As DateTime)
        ' Only the address is passed to the base, since the clock is not tied to a door.
        MyBase.new(address)
        _time = time
    End Sub

    Public Overrides Function Send(ByVal deviceHandle As IntPtr) As C3Response
        Dim pc As ParamCollection = New ParamCollection()
        pc.Add(Enums.Parameters.DateTime, _time)
        If Plcommpro.SetParams(deviceHandle, pc) Then
            Return New BoolResponse(MyBase.Address, True)
        Else
            Dim error_code As Integer = Plcommpro.PullLastError()
            Return New DeviceExceptionResponse(MyBase.Address, error_code, C3Utils.GetErrorDescription(error_code))
        End If
    End Function

    Public Overrides ReadOnly Property ResponseType As System.Type
        Get
            Return GetType(BoolResponse)
        End Get
    End Property
End Class
