' Sends pending changes in a security-settings dataset to the device. The dataset holds keys,
' authorization times and key-to-timezone authorizations. Send first checks the door id against
' the device's lock count. It then removes rows marked Deleted in the order keys, timezones,
' authorizations, and writes added or modified rows in the same order. It stops at the first
' failure with a DeviceExceptionResponse. Only when every step succeeds does it accept the dataset
' changes and return a successful BoolResponse. The TableToString overloads turn each table into
' device records: tab-separated Name=value fields, with rows joined by CR LF.
Imports System.Text
Imports Obraria.HAL
Imports C3.Enums

Public Class SetSecuritySettingsRequest
    Inherits C3Request

    Private ReadOnly _dataset As SecuritySettingsSchema

    Public ReadOnly Property Dataset() As SecuritySettingsSchema
        Get
            Return _dataset
        End Get
    End Property

    ''' <summary>
    ''' The dataset is kept by reference, so the AcceptChanges call in Send alters the caller's own
    ''' dataset.
    ''' </summary>
    Public Sub New(ByVal address As Integer, ByVal doorId As Integer, ByVal keys As SecuritySettingsSchema)
        MyBase.New(address, doorId)
        Me._dataset = keys
    End Sub

    Public Shared Function TableToString(ByVal table As SecuritySettingsSchema.AuthorizationTimesDataTable, _
                                  ByVal Optional generateForDeletion As Boolean = False) As String
        Dim sb As StringBuilder = New StringBuilder()
        Dim fields As String() = New String(table.Columns.Count - 1) {}
        Dim i As Integer
        Dim j As Integer
        Dim dv As DataRowVersion = DataRowVersion.Current
        Dim column As DataColumn
        Dim t As SecuritySettingsSchema.AuthorizationTimesRow
        ' A deleted row's Current version cannot be read in ADO.NET, so deletion records read the
        ' Original values instead.
        If generateForDeletion Then
            dv = DataRowVersion.Original
        End If
        j = 0
        For Each column In table.Columns
            fields(j) = column.ColumnName
        Next
        ' The short names build the device field names, and the full names match the dataset
        ' column names, such as MondayFrom2.
        Dim days() As String = New String() {"Sun", "Mon", "Tue", "Wed", "Thu", "Fri", "Sat"}
        Dim daysFull() As String = New String() {"Sunday", "Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday"}
        i = 0
        ' A deletion record holds only TimezoneId. A normal record adds 21 time fields, one for
        ' each of the seven days times three intervals.
        For Each t In table.Rows
            sb.AppendFormat("TimezoneId={0}", t("ID", dv))
            If Not generateForDeletion Then
                sb.Append(ControlChars.Tab)
                Dim num2 As Integer
                For j = 0 To 6
                    For num2 = 1 To 3
                        Dim startTime As Integer
                        ' An empty start or end column is sent as 0.
                        If IsDBNull(t((daysFull(j) & "From") & CStr(num2))) Then
                            startTime = 0
                        Else
                            Dim span As TimeSpan = CType(t((daysFull(j) & "From") & CStr(num2)), TimeSpan)
                            ' Times are encoded as HHMM, so 08:30 becomes 830.
                            startTime = (span.Hours * 100) + span.Minutes
                        End If
                        Dim endTime As Integer
                        If IsDBNull(t((daysFull(j) & "To") & CStr(num2))) Then
                            endTime = 0
                        Else
                            Dim span2 As TimeSpan = CType(t((daysFull(j) & "To") & CStr(num2)), TimeSpan)
                            endTime = (span2.Hours * 100) + span2.Minutes
                        End If
                        ' The smaller of the two HHMM values goes in the high 16 bits and the
                        ' larger in the low 16 bits. For example, 08:30 to 17:00 gives (830 << 16)
                        ' + 1700 = 54396580, and a reversed pair encodes to the same number.
                        If startTime > endTime Then
                            startTime = (endTime << &H10) + startTime
                        Else
                            startTime = (startTime << &H10) + endTime
                        End If
                        sb.AppendFormat("{0}Time{1}={2}", days(j), num2, startTime)
                        ' Every field except the last one, Sat interval 3, is followed by a tab,
                        ' so no record ends with a trailing tab.
                        If ((j <> &H6) OrElse (num2 <> 3)) Then
                            sb.Append(ControlChars.Tab)
                        End If
                    Next
                Next
            End If
            ' CR LF goes between rows and not after the last one. An empty table yields an empty
            ' string.
            If (i < (table.Count - 1)) Then
                sb.Append(ChrW(13) + ChrW(10))
            End If
            i = (i + 1)
        Next
        Return sb.ToString
    End Function

    Public Shared Function TableToString(ByVal table As SecuritySettingsSchema.KeysDataTable, _
                                         ByVal Optional generateForDeletion As Boolean = False) As String
        Dim sb As StringBuilder = New StringBuilder()
        Dim i As Integer
        Dim dv As DataRowVersion = DataRowVersion.Current
        Dim u As SecuritySettingsSchema.KeysRow
        If generateForDeletion Then
            dv = DataRowVersion.Original
        End If
        i = 0
        For Each u In table.Rows
            If Not generateForDeletion Then 'non ha senso cancellare una pin, contenendo solo il pin non garantisce l'univocità della chiave
                sb.AppendFormat("CardNo={0}", u.Code)
                sb.Append(ControlChars.Tab)
            End If
            ' The row's ID column is sent as the Pin. Deletions use its Original value, so a pin
            ' that was edited before deletion is still found on the device.
            sb.AppendFormat("Pin={0}", u("ID", dv))

            If (i < (table.Count - 1)) Then
                sb.Append(ControlChars.Cr + ControlChars.Lf)
            End If
            i = (i + 1)
        Next
        Return sb.ToString
    End Function
    Public Shared Function TableToString(ByVal table As SecuritySettingsSchema.Key_AuthorizationsDataTable, _
                                         ByVal Optional generateForDeletion As Boolean = False) As String
        Dim sb As StringBuilder = New StringBuilder()
        Dim i As Integer
        Dim dv As DataRowVersion = DataRowVersion.Current
        Dim ab As SecuritySettingsSchema.Key_AuthorizationsRow
        If generateForDeletion Then
            dv = DataRowVersion.Original
        End If
        i = 0
        For Each ab In table.Rows
            ' A deletion is identified by timezone and pin only. The door field is added only when
            ' writing.
            sb.AppendFormat("AuthorizeTimezoneId={0}", ab("TimeZoneID", dv))
            sb.Append(ControlChars.Tab)
            sb.AppendFormat("Pin={0}", ab("KeyID", dv))
            If Not generateForDeletion Then
                sb.Append(ControlChars.Tab)
                sb.AppendFormat("AuthorizeDoorId={0}", ab("DoorID", dv))
            End If

            If (i < (table.Count - 1)) Then
                sb.Append(ControlChars.Cr + ControlChars.Lf)
            End If
            i = (i + 1)
        Next
        Return sb.ToString
    End Function


    Public Overrides Function Send(ByVal deviceHandle As IntPtr) As C3Response
        ' The lock count comes back as a parameter collection. If it lacks exactly one entry, the
        ' door-id check is skipped.
        Dim pc As ParamCollection = Plcommpro.GetParams(deviceHandle, New Parameters() {Parameters.LockCount})
        If pc.Count = 1 AndAlso Me.DoorId > CInt(pc(Parameters.LockCount)) Then
            ' Code 0 marks a check made by the driver itself rather than a device error.
            Return New DeviceExceptionResponse(Address, 0, "L'id della porta deve essere minore o uguale a " & CInt(pc(Parameters.LockCount)))
        End If
        ' GetChanges returns Nothing when no row is in the requested state, hence the null test
        ' before Count.
        Dim changes As SecuritySettingsSchema.KeysDataTable = _dataset.Keys.GetChanges(DataRowState.Deleted)
        If Not changes Is Nothing AndAlso changes.Count() > 0 Then
            Dim str As String = TableToString(changes, True)
            ' A negative result from DeleteDeviceData is treated as failure, and the description
            ' comes from the device's last error code.
            If Plcommpro.DeleteDeviceData(deviceHandle, Enums.TableName(TableNames.user), str, "") < 0 Then
                Dim error_code As Integer = Plcommpro.PullLastError()
                Return New DeviceExceptionResponse(MyBase.Address, error_code, C3Utils.GetErrorDescription(error_code))
            End If
        End If
        Dim t1 As SecuritySettingsSchema.AuthorizationTimesDataTable = _dataset.AuthorizationTimes.GetChanges(DataRowState.Deleted)
        If Not t1 Is Nothing AndAlso t1.Count() > 0 Then
            Dim str As String = TableToString(t1, True)
            If Plcommpro.DeleteDeviceData(deviceHandle, Enums.TableName(TableNames.timezone), str, "") < 0 Then
                Dim error_code As Integer = Plcommpro.PullLastError()
                Return New DeviceExceptionResponse(MyBase.Address, error_code, C3Utils.GetErrorDescription(error_code))
            End If
        End If
        Dim t2 As SecuritySettingsSchema.Key_AuthorizationsDataTable = _dataset.Key_Authorizations.GetChanges(DataRowState.Deleted)
        If Not t2 Is Nothing AndAlso t2.Count() > 0 Then
            Dim str As String = TableToString(t2, True)
            If Plcommpro.DeleteDeviceData(deviceHandle, Enums.TableName(TableNames.userauthorize), str, "") < 0 Then
                Dim error_code As Integer = Plcommpro.PullLastError()
                Return New DeviceExceptionResponse(MyBase.Address, error_code, C3Utils.GetErrorDescription(error_code))
            End If
        End If
        ' Keys are written first, then timezones, then authorizations, because each authorization
        ' record carries a pin and a timezone id that the earlier writes put on the device.
        changes = _dataset.Keys.GetChanges(DataRowState.Added Or DataRowState.Modified)
        If Not changes Is Nothing AndAlso changes.Count() > 0 Then 'inseriamo prima le keys
            Dim str As String = TableToString(changes)
            If Not Plcommpro.SetData(deviceHandle, TableNames.user, str) Then
                Dim error_code As Integer = Plcommpro.PullLastError()
                Return New DeviceExceptionResponse(MyBase.Address, error_code, C3Utils.GetErrorDescription(error_code))
            End If
        End If
        t1 = _dataset.AuthorizationTimes.GetChanges(DataRowState.Added Or DataRowState.Modified)
        If Not t1 Is Nothing AndAlso t1.Count() > 0 Then 'poi le fascie orarie
            Dim str As String = TableToString(t1)
            If Not Plcommpro.SetData(deviceHandle, TableNames.timezone, str) Then
                Dim error_code As Integer = Plcommpro.PullLastError()
                Return New DeviceExceptionResponse(MyBase.Address, error_code, C3Utils.GetErrorDescription(error_code))
            End If
        End If
        t2 = _dataset.Key_Authorizations.GetChanges(DataRowState.Added Or DataRowState.Modified)
        If Not t2 Is Nothing AndAlso t2.Count() > 0 Then 'e infine le autorizzazioni
            Dim str As String = TableToString(t2)
            If Not Plcommpro.SetData(deviceHandle, TableNames.userauthorize, str) Then
                Dim error_code As Integer = Plcommpro.PullLastError()
                Return New DeviceExceptionResponse(MyBase.Address, error_code, C3Utils.GetErrorDescription(error_code))
            End If
        End If

        ' This line is reached only if every delete and write succeeded. An early return leaves
        ' all pending changes in the dataset, including any already applied to the device, so a
        ' repeated Send resends them.
        _dataset.AcceptChanges()
        Return New BoolResponse(MyBase.Address, True)
    End Function

    ''' <summary>
    ''' BoolResponse is the success type. Failures come back as a DeviceExceptionResponse, which
    ''' also derives from C3Response.
    ''' </summary>
    Public Overrides ReadOnly Property ResponseType As System.Type
        Get
            Return GetType(BoolResponse)
        End Get
    End Property
End Class
