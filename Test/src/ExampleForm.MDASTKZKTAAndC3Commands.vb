' Runs single commands against a connected device held in the form's shared dev field, with one
' region per device family. Each handler casts dev to that family's base type and calls
' BeginCommand. It then makes one device call inside a Try, builds a status string and passes it
' to EndCommand. Exceptions raised inside the Try are shown in a message box and swallowed, so
' EndCommand is still reached. The STK50 and ZKTA single downloads both store their records in the
' shared _records field, which the view and save handlers read later, so a download must come
' before a save.
Imports Obraria.HAL
Imports STK50 = ST.STK50

Partial Public Class ExampleForm
    Inherits Form

#Region "Form"
#End Region

#Region "MDA test"
    ''' <summary>
    ''' The cast sits outside the Try, so if dev holds another device type the InvalidCastException
    ''' leaves the handler before BeginCommand and no message box appears; every handler here that
    ''' casts dev behaves the same way.
    ''' </summary>
    Private Sub btnMDAClearKeys_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMDAClearKeys.Click
        Dim mdaDevice As MDA.MDABase = CType(dev, MDA.MDABase)
        ' Starts empty so that EndCommand receives an empty string when the device call throws and
        ' the catch block leaves result untouched.
        Dim result As String = ""
        BeginCommand()
        Try
            ' Only the Boolean returned by the device chooses between the two messages; an
            ' exception skips both of them.
            If mdaDevice.ClearKeys() Then
                result = "Azzeramento chiavi completato consuccesso"
            Else
                result = "Azzeramento chiavi non completato a causa di un errore"
            End If
        Catch ex As Exception
            ' The exception is reported here and swallowed so that the EndCommand call below is
            ' still reached.
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(result)
    End Sub

    ''' <summary>
    ''' Same flow as the key clear above, calling ClearAlarms on the same MDA device.
    ''' </summary>
    Private Sub btnMDAClearAlarms_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMDAClearAlarms.Click
        Dim mdaDevice As MDA.MDABase = CType(dev, MDA.MDABase)
        Dim result As String = ""
        BeginCommand()
        Try
            If mdaDevice.ClearAlarms() Then
                result = "Azzeramento orari sirena completato consuccesso"
            Else
                result = "Azzeramento orari sirena non completato a causa di un errore"
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(result)
    End Sub

    Private Sub btnMDAWorkingDays_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMDAWorkingDays.Click
        Dim mdaDevice As MDA.MDABase = CType(dev, MDA.MDABase)
        Dim result As String = ""
        BeginCommand()
        Try
            ' The working days are read from the database inside the Try, so a database failure is
            ' reported through the same message box as a device failure, and nothing is sent.
            Dim db As New DatabaseUtilities
            If mdaDevice.SetWorkingDays(db.GetWorkingDays()) Then
                result = "Invio giorni lavorativi completato consuccesso"
            Else
                result = "Invio giorni lavorativi non completato a causa di un errore"
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(result)
    End Sub

    Private Sub btnMDADownloadEEPROM_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMDADownloadEEPROM.Click
        Dim mdaDevice As MDA.MDABase = CType(dev, MDA.MDABase)
        Dim result As String = ""
        BeginCommand()
        Try

            ' The timestamps bracket only the GetAllRecords call; for example, a start of
            ' 10:00:00.000 and a fine of 10:00:02.500 give 2.5 in the message.
            Dim start As Date = Now
            ' The received bytes go into the form-level _eeprom field rather than a local, so they
            ' remain available after the handler returns.
            _eeprom = mdaDevice.GetAllRecords()
            Dim fine As Date = Now

            ' Length counts the bytes in _eeprom; if GetAllRecords returned Nothing, this line
            ' throws, the catch shows the error and result stays empty.
            result = String.Format("{0} bytes di dato ricevuti in {1} sec", _eeprom.Length, (fine - start).TotalSeconds)

            ' Reached only after _eeprom has been replaced and the message built; an exception
            ' above skips it.
            UpdateUI()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(result)

    End Sub


    ''' <summary>
    ''' Restores the factory configuration with no confirmation prompt, unlike the clear-data
    ''' handlers further down.
    ''' </summary>
    Private Sub btnMDARestoreDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMDARestoreDefault.Click
        Dim mdaDevice As MDA.MDABase = CType(dev, MDA.MDABase)
        Dim result As String = ""
        BeginCommand()
        Try
            If mdaDevice.RestoreDefault() Then
                result = "Ripristino configurazione di fabbrica completato consuccesso"
            Else
                result = "Ripristino configurazione di fabbrica non completato a causa di un errore"
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(result)
    End Sub

