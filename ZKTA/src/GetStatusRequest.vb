Imports Obraria.HAL

''' <summary>
''' Reads one status register of the terminal (a count or a capacity).
''' </summary>
Public Class GetStatusRequest
    Inherits ZKTARequest

    Private ReadOnly _register As StatusRegisters

    Public Overrides ReadOnly Property ResponseType() As System.Type
        Get
            Return GetType(IntResponse)
        End Get
    End Property

    Public Sub New(ByVal address As Integer, ByVal register As StatusRegisters, ByVal device As ZKTABase)
        MyBase.New(address, device)
        _register = register
    End Sub

    Public Overrides Function [Send]() As Obraria.HAL.Response
        Dim value As Integer
        If Device.TheDevice.GetDeviceStatus(Address, CInt(_register), value) Then
            Return New IntResponse(Address, value)
        End If
        ' ZKTABase.GetStatus reports Empty as a failed command; the SDK keeps the cause for
        ' GetErrors.
        Return ZKTAResponse.Empty
    End Function

End Class
