' Button handlers that send commands to the device held in the shared dev field and report each
' outcome as a status string. Most handlers cast dev to the C3 or STC50 driver type and call
' BeginCommand. A Try block then calls one driver method and builds the status text, and
' EndCommand receives that text even after an exception, which only shows a message box. C3
' downloads are kept in the shared _records list, which the save handler later copies into the
' database.
Imports Obraria.HAL
Partial Public Class ExampleForm
    Inherits System.Windows.Forms.Form

#Region "DEVICES"
#Region "C3"
    Private Sub btnC3Download_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnC3Download.Click
        ' The cast runs before BeginCommand and outside the Try, so a device of another type
        ' throws straight out of the handler. A dev of Nothing instead fails inside the Try on the
        ' first call and shows the message box.
        Dim c3Dev As C3.C3Base = CType(dev, C3.C3Base)
        Dim err As String = ""
        ' Operazione veloce non mostro la progress bar
        BeginCommand()
        Try
            Dim vf As New RecordViewerForm()
            ' Only the GetRecords call is timed, not the viewer dialog. For example, 120 records
            ' fetched in 2.5 seconds gives "120 records scaricati in 2.5 sec".
            Dim s As DateTime = Now
            ' _records is replaced on every successful download, even an empty one, so a later
            ' save sees only the latest result. If GetRecords throws, the previous list is kept.
            _records = New ArrayList(c3Dev.GetRecords())
            Dim endTime As DateTime = Now
            If _records.Count > 0 Then
                vf.DataSource = _records
                ' ShowDialog blocks until the viewer is closed, so the status is built only after
                ' the user dismisses it.
                vf.ShowDialog(Me)
                err = String.Format("{0} records scaricati in {1} sec", _records.Count, (endTime - s).TotalSeconds)
            Else
                err = "Nessun record da scaricare"
            End If
            ' Reached only when the download did not throw.
            UpdateUI()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(err)
    End Sub
#Region "chiavi"
    Private Sub btnC3SetKeys_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnC3SetKeys.Click
        Dim c3Dev As C3.C3Base = CType(dev, C3.C3Base)
        Dim err As String = ""
        BeginCommand()
        err = "Non ancora implementato"
        EndCommand(err)
    End Sub

    Private Sub btnC3ClearKeys_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnC3ClearKeys.Click
        Dim c3Dev As C3.C3Base = CType(dev, C3.C3Base)
        Dim err As String = ""
        BeginCommand()
        err = "Non ancora implementato"
        EndCommand(err)
    End Sub
#End Region

    Private Sub btnC3Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnC3Save.Click
        Dim err As String = ""
        ' OrElse short-circuits, so Count and index 0 are read only when the list exists and is
        ' non-empty. Only the first element's type is checked.
        If _records Is Nothing OrElse _records.Count = 0 OrElse Not TypeOf _records(0) Is C3.Record Then
            err = "Nulla da salvare"
        Else
            Try
                ' This handler does not talk to the device, so it skips BeginCommand and reports
                ' failures through the status text rather than a message box.
                Dim db As New DatabaseUtilities()
                ' Non serve retrocompatibilità perchè LORVITOR funziona solo con arraylist
                Dim records As New List(Of C3.Record)
                ' Each element is cast to C3.Record here. A non-record element after the first
                ' would throw InvalidCastException, which the Catch below turns into status text.
                For Each r As C3.Record In _records
                    records.Add(r)
                Next
                db.C3SaveRecords(records.ToArray())
                err = String.Format("{0} records salvati", _records.Count)
            Catch ex As Exception
                ' The inner message is appended as "outer: inner" so the database-level cause
                ' stays visible.
                err = ex.Message
                If ex.InnerException IsNot Nothing Then
                    err &= ": " & ex.InnerException.Message
                End If
            End Try
        End If
        EndCommand(err)
    End Sub

    Private Sub btnC3SetDoorDriveTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnC3SetDoorDriveTime.Click
        Dim c3Dev As C3.C3Base = CType(dev, C3.C3Base)
        Dim err As String = ""
        BeginCommand()
        Try
            ' NumericUpDown.Value is a Decimal, and Convert.ToInt32 rounds half to even, so 2.5
            ' becomes 2 and 3.5 becomes 4.
            If c3Dev.SetDoorDriverTime(Convert.ToInt32(nudC3DoorDriveTime.Value)) Then
                err = "Invio tempo relè completato consuccesso"
            Else
                err = "Invio tempo relè non completato a causa di un errore"
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(err)
    End Sub

    Private Sub btnC3SetIPAddress_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnC3SetIPAddress.Click
        Dim c3Dev As C3.C3Base = CType(dev, C3.C3Base)
        Dim err As String = ""
        BeginCommand()
        Try
            ' The three text boxes are passed exactly as typed, and no address format is checked
            ' before the call.
            If c3Dev.SetIP(txtC3IPAddress.Text, txtC3netmask.Text, txtC3gateway.Text) Then
                err = "Impostazione parametri di rete effettuato con successo"
            Else
                err = "Impostazione parametri di rete fallita"
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(err)
    End Sub

