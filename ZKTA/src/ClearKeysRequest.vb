Imports Obraria.HAL

''' <summary>
''' Deletes every user from the terminal, and with them their cards and time zones.
''' </summary>
Public Class ClearKeysRequest
    Inherits ClearDataRequest

    ''' <summary>
    ''' The SDK's ClearData flag for the users.
    ''' </summary>
    Protected Overrides ReadOnly Property DataFlag() As Integer
        Get
            Return 5
        End Get
    End Property

    Public Sub New(ByVal device As ZKTABase)
        MyBase.New(device)
    End Sub

End Class
