Imports Obraria.HAL

''' <summary>
''' Base of the ZKTA requests. No byte frame is built: Send calls the SDK object of the device,
''' with the request address as machine number.
''' </summary>
Public MustInherit Class ZKTARequest
    Inherits Obraria.HAL.Request

    Private ReadOnly _device As ZKTABase

    ''' <summary>
    ''' The device whose SDK object carries the request.
    ''' </summary>
    Public ReadOnly Property Device() As ZKTABase
        Get
            Return _device
        End Get
    End Property

    Public Overrides Function GetBytes() As Byte()
        Return Nothing
    End Function

    ''' <summary>
    ''' SDK failures come back as a DeviceExceptionResponse, not as an exception.
    ''' </summary>
    Public MustOverride Function [Send]() As Obraria.HAL.Response

    ''' <summary>
    ''' The SDK's last error, read right after the failed call so it belongs to it.
    ''' </summary>
    Protected Function LastError() As DeviceExceptionResponse
        Dim code As Integer
        _device.TheDevice.GetLastError(code)
        Return New DeviceExceptionResponse(Address, code, DecodeErrors(CType(code, DeviceErrors)))
    End Function

    Public Sub New(ByVal device As ZKTABase)
        Me.New(device.Address, device)
    End Sub

    Public Sub New(ByVal address As Integer, ByVal device As ZKTABase)
        MyBase.New(address)
        _device = device
    End Sub

End Class
