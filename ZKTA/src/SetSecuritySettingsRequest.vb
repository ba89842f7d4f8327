Imports System.Text
Imports Obraria.HAL

''' <summary>
''' Sends the changed rows of a SecuritySettingsSchema: users (with their cards), then time zones,
''' then the users' time zones. The first failure ends the request with the SDK's error, and the
''' changes stay pending.
''' </summary>
Public Class SetSecuritySettingsRequest
    Inherits ZKTARequest

    ''' <summary>
    ''' The SDK's backup number that deletes a whole user.
    ''' </summary>
    Private Const WholeUser As Integer = 12

    Private ReadOnly _dataset As SecuritySettingsSchema

    Public Overrides ReadOnly Property ResponseType() As System.Type
        Get
            Return GetType(BoolResponse)
        End Get
    End Property

    Public Sub New(ByVal device As ZKTABase, ByVal dataset As SecuritySettingsSchema)
        MyBase.New(device)
        _dataset = dataset
    End Sub

    ''' <summary>
    ''' Seven days from Sunday, each as HHMMHHMM: the start, then the end.
    ''' </summary>
    Public Shared Function TimeZoneString(ByVal zone As SecuritySettingsSchema.TimeZonesRow) As String
        Dim sb As New StringBuilder
        For day As Integer = 0 To 6
            For Each t As TimeSpan In New TimeSpan() {zone.From(CType(day, DayOfWeek)), zone.To(CType(day, DayOfWeek))}
                sb.Append(t.Hours.ToString("00")).Append(t.Minutes.ToString("00"))
            Next
        Next
        Return sb.ToString()
    End Function

    Public Overrides Function [Send]() As Obraria.HAL.Response
        Dim sdk As zkemkeeper.CZKEM = Device.TheDevice

        'Utenti: a deleted user takes its card and time zones with it.
        Dim deletedUsers As New List(Of Integer)
        For Each user As SecuritySettingsSchema.UsersRow In _dataset.Users.Rows
            If user.RowState = DataRowState.Deleted Then
                Dim enrollNumber As Integer = CInt(user("EnrollNumber", DataRowVersion.Original))
                If Not sdk.SSR_DeleteEnrollData(Address, CStr(enrollNumber), WholeUser) Then Return LastError()
                deletedUsers.Add(enrollNumber)
            ElseIf user.RowState <> DataRowState.Unchanged Then
                ' The card goes to the SDK first; SSR_SetUserInfo stores it with the user.
                sdk.SetStrCardNumber(user.CardNumber)
                If Not sdk.SSR_SetUserInfo(Address, CStr(user.EnrollNumber), user.Name, "", 0, True) Then Return LastError()
            End If
        Next

        'Fasce orarie: a deleted zone is written back as all zeros, a zone not in use.
        For Each zone As SecuritySettingsSchema.TimeZonesRow In _dataset.TimeZones.Rows
            If zone.RowState = DataRowState.Deleted Then
                If Not sdk.SetTZInfo(Address, CInt(zone("ID", DataRowVersion.Original)), New String("0"c, 56)) Then Return LastError()
            ElseIf zone.RowState <> DataRowState.Unchanged Then
                If Not sdk.SetTZInfo(Address, zone.ID, TimeZoneString(zone)) Then Return LastError()
            End If
        Next

        'Autorizzazioni: the terminal keeps a user's zones together, so every user with a changed
        'authorization gets its whole list again (three zone numbers, 4 digits each, 0000 for none).
        Dim changedUsers As New List(Of Integer)
        For Each auth As DataRow In _dataset.Authorizations.Rows
            If auth.RowState = DataRowState.Unchanged Then Continue For
            For Each version As DataRowVersion In New DataRowVersion() {DataRowVersion.Original, DataRowVersion.Current}
                If auth.HasVersion(version) Then
                    Dim enrollNumber As Integer = CInt(auth("EnrollNumber", version))
                    If Not changedUsers.Contains(enrollNumber) AndAlso Not deletedUsers.Contains(enrollNumber) Then changedUsers.Add(enrollNumber)
                End If
            Next
        Next
        For Each enrollNumber As Integer In changedUsers
            Dim tzs As New StringBuilder
            For Each auth As SecuritySettingsSchema.AuthorizationsRow In _dataset.Authorizations.Rows
                If auth.RowState <> DataRowState.Deleted AndAlso auth.EnrollNumber = enrollNumber Then
                    tzs.Append(auth.TimeZoneID.ToString("0000"))
                End If
            Next
            If Not sdk.SSR_SetUserTZStr(Address, CStr(enrollNumber), tzs.ToString().PadRight(12, "0"c)) Then Return LastError()
        Next

        _dataset.AcceptChanges()
        Return New BoolResponse(Address, True)
    End Function

End Class
