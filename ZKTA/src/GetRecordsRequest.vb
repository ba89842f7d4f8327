Imports Obraria.HAL

''' <summary>
''' Downloads the attendance records; the terminal keeps them until ClearDataRequest.
''' </summary>
Public Class GetRecordsRequest
    Inherits ZKTARequest

    Public Overrides ReadOnly Property ResponseType() As System.Type
        Get
            Return GetType(GetRecordsResponse)
        End Get
    End Property

    Public Sub New(ByVal device As ZKTABase)
        MyBase.New(device)
    End Sub

    Public Overrides Function [Send]() As Obraria.HAL.Response
        Dim sdk As zkemkeeper.CZKEM = Device.TheDevice
        Dim records As New List(Of Record)

        If Not sdk.ReadGeneralLogData(Address) Then
            ' An empty log fails with "no data": nothing to download.
            Dim err As DeviceExceptionResponse = LastError()
            If err.ErrorCode <> DeviceErrors.ERR_NO_DATA Then Return err
            Return New GetRecordsResponse(Address, records)
        End If

        Dim enrollNumber As String = ""
        Dim verifyMode, inOutMode, year, month, day, hour, minute, second, workCode As Integer
        While sdk.SSR_GetGeneralLogData(Address, enrollNumber, verifyMode, inOutMode, year, month, day, hour, minute, second, workCode)
            ' DeviceID comes from the request address, as the log does not carry it.
            records.Add(New Record With {
                .DeviceID = Address,
                .Operation = inOutMode,
                .RecordDate = New Date(year, month, day, hour, minute, second),
                .EnrollNumber = CInt(enrollNumber)})
        End While

        Return New GetRecordsResponse(Address, records)
    End Function

End Class
