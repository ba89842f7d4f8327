Imports Obraria.HAL

''' <summary>
''' Deletes the attendance records stored on the terminal.
''' </summary>
Public Class ClearDataRequest
    Inherits ZKTARequest

    ''' <summary>
    ''' The SDK's ClearData flag for the attendance records.
    ''' </summary>
    Protected Overridable ReadOnly Property DataFlag() As Integer
        Get
            Return 1
        End Get
    End Property

    Public Overrides ReadOnly Property ResponseType() As System.Type
        Get
            Return GetType(BoolResponse)
        End Get
    End Property

    Public Sub New(ByVal device As ZKTABase)
        MyBase.New(device)
    End Sub

    Public Overrides Function [Send]() As Obraria.HAL.Response
        If Device.TheDevice.ClearData(Address, DataFlag) Then
            Return New BoolResponse(Address, True)
        End If
        Return LastError()
    End Function

End Class