#End Region

#Region "STK test"
    Private Sub btnSTK50GetVersion_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSTK50GetVersion.Click
        Dim stk As STK50.STK50Base = CType(dev, STK50.STK50Base)
        Dim result As String = ""
        BeginCommand()
        Try
            ' The version is wrapped in single quotes, so an empty version string still shows as
            ' two quotes instead of vanishing from the message.
            result = String.Format("Versione firmware: '{0}'", stk.GetFirmwareVersion)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(result)
    End Sub

    Private Sub btnSTK50GetCount_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSTK50GetCount.Click
        Dim stk As STK50.STK50Base = CType(dev, STK50.STK50Base)
        Dim result As String = ""
        BeginCommand()
        Try
            ' GetCount only reports how many records are waiting on the device; it does not
            ' download them.
            result = String.Format("{0} record da scaricare", stk.GetCount)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(result)
    End Sub

    Private Sub btnSTK50Download_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSTK50Download.Click
        Dim stk As STK50.STK50Base = CType(dev, STK50.STK50Base)
        Dim result As String = ""
        BeginCommand()
        Try
            Dim start As Date = Now
            ' The device records are copied into a new ArrayList stored in _records, replacing
            ' whatever an earlier STK50 or ZKTA download left there; the view and save handlers
            ' read this field.
            _records = New ArrayList(stk.GetRecords())
            Dim fine As Date = Now

            ' An empty download still overwrites _records, so a later save reports that there is
            ' nothing to save.
            If _records.Count > 0 Then
                result = String.Format("{0} records scaricati in {1} sec", _records.Count, (fine - start).TotalSeconds)
            Else
                result = "Nessun dato da scaricare"
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(result)
    End Sub

    Private Sub btnSTKClearPointers_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSTKClearPointers.Click
        Dim stk As STK50.STK50Base = CType(dev, STK50.STK50Base)
        Dim result As String = ""
        BeginCommand()
        Try
            ' abort is True only when the user answers No; a Yes answer goes on to the device
            ' call.
            Dim abort As Boolean = MessageBox.Show(Me, "Sicuro di voler cancellare definitivamente i dati dalla periferica?", "Domanda", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No

            If abort Then
                result = "Operazione annullata"
            Else
                ' The same variable is reused to hold the device's answer, so from here True means
                ' ClearPointers succeeded, not that the operation was cancelled.
                abort = stk.ClearPointers
                If abort Then
                    result = "Azzeramento errori eseguito con successo"
                Else
                    result = "Errore eseguendo il comando"
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(result)
    End Sub

    Private Sub btnSTK50UploadKeys_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSTK50UploadKeys.Click
        Dim stk As STK50.STK50Base = CType(dev, STK50.STK50Base)
        Dim result As String = ""
        BeginCommand()
        Try
            ' Three fixed key codes are sent together in one SetKeys call, and only the Boolean it
            ' returns decides the message.
            If stk.SetKeys(New STK50.Key() {New STK50.Key("010646950C000021"), New STK50.Key("01C936950C0000F7"), New STK50.Key("013FC03C1100006D")}) Then
                result = "Operazione conclusa con successo"
            Else
                result = "Errore inviando i codici chiave"
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(result)
    End Sub


    ''' <summary>
    ''' The device is cast and BeginCommand and EndCommand run as in the other handlers, but no
    ''' device call is made.
    ''' </summary>
    Private Sub btnSTK50ClearKeys_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSTK50ClearKeys.Click
        Dim stk As STK50.STK50Base = CType(dev, STK50.STK50Base)
        Dim result As String = ""
        BeginCommand()
        Try
            ' The STK50 has no command that clears its keys.
            result = "Non ancora implementato"
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(result)
    End Sub

    Private Sub btnSTK50UploadAlarms_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSTK50UploadAlarms.Click
        Dim stk As STK50.STK50Base = CType(dev, STK50.STK50Base)
        Dim result As String = ""
        BeginCommand()
        Try
            Dim db As New DatabaseUtilities
            ' Alarm times are looked up in the database by this device's address, so each address
            ' gets its own list.
            Dim AlarmHours As Date() = db.STK50GetAlarms(dev.Address)
            ' The whole array and the constant 1 are passed in a single call; what the second
            ' argument selects lies inside SetAlarms.
            If stk.SetAlarms(AlarmHours, 1) Then
                result = "Invio orari sirena completato consuccesso"
            Else
                result = "Invio orari sirena non completato a causa di un errore"
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(result)
    End Sub

    Private Sub btnSTK50SentDateTime_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSTK50SentDateTime.Click
        Dim stk As STK50.STK50Base = CType(dev, STK50.STK50Base)
        Dim result As String = ""
        BeginCommand()
        Try
            ' Now is read once, at click time, so the device receives that instant rather than the
            ' moment the command reaches it.
            Dim DataOra As DateTime = Now
            If Not Me.chkSTK50SendCurrentDateTime.Checked Then 'if not use current date time, but user selected one
                DataOra = Me.dtpSTK50DateTime.Value ' use user selected datetime
            End If
            If stk.SetDateTime(DataOra) Then
                result = "Invio data e ora  completato consuccesso"
            Else
                result = "Invio data e ora non completato a causa di un errore"
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(result)
    End Sub

    Private Sub btnSTK50GetErrors_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSTK50GetErrors.Click
        Dim stk As STK50.STK50Base = CType(dev, STK50.STK50Base)
        Dim result As String = ""
        BeginCommand()
        Try
            ' The raw value from GetErrors is turned into the displayed text by DecodeErrors, and
            ' the result string is whatever that method returns.
            result = STK50.Enums.DecodeErrors(stk.GetErrors)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(result)
    End Sub

    Private Sub btnSTK50ClearErrors_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSTK50ClearErrors.Click
        Dim stk As STK50.STK50Base = CType(dev, STK50.STK50Base)
        Dim result As String = ""
        BeginCommand()
        Try
            ' Unlike ClearPointers, ClearErrors runs without asking the user for confirmation.
            If stk.ClearErrors Then
                result = "Azzeramento errori eseguito con successo"
            Else
                result = "Errore eseguendo il comando"
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(result)
    End Sub

    Private Sub btnSTK50DownloadAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSTK50DownloadAll.Click
        Dim stk As STK50.STK50Base = CType(dev, STK50.STK50Base)
        Dim result As String = ""
        BeginCommand()
        Try
            ' The viewer is created before the download, so a failed download still creates it but
            ' never shows it.
            Dim viewer As New RecordViewerForm

            Dim start As Date = Now
            ' These records stay in a local list and are not stored in _records, so the view and
            ' save buttons do not see them.
            Dim records As New ArrayList(stk.GetAllRecords())
            Dim fine As Date = Now

            viewer.DataSource = records
            ' The message is built before the modal viewer opens, so the time the user spends in
            ' the viewer is not counted.
            result = String.Format("{0} records scaricati in {1} sec", records.Count, (fine - start).TotalSeconds)

            ' ShowDialog blocks until the viewer closes, and EndCommand runs only after that.
            viewer.ShowDialog(Me)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(result)
    End Sub

    ''' <summary>
    ''' Shows whatever the last STK50 or ZKTA single download left in _records, without BeginCommand
    ''' or EndCommand and without checking the field first.
    ''' </summary>
    Private Sub btnSTK50ViewDownloadedData_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSTK50ViewDownloadedData.Click
        Dim viewer As New RecordViewerForm
        viewer.DataSource = _records
        viewer.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' This handler never calls BeginCommand and does not touch dev; it reports only through
    ''' EndCommand.
    ''' </summary>
    Private Sub btnSTK50SaveDownloadedDataToDatabase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSTK50SaveDownloadedDataToDatabase.Click
        Dim result As String = ""
        ' OrElse short-circuits, so Count is never read when _records is Nothing.
        If _records Is Nothing OrElse _records.Count = 0 Then
            result = "Nulla da salvare"
            EndCommand(result)
            Exit Sub
        End If
        ' Only the first element is type-checked; this rejects records left in _records by a ZKTA
        ' download.
        If Not TypeOf _records(0) Is STK50.Record Then
            result = "Nulla da salvare"
            EndCommand(result)
            Exit Sub
        End If
        Try
            Dim db As New DatabaseUtilities
            Dim items As New List(Of STK50.Record)
            ' The typed loop variable casts each element; an element of another type throws
            ' InvalidCastException, and because the save call comes after the loop, nothing is
            ' saved and the catch turns the error into the result text.
            For Each current As STK50.Record In _records
                items.Add(current)
            Next
            ' All collected records go to the database in one call.
            db.STK50SaveRecords(items.ToArray)
            result = String.Format("{0} records salvati", _records.Count)
        Catch ex As Exception
            ' Failures are reported in the status text instead of a message box; for example, an
            ' outer message "Save failed" with an inner "Timeout" gives "Save failed: Timeout",
            ' and only one level of inner exception is appended.
            result = ex.Message
            If ex.InnerException IsNot Nothing Then
                result &= ": " & ex.InnerException.Message
            End If
        End Try
        EndCommand(result)
    End Sub

#End Region

#Region "ZKTA test"
    ''' <summary>
    ''' Same version query as the STK50 handler, against a ZKTA device.
    ''' </summary>
    Private Sub btnZKTAGetVersion_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnZKTAGetVersion.Click
        Dim zktaDevice As ZKTA.ZKTABase = CType(dev, ZKTA.ZKTABase)
        Dim result As String = ""
        BeginCommand()
        Try
            result = String.Format("Versione firmware: '{0}'", zktaDevice.GetFirmwareVersion)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(result)
    End Sub

    Private Sub btnZKTAGetCount_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnZKTAGetCount.Click
        Dim zktaDevice As ZKTA.ZKTABase = CType(dev, ZKTA.ZKTABase)
        Dim result As String = ""
        BeginCommand()
        Try
            result = String.Format("{0} record da scaricare", zktaDevice.GetCount)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(result)
    End Sub

    Private Sub btnZKTAClearData_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnZKTAClearData.Click
        Dim zktaDevice As ZKTA.ZKTABase = CType(dev, ZKTA.ZKTABase)
        Dim result As String = ""
        BeginCommand()
        Try
            ' As in the STK50 handler, abort is True only for a No answer and is then reused for
            ' the result of ClearPointers.
            Dim abort As Boolean = MessageBox.Show(Me, "Sicuro di voler cancellare definitivamente i dati dalla periferica?", "Domanda", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No

            If abort Then
                result = "Operazione annullata"
            Else
                abort = zktaDevice.ClearPointers
                ' When ClearPointers returns False no message is assigned, so EndCommand receives
                ' an empty string.
                If abort Then
                    result = String.Format("Dati cancellati con successo")
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(result)
    End Sub

    Private Sub btnZKTASetTime_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnZKTASetTime.Click
        Dim zktaDevice As ZKTA.ZKTABase = CType(dev, ZKTA.ZKTABase)
        Dim result As String = ""
        BeginCommand()
        Try
            Dim DataOra As DateTime = Now
            If Not Me.chkZKTASendCurrentDateTime.Checked Then 'if not use current date time, but user selected one
                DataOra = Me.dtpZKTADateTime.Value ' use user selected datetime
            End If
            If zktaDevice.SetDateTime(DataOra) Then
                result = "Invio data e ora  completato consuccesso"
            Else
                result = "Invio data e ora non completato a causa di un errore"
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(result)
    End Sub

    Private Sub btnZKTAGetErrors_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnZKTAGetErrors.Click
        Dim zktaDevice As ZKTA.ZKTABase = CType(dev, ZKTA.ZKTABase)
        Dim result As String = ""
        BeginCommand()
        Try
            result = ZKTA.Enums.DecodeErrors(zktaDevice.GetErrors)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(result)
    End Sub

    Private Sub btnZKTADownload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnZKTADownload.Click
        Dim zktaDevice As ZKTA.ZKTABase = CType(dev, ZKTA.ZKTABase)
        Dim result As String = ""
        BeginCommand()
        Try
            Dim viewer As New RecordViewerForm

            Dim start As Date = Now
            ' Overwrites _records, the same field the STK50 download fills, so a later STK50 save
            ' finds ZKTA records and refuses them.
            _records = New ArrayList(zktaDevice.GetRecords())
            Dim fine As Date = Now

            ' The viewer opens only when records arrived; the message is formatted after it closes
            ' but uses times taken before it opened.
            If _records.Count > 0 Then
                viewer.DataSource = _records
                viewer.ShowDialog(Me)
                result = String.Format("{0} records scaricati in {1} sec", _records.Count, (fine - start).TotalSeconds)
            Else
                result = "Nessun record da scaricare"
            End If

            ' UpdateUI runs on both the empty and the non-empty path, but not when GetRecords or
            ' the viewer throws.
            UpdateUI()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(result)
    End Sub

    Private Sub btnZKTASetKeys_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnZKTASetKeys.Click
        Dim zktaDevice As ZKTA.ZKTABase = CType(dev, ZKTA.ZKTABase)
        Dim result As String = ""
        BeginCommand()
        Try
            Throw New NotImplementedException()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(result)
    End Sub

    Private Sub btnZKTAClearKeys_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnZKTAClearKeys.Click
        Dim zktaDevice As ZKTA.ZKTABase = CType(dev, ZKTA.ZKTABase)
        Dim result As String = ""
        BeginCommand()
        Try
            ' Same flow as the MDA key clear, against the ZKTA device.
            If zktaDevice.ClearKeys() Then
                result = "Azzeramento chiavi completato consuccesso"
            Else
                result = "Azzeramento chiavi non completato a causa di un errore"
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(result)
    End Sub

    ''' <summary>
    ''' Mirrors the STK50 save handler for ZKTA records, with the same checks, per-element cast and
    ''' error text, ending in ZKTASaveRecords.
    ''' </summary>
    Private Sub btnZKTASave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnZKTASave.Click
        Dim result As String = ""
        If _records Is Nothing OrElse _records.Count = 0 Then
            result = "Nulla da salvare"
            EndCommand(result)
            Exit Sub
        End If
        ' Rejects _records filled by an STK50 download, since only the first element's type is
        ' checked.
        If Not TypeOf _records(0) Is ZKTA.Record Then
            result = "Nulla da salvare"
            EndCommand(result)
            Exit Sub
        End If
        Try
            Dim db As New DatabaseUtilities
            Dim items As New List(Of ZKTA.Record)
            For Each current As ZKTA.Record In _records
                items.Add(current)
            Next
            ' Saved in one call; the count in the message comes from _records, which equals the
            ' list length because any failing cast ends the loop before this point.
            db.ZKTASaveRecords(items.ToArray)
            result = String.Format("{0} records salvati", _records.Count)
        Catch ex As Exception
            result = ex.Message
            If ex.InnerException IsNot Nothing Then
                result &= ": " & ex.InnerException.Message
            End If
        End Try
        EndCommand(result)

    End Sub

#End Region

#Region "C3 test"
    ''' <summary>
    ''' The C3 handlers repeat the ZKTA version, count, clear and time flows against C3Base.
    ''' </summary>
    Private Sub btnC3GetVersion_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnC3GetVersion.Click
        Dim c3Device As C3.C3Base = CType(dev, C3.C3Base)
        Dim result As String = ""
        BeginCommand()
        Try
            result = String.Format("Versione firmware: '{0}'", c3Device.GetFirmwareVersion)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(result)
    End Sub

    Private Sub btnC3GetCount_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnC3GetCount.Click
        Dim c3Device As C3.C3Base = CType(dev, C3.C3Base)
        Dim result As String = ""
        BeginCommand()
        Try
            ' The count is only reported; this region has no download or save handler, so _records
            ' is never filled from a C3 device.
            result = String.Format("{0} record da scaricare", c3Device.GetCount)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(result)
    End Sub

    Private Sub btnC3ClearData_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnC3ClearData.Click
        Dim c3Device As C3.C3Base = CType(dev, C3.C3Base)
        Dim result As String = ""
        BeginCommand()
        Try
            ' abort is True only for a No answer and then holds the result of ClearPointers, so a
            ' False return leaves result empty.
            Dim abort As Boolean = MessageBox.Show(Me, "Sicuro di voler cancellare definitivamente i dati dalla periferica?", "Domanda", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No

            If abort Then
                result = "Operazione annullata"
            Else
                abort = c3Device.ClearPointers
                If abort Then
                    result = String.Format("Dati cancellati con successo")
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(result)
    End Sub

    Private Sub btnC3SetTime_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnC3SetTime.Click
        Dim c3Device As C3.C3Base = CType(dev, C3.C3Base)
        Dim result As String = ""
        BeginCommand()
        Try
            Dim DataOra As DateTime = Now
            If Not Me.chkC3SendCurrentDateTime.Checked Then 'if not use current date time, but user selected one
                DataOra = Me.dtpC3DateTime.Value ' use user selected datetime
            End If
            ' The time comes from this region's own checkbox and date picker, separate from the
            ' STK50 and ZKTA controls.
            If c3Device.SetDateTime(DataOra) Then
                result = "Invio data e ora  completato consuccesso"
            Else
                result = "Invio data e ora non completato a causa di un errore"
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(result)
    End Sub

#End Region

End Class