#End Region
#Region "STC50"
    Private Sub btnSTC50GetVersion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSTC50GetVersion.Click
        Dim stc As ST.STC50.STC50Base = CType(dev, ST.STC50.STC50Base)
        Dim err As String = ""
        BeginCommand()
        Try
            ' The version is wrapped in quotes so an empty or blank reply is still visible in the
            ' status.
            err = String.Format("Versione firmware: '{0}'", stc.GetFirmwareVersion())
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(err)
    End Sub

    Private Sub btnSTC50ClearPointers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSTC50ClearPointers.Click
        Dim stc As ST.STC50.STC50Base = CType(dev, ST.STC50.STC50Base)
        Dim err As String = ""
        BeginCommand()
        Try
            ' The prompt comes after BeginCommand and inside the Try. Only No cancels, and any
            ' other answer goes on to the device call.
            If MessageBox.Show(Me, "Sicuro di voler cancellare definitivamente i dati dalla periferica?", "Domanda", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                err = "Operazione annullata"
            Else
                If stc.ClearPointers() Then
                    err = "Azzeramento errori eseguito con successo"
                Else
                    err = "Errore eseguendo il comando"
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(err)
    End Sub

    Private Sub btnSTC50GetCount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSTC50GetCount.Click
        Dim stc As ST.STC50.STC50Base = CType(dev, ST.STC50.STC50Base)
        Dim err As String = ""
        BeginCommand()
        Try
            err = String.Format("{0} record da scaricare", stc.GetCount())
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(err)
    End Sub


    Private Sub btnSTC50DownloadAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSTC50DownloadAll.Click
        Dim stc As ST.STC50.STC50Base = CType(dev, ST.STC50.STC50Base)
        Dim err As String = ""
        ' Operazione veloce non mostro la progress bar
        BeginCommand()
        Try
            Dim vf As New RecordViewerForm()
            Dim s As DateTime = Now
            ' The records stay in a local list and are not stored in _records, so the save handler
            ' never sees STC50 data.
            Dim records As New ArrayList(stc.GetAllRecords())
            Dim endTime As DateTime = Now
            ' Unlike the C3 download, the viewer opens even when zero records arrive, and the
            ' status is built before the dialog.
            vf.DataSource = records
            err = String.Format("{0} records scaricati in {1} sec", records.Count, (endTime - s).TotalSeconds)
            vf.ShowDialog(Me)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(err)
    End Sub

    Private Sub btnSTC50SetDateTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSTC50SetDateTime.Click
        Dim stc As ST.STC50.STC50Base = CType(dev, ST.STC50.STC50Base)
        Dim err As String = ""
        BeginCommand()
        Try
            ' The current time is the default, and the picker value replaces it only when the
            ' checkbox is cleared.
            Dim dt As DateTime = Now()
            If Not chkSTC50SendCurrentDateTime.Checked Then
                dt = dtpSTC50DateTime.Value
            End If
            If stc.SetDateTime(dt) Then
                err = "Invio data e ora  completato consuccesso"
            Else
                err = "Invio data e ora non completato a causa di un errore"
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(err)
    End Sub

    Private Sub btnSTC50GetErrors_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSTC50GetErrors.Click
        Dim stc As ST.STC50.STC50Base = CType(dev, ST.STC50.STC50Base)
        Dim err As String = ""
        BeginCommand()
        Try
            ' The raw value returned by GetErrors is turned into readable text by DecodeErrors,
            ' and that text becomes the status.
            err = ST.STC50.Enums.DecodeErrors(stc.GetErrors())
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(err)
    End Sub

    Private Sub btnSTC50ClearErrors_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSTC50ClearErrors.Click
        Dim stc As ST.STC50.STC50Base = CType(dev, ST.STC50.STC50Base)
        Dim err As String = ""
        BeginCommand()
        Try
            If stc.ClearErrors() Then
                err = "Azzeramento errori eseguito con successo"
            Else
                err = "Errore eseguendo il comando"
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(err)
    End Sub

#End Region

#End Region

    Private Sub chkShowDataFlow_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowDataFlow.CheckStateChanged
        If dev IsNot Nothing Then
            ' When no device exists the change is not applied anywhere.
            dev.RaiseCommunicationEvents = chkShowDataFlow.Checked
        End If
    End Sub

    Private Delegate Sub AddTextDelegate(ByVal str As String)
    Public Delegate Sub UpdateUIDelegate()

End Class
