Imports Obraria.HAL

''' <summary>
''' Collects the time zones in use, the users with their cards and the users' time zones into one
''' SecuritySettingsSchema dataset.
''' </summary>
Public Class GetSecuritySettingsRequest
    Inherits ZKTARequest

    Public Overrides ReadOnly Property ResponseType() As System.Type
        Get
            Return GetType(GetSecuritySettingsResponse)
        End Get
    End Property

    Public Sub New(ByVal device As ZKTABase)
        MyBase.New(device)
    End Sub

    Public Overrides Function [Send]() As Obraria.HAL.Response
        Dim sdk As zkemkeeper.CZKEM = Device.TheDevice
        Dim dataset As New SecuritySettingsSchema

        'Fasce orarie: a zone of all zeros is not in use and is left out.
        Dim tz As String = ""
        For id As Integer = 1 To TimeZoneCount
            If Not sdk.GetTZInfo(Address, id, tz) Then Return LastError()
            If tz.Trim("0"c) = "" Then Continue For
            Dim zone As SecuritySettingsSchema.TimeZonesRow = dataset.TimeZones.NewTimeZonesRow()
            zone.ID = id
            ' Seven days from Sunday, each as HHMMHHMM: the start, then the end.
            For day As Integer = 0 To 6
                zone.From(CType(day, DayOfWeek)) = New TimeSpan(CInt(tz.Substring(day * 8, 2)), CInt(tz.Substring(day * 8 + 2, 2)), 0)
                zone.To(CType(day, DayOfWeek)) = New TimeSpan(CInt(tz.Substring(day * 8 + 4, 2)), CInt(tz.Substring(day * 8 + 6, 2)), 0)
            Next
            dataset.TimeZones.AddTimeZonesRow(zone)
        Next

        'Utenti e tessere
        If sdk.ReadAllUserID(Address) Then
            Dim enrollNumber As String = "", name As String = "", password As String = "", card As String = ""
            Dim privilege As Integer, enabled As Boolean
            While sdk.SSR_GetAllUserInfo(Address, enrollNumber, name, password, privilege, enabled)
                ' The SDK holds the card of the user just read.
                sdk.GetStrCardNumber(card)
                dataset.Users.AddUsersRow(CInt(enrollNumber), name, card)
            End While
        Else
            ' A terminal without users fails with "no data".
            Dim err As DeviceExceptionResponse = LastError()
            If err.ErrorCode <> DeviceErrors.ERR_NO_DATA Then Return err
        End If

        'Autorizzazioni: three zone numbers per user, 4 digits each, 0000 for none.
        Dim tzs As String = ""
        For Each user As SecuritySettingsSchema.UsersRow In dataset.Users.Rows
            If Not sdk.SSR_GetUserTZStr(Address, CStr(user.EnrollNumber), tzs) Then Return LastError()
            For i As Integer = 0 To tzs.Length - 4 Step 4
                Dim zoneId As Integer = CInt(tzs.Substring(i, 4))
                If zoneId > 0 Then dataset.Authorizations.AddAuthorizationsRow(user.EnrollNumber, zoneId)
            Next
        Next

        ' Every row is marked Unchanged, so SetSecuritySettings later sends only the caller's edits.
        dataset.AcceptChanges()
        Return New GetSecuritySettingsResponse(Address, dataset)
    End Function

End Class
