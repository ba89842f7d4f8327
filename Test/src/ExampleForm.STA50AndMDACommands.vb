' Partial form code that sends commands to a connected access-control device and reports each
' result as a status message. Configuration changes and Connect copy the form's controls into the
' shared dev object before it is used. The button handlers for the STA50 and MDA families all
' follow one pattern. Each treats the form's dev field as that family's base type, calls
' BeginCommand, makes one or a few device calls inside a Try, and shows any exception in a message
' box. It then hands the built text to EndCommand. Downloads store records in the shared _records
' list, which the MDA save handler later writes to the database.
Imports Obraria.HAL
Imports Obraria.HAL.Plugins
Imports Obraria.Streams
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports MDA
Imports ST.STA50
Imports Test.Reflection

Partial Public Class ExampleForm
    Inherits System.Windows.Forms.Form

#Region " Configuration "


    ''' <summary>
    ''' Runs whenever one of the connection controls is validated or changes selection, so the
    ''' device object follows the form without a Connect. The two Try blocks are independent, so a
    ''' bad timeout never stops the address and configuration from being applied.
    ''' </summary>
    Private Sub configChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
       txtEthIP.Validated, _
       txtEthPort.Validated, _
       txtReadTimeOut.Validated, _
       cmbBaudRates.SelectedIndexChanged, _
       cmbComPorts.SelectedIndexChanged, cmbComPhoneNumber.SelectedIndexChanged, nudNetworkAddress.Validated
        ' With no device selected there is nothing to update, and every step below dereferences
        ' dev.
        If dev Is Nothing Then Exit Sub

        Try
            ' CInt throws on text it cannot convert, for example "abc". That sends control to the
            ' Catch, which puts back the 1000 default.
            If Not dev.Stream Is Nothing Then dev.Stream.ReadTimeout = CInt(txtReadTimeOut.Text)
        Catch ex As Exception
            ' The text box is reset along with the stream so the form keeps showing the timeout
            ' that is actually in use.
            dev.Stream.ReadTimeout = 1000
            txtReadTimeOut.Text = "1000"
        End Try

        Try
            ' The up-down value is a Decimal, so it is converted to Int32 before it becomes the
            ' device address.
            dev.Address = Convert.ToInt32(nudNetworkAddress.Value)
            ' Runs after the address is set, so GetConfig(dev) sees the new address when it
            ' rebuilds the configuration from the controls.
            dev.Config = GetConfig(dev)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region " Common Buttons "
    ''' <summary>
    ''' The device's own disconnect error is shown to the user and not passed back to the caller.
    ''' This lets Connect call it from its Catch without nesting another handler.
    ''' </summary>
    Private Sub Disconnect()
        If dev Is Nothing Then Exit Sub
        Try
            dev.Disconnect()
            UpdateUI()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Address and configuration are pushed again right before connecting, so values edited without
    ''' a Validated event are still used.
    ''' </summary>
    Private Sub Connect()
        If dev Is Nothing Then Exit Sub

        Try
            dev.Address = Convert.ToInt32(nudNetworkAddress.Value)
            dev.Config = GetConfig(dev)
            ' The whole form is disabled while Connect blocks. The user then cannot start a second
            ' command or change settings halfway through.
            Me.Enabled = False
            dev.Connect()
            ' Re-enabled before UpdateUI so the refreshed controls reflect an enabled form. The
            ' Finally repeats this for the failure path.
            Me.Enabled = True
            UpdateUI()
        Catch ex As Exception
            ' A failed connect may leave the link half open, so Disconnect is called to tear it
            ' down before the error is reported.
            Disconnect()
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.Enabled = True
        End Try
    End Sub
#End Region

#Region " Button methods copied from Decoder and Device until I update them"
    ''' <summary>
    ''' Builds one sentence from the Status: door open or closed, plus time, key and date of the
    ''' last access. Format arguments are ordered {0} time, {2} date, {1} key, matching the sentence
    ''' word order.
    ''' </summary>
    Private Sub btnSTA50GetStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSTA50GetStatus.Click
        Dim dev As STA50Base = Me.dev
        Dim msg As String = ""

        ' Each handler leaves msg empty when an exception is caught. EndCommand still runs
        ' afterwards, because every exception is handled inside the Try.
        BeginCommand()
        Try
            Dim st As Status = dev.GetStatus
            msg = "Stato controllo accessi: "
            If st.IsOpen Then msg &= "la porta è attualmente aperta, " Else msg &= "la porta è attualmente chiusa, "
            msg &= String.Format("l'ultimo accesso è stato effettuato alle {0} del {2} utilizzando la chiave {1}", st.LastAccessTime.ToShortTimeString, st.LastAccessKey, st.LastAccessTime.ToShortDateString)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(msg)
    End Sub


    ''' <summary>
    ''' Shows the device firmware version between quotes, so an empty or space-padded version is
    ''' still visible.
    ''' </summary>
    Private Sub btnSTA50GetVersion_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSTA50GetVersion.Click
        Dim dev As STA50Base = Me.dev
        Dim msg As String = ""

        BeginCommand()
        Try
            msg = String.Format("Versione firmware: '{0}'", dev.GetFirmwareVersion)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(msg)
    End Sub

    ''' <summary>
    ''' Sends a fixed list of nine holiday dates. The Boolean result from SetFestivities picks the
    ''' success or failure message.
    ''' </summary>
    Private Sub btnSTA50SetFestivities_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSTA50SetFestivities.Click
        Dim dev As STA50Base = Me.dev
        Dim msg As String = ""

        BeginCommand()
        Try
            ' Date arguments are year, month, day. The year is not sent, and the driver takes a year
            ' before 1979 for an empty slot, so every entry uses year 2000; for example,
            ' New Date(2000, 12, 25) is 25 December.
            If dev.SetFestivities(New Date() {New Date(2000, 1, 1), _
                                              New Date(2000, 1, 6), _
                                              New Date(2000, 4, 25), _
                                              New Date(2000, 5, 1), _
                                              New Date(2000, 6, 2), _
                                              New Date(2000, 8, 15), _
                                              New Date(2000, 11, 1), _
                                              New Date(2000, 12, 25), _
                                              New Date(2000, 12, 26)}) Then
                msg = "Calendario festività impostato consuccesso"
            Else
                msg = "Errore impostando il calendario delle festività"
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(msg)
    End Sub

    ''' <summary>
    ''' Reads the device configuration and shows it in ObjectPropertiesForm, which edits that same
    ''' Configuration object. The edited object is then written back.
    ''' </summary>
    Private Sub btnSTA50Configure_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSTA50Configure.Click
        Dim dev As STA50Base = Me.dev
        Dim msg As String = ""

        BeginCommand()

        Try
            Dim c As Configuration = dev.GetConfiguration
            msg = "Configurazione controllo accessi letta con successo "
            Dim f As New ObjectPropertiesForm
            ' The dialog receives the object itself, so edits made in it are already in c when
            ' SetConfiguration runs.
            f.Object = c
            f.ShowDialog(Me)
            ' The dialog result is not checked, so the configuration is sent back even when the
            ' dialog is closed without changes.
            If dev.SetConfiguration(c) Then
                msg = "Configurazione controllo accessi modificata con successo"
            Else
                msg = "Errore inviando la configurazione al controllo accessi"
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(msg)
    End Sub

    ''' <summary>
    ''' Loads the key list for this device from the database and sends it to the STA50.
    ''' </summary>
    Private Sub btnSTA50SetKeys_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSTA50SetKeys.Click
        Dim dev As STA50Base = Me.dev
        Dim msg As String = ""
        BeginCommand()
        Try

            Dim du As New DatabaseUtilities

            ' GetKeys returns an untyped Object array that must be cast element by element below.
            Dim keys() As Object = du.GetKeys(Me.dev)

            ' An empty table produces only an explanatory message, and the device is never called
            ' with an empty list.
            If keys.Length = 0 Then
                msg = "Nessuna chiave da inviare (Popolare la tabella keys del database)"
            Else
                ' keyList has the same length as keys. For example, 3 keys give keyList(2), with
                ' indexes 0 to 2.
                Dim keyList(keys.Length - 1) As ST.STA50.Key
                Dim i As Integer
                For i = 0 To keyList.Length - 1
                    ' Each element must really be an ST.STA50.Key. Otherwise CType throws
                    ' InvalidCastException, which is reported by the Catch before anything is
                    ' sent.
                    keyList(i) = CType(keys(i), ST.STA50.Key)
                Next
                If dev.SetKeys(keyList) Then
                    msg = "Operazione conclusa con successo"
                Else
                    msg = "Errore inviando i codici chiave"
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(msg)
    End Sub

    ''' <summary>
    ''' Sends a fixed set of protection time slots built from day flags and "start - end" time
    ''' strings.
    ''' </summary>
    Private Sub btnSTA50SendProtectionTimeSlots_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSTA50SenProtectionTimeSlots.Click
        Dim dev As STA50Base = Me.dev
        Dim msg As String = ""

        BeginCommand()

        Try

            ' The day values are combined with Or as bit flags, so this single slot covers Monday
            ' to Friday with one interval, 13:00 to 18:59.
            Dim wed As TimeSlot = New TimeSlot(ST.STA50.Enums.DayOfWeek.MONDAY Or ST.STA50.Enums.DayOfWeek.TUESDAY Or ST.STA50.Enums.DayOfWeek.WEDNESDAY Or ST.STA50.Enums.DayOfWeek.THURSDAY Or ST.STA50.Enums.DayOfWeek.FRIDAY, New String() {"13:00 - 18:59"})
            ' Saturday and Sunday share one slot with three intervals, listed in time order.
            Dim sunsat As TimeSlot = New TimeSlot(ST.STA50.Enums.DayOfWeek.SATURDAY Or ST.STA50.Enums.DayOfWeek.SUNDAY, New String() {"0:00 - 7:29", "12:30 - 13:29", "18:30 - 23:59"})
            ' The weekend slot comes first in the array sent to the device.
            If dev.SetProtection(New TimeSlot() {sunsat, wed}) Then
                msg = "Operazione conclusa con successo"
            Else
                msg = "Errore inviando i le fasce orarie di protezione"
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(msg)
    End Sub

    ''' <summary>
    ''' Same day and interval layout as the protection slots, but each LevelTimeSlot also carries
    ''' the level value 1 and is sent with SetLevels.
    ''' </summary>
    Private Sub btnSTA50SetLevelTimeSlots_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSTA50SetLevelTimeSlots.Click
        Dim dev As STA50Base = Me.dev
        Dim msg As String = ""

        BeginCommand()

        Try

            Dim wed As LevelTimeSlot = New LevelTimeSlot(ST.STA50.Enums.DayOfWeek.MONDAY Or ST.STA50.Enums.DayOfWeek.TUESDAY Or ST.STA50.Enums.DayOfWeek.WEDNESDAY Or ST.STA50.Enums.DayOfWeek.THURSDAY Or ST.STA50.Enums.DayOfWeek.FRIDAY, 1, New String() {"13:00 - 18:59"})
            Dim sunsat As LevelTimeSlot = New LevelTimeSlot(ST.STA50.Enums.DayOfWeek.SATURDAY Or ST.STA50.Enums.DayOfWeek.SUNDAY, 1, New String() {"0:00 - 7:29", "12:30 - 13:29", "18:30 - 23:59"})
            If dev.SetLevels(New LevelTimeSlot() {sunsat, wed}) Then
                msg = "Operazione conclusa con successo"
            Else
                msg = "Errore inviando le fasce orarie di livello"
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(msg)
    End Sub

    ''' <summary>
    ''' Only queries how many records are waiting on the device, without downloading them.
    ''' </summary>
    Private Sub btnSTA50GetCount_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSTA50GetCount.Click
        Dim dev As STA50Base = Me.dev
        Dim msg As String = ""

        BeginCommand()

        Try
            msg = String.Format("{0} record da scaricare", dev.GetCount)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(msg)
    End Sub

    ''' <summary>
    ''' Asks for confirmation first, because clearing the pointers permanently discards data on the
    ''' device.
    ''' </summary>
    Private Sub btnSTA50ClearPointers_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSTA50ClearPointers.Click
        Dim dev As STA50Base = Me.dev
        Dim msg As String = ""

        BeginCommand()
        Try
            ' With YesNo buttons the answer is either Yes or No. Only No cancels, and the device
            ' is not contacted.
            If MessageBox.Show(Me, "Sicuro di voler cancellare definitivamente i dati dalla periferica?", "Domanda", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                msg = "Operazione annullata"
            Else
                If dev.ClearPointers Then
                    msg = "Azzeramento puntatori completato consuccesso"
                Else
                    msg = "Azzeramento puntatori non completato a causa di un errore"
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(msg)
    End Sub

    ''' <summary>
    ''' Sends the PC's local time by default. When the checkbox is cleared, the date picker value is
    ''' sent instead.
    ''' </summary>
    Private Sub btnSTA50SetDateTime_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSTA50SetDateTime.Click
        Dim dev As STA50Base = Me.dev
        Dim msg As String = ""
        BeginCommand()
        Try
            ' Now is taken at click time, so the clock is set to when the command started, not
            ' when the device answers.
            Dim d As Date = Now
            If Not chkSTA50SendCurrentDateTime.Checked Then d = dtpSTA50DateTime.Value
            If dev.SetDateTime(d) Then
                msg = "Invio data e ora  completato consuccesso"
            Else
                msg = "Invio data e ora non completato a causa di un errore"
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(msg)
    End Sub

    Private Sub btnSTA50GetErrors_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSTA50GetErrors.Click
        Dim dev As STA50Base = Me.dev
        Dim msg As String = ""
        BeginCommand()
        Try
            ' The raw error value from the device is turned into readable text by the STA50
            ' DecodeErrors helper.
            msg = ST.STA50.Enums.DecodeErrors(dev.GetErrors)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(msg)
    End Sub

    Private Sub btnSTA50ClearErrors_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSTA50ClearErrors.Click
        Dim dev As STA50Base = Me.dev
        Dim msg As String = ""

        BeginCommand()
        Try
            If dev.ClearErrors Then
                msg = "Azzeramento errori completato consuccesso"
            Else
                msg = "Azzeramento errori non completato a causa di un errore"
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(msg)
    End Sub

    ''' <summary>
    ''' Downloads all records, times the transfer and shows the records in a viewer.
    ''' </summary>
    Private Sub btnSTA50Download_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSTA50Download.Click
        Dim dev As STA50Base = Me.dev
        Dim msg As String = ""

        BeginCommand()
        Try
            Dim dlg As New RecordViewerForm
            ' t1 and t2 surround only GetRecords. For example, 10:00:00.0 to 10:00:02.5 reports
            ' 2.5 sec, and the viewer setup is not counted.
            Dim t1 As Date = Now
            ' The records are copied into the shared _records list. This replaces anything left by
            ' an earlier download from either device family.
            _records = New ArrayList(dev.GetRecords)
            Dim t2 As Date = Now
            dlg.DataSource = _records
            msg = String.Format("{0} records scaricati in {1} sec", _records.Count, (t2 - t1).TotalSeconds)
            ' The viewer is modal, so EndCommand shows the download message only after the user
            ' closes it.
            dlg.ShowDialog(Me)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(msg)
    End Sub

    ''' <summary>
    ''' Generate100Keys works against the database for this device. Its Boolean result picks the
    ''' message, which includes the device address.
    ''' </summary>
    Private Sub btnSTA50Add100Keys_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSTA50Add100Keys.Click
        Dim dev As STA50Base = Me.dev
        Dim msg As String = ""

        BeginCommand()
        Try
            Dim du As New DatabaseUtilities
            If du.Generate100Keys(Me.dev) Then
                msg = String.Format("Aggiunte 100 chiavi alla lista delle chiavi abilitate sulla periferica {0}", Me.dev.Address)
            Else
                msg = "Impossibile completare il comando"
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(msg)
    End Sub

    ''' <summary>
    ''' Same as the STA50 version query, but dev is treated as MDABase.
    ''' </summary>
    Private Sub btnMDAGetVersion_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMDAGetVersion.Click
        Dim dev As MDABase = Me.dev
        Dim msg As String = ""

        BeginCommand()
        Try
            msg = String.Format("Versione firmware: '{0}'", dev.GetFirmwareVersion)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(msg)
    End Sub

    ''' <summary>
    ''' Builds an MDA.KeyList from the database keys and sends it.
    ''' </summary>
    Private Sub btnMDASetKeys_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMDASetKeys.Click
        Dim dev As MDABase = Me.dev
        Dim msg As String = ""

        BeginCommand()

        Try
            Dim du As New DatabaseUtilities
            Dim kl As New MDA.KeyList

            Dim keys() As Object = du.GetKeys(dev)
            Dim k As MDA.Key
            ' The loop variable is typed MDA.Key, so each Object element is converted as it is
            ' read. A non-MDA key throws and is reported by the Catch.
            For Each k In keys
                ' Only the KeyCode of each key goes into the list. Unlike the STA50 handler, an
                ' empty table still sends an empty list.
                kl.Add(k.KeyCode)
            Next

            If dev.SetKeys(kl) Then
                msg = "Operazione conclusa con successo"
            Else
                msg = "Errore inviando i codici chiave"
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(msg)
    End Sub

    ''' <summary>
    ''' Queries only the number of records waiting on the MDA.
    ''' </summary>
    Private Sub btnMDAGetCount_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMDAGetCount.Click
        Dim dev As MDABase = Me.dev
        Dim msg As String = ""

        BeginCommand()
        Try
            msg = String.Format("{0} record da scaricare", dev.GetCount)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(msg)
    End Sub

    ''' <summary>
    ''' Same confirmation flow as the STA50 pointer clear: answering No leaves the device untouched.
    ''' </summary>
    Private Sub btnMDAClearPointers_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMDAClearPointers.Click
        Dim dev As MDABase = Me.dev
        Dim msg As String = ""

        BeginCommand()
        Try
            If MessageBox.Show(Me, "Sicuro di voler cancellare definitivamente i dati dalla periferica?", "Domanda", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                msg = "Operazione annullata"
            Else
                If dev.ClearPointers Then
                    msg = "Azzeramento puntatori completato consuccesso"
                Else
                    msg = "Azzeramento puntatori non completato a causa di un errore"
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(msg)
    End Sub

    ''' <summary>
    ''' Same time source as the STA50 handler, but using the MDA checkbox and date picker.
    ''' </summary>
    Private Sub btnMDASetDateTime_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMDASetDateTime.Click
        Dim dev As MDABase = Me.dev
        Dim msg As String = ""
        BeginCommand()
        Try
            Dim d As Date = Now
            If Not chkMDASendCurrentDateTime.Checked Then d = dtpMDADateTime.Value
            If dev.SetDateTime(d) Then
                msg = "Invio data e ora  completato consuccesso"
            Else
                msg = "Invio data e ora non completato a causa di un errore"
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(msg)
    End Sub

    Private Sub btnMDAGetErrors_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMDAGetErrors.Click
        Dim dev As MDABase = Me.dev
        Dim msg As String = ""
        BeginCommand()
        Try
            ' Error values are decoded with the MDA helper, since the two device families use
            ' separate DecodeErrors functions.
            msg = MDA.Enums.DecodeErrors(dev.GetErrors)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(msg)
    End Sub

    Private Sub btnMDAClearErrors_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMDAClearErrors.Click
        Dim dev As MDABase = Me.dev
        Dim msg As String = ""

        BeginCommand()
        Try
            If dev.ClearErrors Then
                msg = "Azzeramento errori completato consuccesso"
            Else
                msg = "Azzeramento errori non completato a causa di un errore"
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(msg)
    End Sub

    ''' <summary>
    ''' Downloads and times the records like the STA50 download but opens no viewer. The records
    ''' stay in _records for btnMDASave.
    ''' </summary>
    Private Sub btnMDADownload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMDADownload.Click
        Dim dev As MDABase = Me.dev
        Dim msg As String = ""

        BeginCommand()
        Try
            Dim t1 As Date = Now
            _records = New ArrayList(dev.GetRecords)
            Dim t2 As Date = Now
            ' An empty download gets its own message instead of reporting "0 records".
            If _records.Count > 0 Then
                msg = String.Format("{0} records scaricati in {1} sec", _records.Count, (t2 - t1).TotalSeconds)
            Else
                msg = "Nessun record da scaricare"
            End If
            ' UpdateUI runs after _records is replaced, so controls that depend on the downloaded
            ' data are refreshed.
            Me.UpdateUI()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(msg)
    End Sub

    ''' <summary>
    ''' Saves the last downloaded MDA records to the database, reporting every outcome through
    ''' EndCommand and never through a message box.
    ''' </summary>
    Private Sub btnMDASave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMDASave.Click
        Dim msg As String = ""
        ' Only the first element's type is checked. For example, after an STA50 download _records
        ' holds STA50 records, so this reports nothing to save.
        If (_records Is Nothing) OrElse (_records.Count = 0) OrElse Not (TypeOf _records(0) Is MDA.Record) Then
            msg = "Nulla da salvare"
        Else
            Try
                Dim du As New DatabaseUtilities

                Dim l As New List(Of MDA.Record)
                Dim r As MDA.Record
                ' Copies the untyped list into a typed List. A later element that is not an
                ' MDA.Record throws here and lands in the Catch.
                For Each r In _records
                    l.Add(r)
                Next

                ' The database call gets a plain array built from the typed list.
                du.MDASaveRecords(l.ToArray)
                msg = String.Format("{0} records salvati", _records.Count)
            Catch ex As Exception
                ' The inner exception message is appended because database errors often keep their
                ' useful detail there. For example, the result could read "outer: inner".
                msg = ex.Message
                If Not ex.InnerException Is Nothing Then
                    msg &= ": " & ex.InnerException.Message
                End If
            End Try
        End If

        Me.EndCommand(msg)
    End Sub

    ''' <summary>
    ''' Reads the siren alarm times stored for this device's address and uploads them with
    ''' SetAlarms.
    ''' </summary>
    Private Sub btnMDAUploadAlarms_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMDAUploadAlarms.Click
        Dim dev As MDABase = Me.dev
        Dim msg As String = ""
        BeginCommand()
        Try
            Dim du As New DatabaseUtilities
            Dim A() As MDA.Alarm = du.MDAGetAlarms(Me.dev.Address)
            If dev.SetAlarms(A) Then
                msg = "Invio orari sirena completato consuccesso"
            Else
                msg = "Invio orari sirena non completato a causa di un errore"
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(msg)
    End Sub

    ''' <summary>
    ''' Sends a text to the MDA. The number is the selected value of cmbMDATexts and the content is
    ''' the text in cmbMDACurrentText.
    ''' </summary>
    Private Sub btnMDALoadText_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMDALoadText.Click
        Dim dev As MDABase = Me.dev
        Dim msg As String = ""
        BeginCommand()
        Try
            ' CInt turns the bound SelectedValue into an Integer. With nothing selected,
            ' SelectedValue is Nothing and CInt gives 0.
            If dev.LoadText(CInt(cmbMDATexts.SelectedValue), cmbMDACurrentText.Text) Then
                msg = "Invio testo completato consuccesso"
            Else
                msg = "Invio testo non completato a causa di un errore"
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndCommand(msg)
    End Sub
#End Region

End Class
