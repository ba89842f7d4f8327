Imports Obraria.HAL

''' <summary>
''' Deletes every user from the terminal, and with them their cards and time zones.
''' </summary>
Public Class ClearKeysRequest
    Inherits ZKTARequest

    ''' <summary>
    ''' The SDK's ClearData flag for the users.
    ''' </summary>
    Private Const Users As Integer = 5

    Public Overrides ReadOnly Property ResponseType() As System.Type
        Get
            Return GetType(BoolResponse)
        End Get
    End Property

    Public Sub New(ByVal device As ZKTABase)
        MyBase.New(device)
    End Sub

    Public Overrides Function [Send]() As Obraria.HAL.Response
        If Device.TheDevice.ClearData(Address, Users) Then
            Return New BoolResponse(Address, True)
        End If
        Return LastError()
    End Function

End Class
