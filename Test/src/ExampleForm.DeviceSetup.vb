' Drives a test form for several device families through a single device object. The chosen type
' name becomes a device through the factory, and its stream timeout, address and configuration are
' filled from the form's controls. The form then shows only the matching tab page and enables only
' the controls that fit the device's family and link type. Device events feed a traffic log tagged
' by direction and refresh the controls when the link drops. Settings are read from an XML file on
' load and written back on close, and EEPROM text can be loaded, saved, parsed into records,
' viewed or stored.
Imports MDA.Constants
Imports ST
Imports System.Text
Imports System.Threading
Imports System.IO
Imports LORVITOR

Partial Public Class ExampleForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents, so each assignment detaches the Handles dev.* handlers from the old
    ''' instance and attaches them to the new one; Nothing means no device is selected, and
    ''' UpdateUIInternal then disables the link controls.
    ''' </summary>
    Private WithEvents dev As Obraria.HAL.Device

    ''' <summary>
    ''' Builds a new device from a full type name and applies the form's current values to it. If
    ''' any step throws, the error is shown and dev is left as Nothing rather than half set up.
    ''' Callers run UpdateUI after this, since UpdateUI reads dev.
    ''' </summary>
    Private Sub SetDevice(ByVal deviceTypeFullName As String)
        Try
            dev = Obraria.HAL.ObjectFactory(Of Obraria.HAL.Device).Create(deviceTypeFullName)
            ' A factory result of Nothing leaves dev as Nothing with no message, which UpdateUI
            ' treats the same as a failed setup.
            If dev Is Nothing Then Exit Sub

            If dev.Stream IsNot Nothing Then
                Try
                    ' The box's text is converted to the timeout on assignment. A text that cannot
                    ' be used sends control to the inner catch, which falls back to 1000 and
                    ' writes that back to the box so the form matches the device.
                    dev.Stream.ReadTimeout = txtReadTimeOut.Text
                Catch ex As Exception
                    ' Imposto il timeout a 1000ms se quello specificato non è ammissibile
                    dev.Stream.ReadTimeout = 1000
                    txtReadTimeOut.Text = "1000"
                End Try
            End If
            dev.Address = Convert.ToInt32(nudNetworkAddress.Value)
            ' GetConfig reads dev.ConfigType, so dev must already be assigned here. On any error
            ' GetConfig returns DeviceConfig.Empty instead of throwing.
            dev.Config = GetConfig(dev)
            dev.RaiseCommunicationEvents = chkShowDataFlow.Checked
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
            dev = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Can be called from any thread. Off the UI thread, Invoke runs UpdateUIInternal on the UI
    ''' thread and waits for it to finish.
    ''' </summary>
    Private Sub UpdateUI()
        If Me.InvokeRequired Then
            Me.Invoke(New UpdateUIDelegate(AddressOf UpdateUIInternal))
        Else
            UpdateUIInternal()
        End If
    End Sub

    ' Mostra l'unica pagina indicata mascherando tutti i tabpage esterni alle pagine
    ' di impostazione, utilizzato per mostrare le diverse pagine in base al tipo di
    ' dispositivo connesso.
    Private Sub ShowPage(ByVal page As TabPage)
        If page Is Nothing Then
            For Each t As TabPage In tbcMain.TabPages
                If t IsNot tpgSettings Then
                    tbcMain.TabPages.Remove(t)
                End If
            Next
        Else
            For Each t As TabPage In tbcMain.TabPages
                If t IsNot page AndAlso t IsNot tpgSettings Then
                    tbcMain.TabPages.Remove(t)
                End If
            Next
            ' Adds the page only when it is not already in the collection, so repeated calls for
            ' the same device type do not add a second copy.
            If Not tbcMain.TabPages.Contains(page) Then
                tbcMain.TabPages.Add(page)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Picks the single visible tab from the device's base type and then sets each control's
    ''' Enabled state. Only the first matching TypeOf branch applies, and any other type, including
    ''' Nothing, shows just the settings page.
    ''' </summary>
    Private Sub UpdateUIInternal()
        If TypeOf dev Is MDA.MDABase Then
            ShowPage(tpgMDA)
        ElseIf TypeOf dev Is ST.STA50.STA50Base Then
            ShowPage(tpgSTA50)
        ElseIf TypeOf dev Is ST.STK50.STK50Base Then
            ShowPage(tpgSTK50)
        ElseIf TypeOf dev Is ZKTA.ZKTABase Then
            ShowPage(tpgZKTA)
        ElseIf TypeOf dev Is C3.C3Base Then
            ShowPage(tpgC3)
        ElseIf TypeOf dev Is ST.STC50.STC50Base Then
            ShowPage(tpgSTC50)
        Else
            ShowPage(Nothing)
        End If

        nudNetworkAddress.Enabled = dev IsNot Nothing
        txtReadTimeOut.Enabled = dev IsNot Nothing
        ' The record buttons depend only on whether records have been loaded, not on the device
        ' type, because the viewer is shared with other device families.
        btnMDAViewRecords.Enabled = _records IsNot Nothing
        btnMDASave.Enabled = _records IsNot Nothing
        ' In Visual Basic, comparing a string with "" is also true for Nothing, so these buttons
        ' stay disabled both before any EEPROM text is loaded and after an empty file is loaded.
        btnMDASaveEEPROMContent.Enabled = (_eeprom <> "") AndAlso (TypeOf dev Is MDA.MDABase)
        btnMDADownloadEEPROM.Enabled = (TypeOf dev Is MDA.MDABase)
        btnMDASaveEEPROMToDatabase.Enabled = (_eeprom <> "") AndAlso (TypeOf dev Is MDA.MDABase)
        btnMDAViewParse.Enabled = (_eeprom <> "") AndAlso (TypeOf dev Is MDA.MDABase)
        btnMDAUploadAlarms.Enabled = (TypeOf dev Is MDA.MDABase)
        btnMDASetKeys.Enabled = (TypeOf dev Is MDA.MDABase)
        btnMDARestoreDefault.Enabled = (TypeOf dev Is MDA.MDABase)
        btnMDAClearKeys.Enabled = (TypeOf dev Is MDA.MDABase)
        btnMDAWorkingDays.Enabled = (TypeOf dev Is MDA.MDABase)
        ' dev = Nothing -> reset delle UI
        If dev Is Nothing Then
            grpSerial.Enabled = False
            grpEthernet.Enabled = False
            pnlModemConnection.Enabled = False
            ' Leaves early, because every step below reads dev.Stream or dev.GetType().
            Exit Sub
        End If

        ' With a persistent connection selected, exactly one of Connect and Disconnect is enabled,
        ' depending on whether the stream is open. The checkbox itself is locked while such a
        ' connection is open, so it cannot be cleared mid-session.
        btnPersistentConnectionConnect.Enabled = (chkPersistentConnection.Checked AndAlso Not dev.Stream.IsOpen)
        btnPersistentConnectionDisconnect.Enabled = (chkPersistentConnection.Checked AndAlso dev.Stream.IsOpen)
        ' Device settings are frozen while the device reports a connection, so the configuration
        ' cannot change under an open link.
        pnlDeviceSettings.Enabled = Not dev.Connected
        chkPersistentConnection.Enabled = Not (chkPersistentConnection.Checked AndAlso dev.Stream.IsOpen)
        ' Link type decides which settings groups are usable. Only the GSM branch enables the
        ' modem panel and keeps the persistent-connection choice; Ethernet and RS-485 force it
        ' off.
        If DeviceIdentification.IsEthernetDevice(dev.GetType()) Then
            grpSerial.Enabled = False
            grpEthernet.Enabled = True
            pnlModemConnection.Enabled = False
            ' Non è possibile stabilire connessioni persistenti su Ethernet - il NET Framework non supporta il boardcast ai socket UDP
            chkPersistentConnection.Checked = False
        ElseIf DeviceIdentification.IsRS485Device(dev.GetType()) Then
            grpSerial.Enabled = True
            grpEthernet.Enabled = False
            pnlModemConnection.Enabled = False
            ' Non è possibile stabilire connessioni persistenti su RS-485 - il boardcast è forzato da una porta logica
            chkPersistentConnection.Checked = False
        ElseIf DeviceIdentification.IsGSMDevice(dev.GetType()) Then
            grpSerial.Enabled = True
            grpEthernet.Enabled = False
            pnlModemConnection.Enabled = True
            ' Connessione persistente sul modem GSM
        Else
            ' A type that fits none of the three link checks still shows its tab page above, but
            ' all link settings groups are disabled.
            MessageBox.Show(Me, "Tipo di periferica sconosciuto", "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
            grpSerial.Enabled = False
            grpEthernet.Enabled = False
            pnlModemConnection.Enabled = False
        End If

        ' Each time the UI is refreshed, the port box is overwritten with a fixed default for the
        ' device family. This replaces the port loaded from settings for these types; types not
        ' listed keep whatever is in the box.
        If TypeOf dev Is ZKTA.ZKTAEthernet OrElse TypeOf dev Is C3.C3Base Then
            txtEthPort.Text = "4370"
        ElseIf TypeOf dev Is MDA.MDAEthernet Then
            txtEthPort.Text = "33333"
        ElseIf TypeOf dev Is ST.STK50.STK50Ethernet OrElse _
               TypeOf dev Is ST.STA50.STA50Ethernet OrElse _
               TypeOf dev Is ST.STC50.STC50Ethernet Then
            txtEthPort.Text = "4001"
        End If
    End Sub

    ''' <summary>
    ''' Creates the configuration object that matches dev.ConfigType and copies the relevant form
    ''' values into it. The result is DeviceConfig.Empty when the factory cannot create that type or
    ''' when anything throws, and the error is shown in that second case. A config type not listed
    ''' below is returned as created, with its defaults untouched.
    ''' </summary>
    Private Function GetConfig(ByVal dev As Obraria.HAL.Device) As Obraria.HAL.DeviceConfig
        Dim res As Obraria.HAL.DeviceConfig = Obraria.HAL.DeviceConfig.Empty

        Try
            ' CanCreate is checked first, so an unknown config type yields Empty without raising
            ' an exception.
            If Obraria.HAL.ObjectFactory(Of Obraria.HAL.DeviceConfig).CanCreate(dev.ConfigType) Then
                res = Obraria.HAL.ObjectFactory(Of Obraria.HAL.DeviceConfig).Create(dev.ConfigType)
            End If

            If res <> Obraria.HAL.DeviceConfig.Empty Then
                ' Exact type comparison with Is GetType, not TypeOf, so a subclass of a listed
                ' config type falls through with its defaults. The text values are converted on
                ' assignment, and a bad text ends in the catch with Empty.
                If dev.ConfigType Is GetType(MDA.MDA485Config) Then
                    With DirectCast(res, MDA.MDA485Config)
                        .BaudRate = cmbBaudRates.Text
                        .PortName = cmbComPorts.Text
                        .ReadTimeOut = txtReadTimeOut.Text
                    End With
                ElseIf dev.ConfigType Is GetType(MDA.MDAGSMConfig) Then
                    With DirectCast(res, MDA.MDAGSMConfig)
                        .BaudRate = cmbBaudRates.Text
                        .PortName = cmbComPorts.Text
                        .ReadTimeOut = txtReadTimeOut.Text
                        .PhoneNumber = cmbComPhoneNumber.Text
                    End With
                ElseIf dev.ConfigType Is GetType(MDA.MDAEthernetConfig) Then
                    With DirectCast(res, MDA.MDAEthernetConfig)
                        .IPAddress = txtEthIP.Text
                        .Port = txtEthPort.Text
                        .Gateway = txtEthGateway.Text
                        .SubnetMask = txtEthNetmask.Text
                        .ReadTimeOut = txtReadTimeOut.Text
                    End With
                ElseIf dev.ConfigType Is GetType(ST.STx485Config) Then
                    With DirectCast(res, ST.STx485Config)
                        .BaudRate = cmbBaudRates.Text
                        .PortName = cmbComPorts.Text
                        .ReadTimeOut = txtReadTimeOut.Text
                        ' Set to a fixed value here, not from a control, unlike the other fields
                        ' of this config.
                        .DelayBeforeRead = 5
                    End With
                ElseIf dev.ConfigType Is GetType(ST.STxGSMConfig) Then
                    With DirectCast(res, ST.STxGSMConfig)
                        .BaudRate = cmbBaudRates.Text
                        .PortName = cmbComPorts.Text
                        .ReadTimeOut = txtReadTimeOut.Text
                        .PhoneNumber = cmbComPhoneNumber.Text
                    End With
                ElseIf dev.ConfigType Is GetType(ST.STxEthernetConfig) Then
                    With DirectCast(res, ST.STxEthernetConfig)
                        .IPAddress = txtEthIP.Text
                        .Port = txtEthPort.Text
                        .ReadTimeOut = txtReadTimeOut.Text
                    End With
                ElseIf dev.ConfigType Is GetType(ZKTA.ZKTAEthernetConfig) Then
                    With DirectCast(res, ZKTA.ZKTAEthernetConfig)
                        .IPAddress = txtEthIP.Text
                        .Port = txtEthPort.Text
                        .ReadTimeOut = txtReadTimeOut.Text
                    End With
                ElseIf dev.ConfigType Is GetType(C3.C3EthernetConfig) Then
                    With DirectCast(res, C3.C3EthernetConfig)
                        .IPAddress = txtEthIP.Text
                        .Port = txtEthPort.Text
                        .ReadTimeOut = txtReadTimeOut.Text
                        ' Only this config type takes the door id, read from its own numeric
                        ' control.
                        .DoorId = Convert.ToInt32(nudC3DoorId.Value)
                    End With
                End If
            End If

            Return res
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Obraria.HAL.DeviceConfig.Empty
        End Try
    End Function

    ''' <summary>
    ''' Copies the connection and text settings back into _settings and serializes them to the same
    ''' file ExampleForm_Load reads, so the next session starts with these values.
    ''' </summary>
    Private Sub ExampleForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        _settings.Address = Convert.ToInt32(nudNetworkAddress.Value)
        _settings.DeviceType = cmbDeviceType.SelectedValue.ToString()
        _settings.Text = cmbMDACurrentText.Text
        _settings.TextIndex = CType(cmbMDATexts.SelectedValue, Integer)
        _settings.BaudRate = cmbBaudRates.Text
        _settings.ComPortName = cmbComPorts.Text
        _settings.IPAddress = txtEthIP.Text
        _settings.PhoneNumber = cmbComPhoneNumber.Text
        _settings.ReadTimeOut = txtReadTimeOut.Text
        _settings.TCPPort = txtEthPort.Text
        LORVITOR.Serialization.Xml(Of AppSettings).WriteXml(_settings, "app.config")
    End Sub

    ''' <summary>
    ''' Restores the saved settings into the controls, fills the device-type list from the factory's
    ''' table and then builds the device. The device-type handler refreshes the UI, which can
    ''' replace the restored port with the family default. The text and phone lists are filled from
    ''' optional files before the final refresh.
    ''' </summary>
    Private Sub ExampleForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        _settings = LORVITOR.Serialization.Xml(Of AppSettings).ReadXml("app.config")
        cmbComPorts.DataSource = System.IO.Ports.SerialPort.GetPortNames()

        ' Version.ToString(2) gives only major.minor, for example 3.1, and the build number is
        ' added separately.
        Me.Text = String.Format("Applicazione demo per dispositivi Dalsario v{0:2} build {1}", My.Application.Info.Version.ToString(2), My.Application.Info.Version.Build)
        dtpMDADateTime.Value = Now
        nudNetworkAddress.Value = _settings.Address
        cmbMDATexts.SelectedValue = _settings.TextIndex
        cmbMDACurrentText.Text = _settings.Text
        cmbBaudRates.Text = _settings.BaudRate
        cmbComPorts.SelectedItem = _settings.ComPortName
        txtEthIP.Text = _settings.IPAddress
        cmbComPhoneNumber.Text = _settings.PhoneNumber
        txtReadTimeOut.Text = _settings.ReadTimeOut
        txtEthPort.Text = _settings.TCPPort
        ' Imposto i devicetypes disponibili
        cmbDeviceType.DataSource = Obraria.HAL.ObjectFactory(Of Obraria.HAL.Device).TypesTable
        cmbDeviceType.ValueMember = "Value"
        cmbDeviceType.DisplayMember = "Key"
        cmbDeviceType.SelectedValue = _settings.DeviceType
        ' Called directly so the selected type is applied at startup without depending on a
        ' selection-change event.
        cmbDeviceType_SelectedIndexChanged(sender, e)
        SetDevice(_settings.DeviceType)

        LORVITOR.Utils.ComboboxBindEnumeration(cmbMDATexts, GetType(MDA.Enums.TextIndex), False)
        ' When the strings file exists, its lines become suggestions in an editable drop-down;
        ' otherwise the box is a plain text field.
        If File.Exists("mdastrings.txt") Then
            Dim strings() As String = System.IO.File.ReadAllLines("mdastrings.txt")
            cmbMDACurrentText.Items.AddRange(strings)
            cmbMDACurrentText.DropDownStyle = ComboBoxStyle.DropDown
        Else
            cmbMDACurrentText.DropDownStyle = ComboBoxStyle.Simple
        End If

        If File.Exists("phonebook.txt") Then
            cmbComPhoneNumber.Items.Clear()
            Dim strings() As String = System.IO.File.ReadAllLines("phonebook.txt")
            cmbComPhoneNumber.Items.AddRange(strings)
            cmbComPhoneNumber.DropDownStyle = ComboBoxStyle.DropDown
        Else
            cmbComPhoneNumber.DropDownStyle = ComboBoxStyle.Simple
        End If
        UpdateUI()
    End Sub

    ''' <summary>
    ''' One handler serves two buttons, told apart by sender. The first writes the EEPROM text to a
    ''' file as ASCII, the same encoding btnLoadFile_Click reads with, so a loaded file saves back
    ''' unchanged. The second parses the text into records and stores them through
    ''' DatabaseUtilities.
    ''' </summary>
    Private Sub btnSaveEEPROMContent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMDASaveEEPROMContent.Click, btnMDASaveEEPROMToDatabase.Click
        If sender Is btnMDASaveEEPROMContent Then
            If saveFileDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Dim file As System.IO.FileStream = Nothing
                Try
                    file = New System.IO.FileStream(saveFileDialog.FileName, IO.FileMode.Create)
                    Dim data As Byte() = System.Text.Encoding.ASCII.GetBytes(_eeprom)
                    file.Write(data, 0, data.Length)
                Catch ex As Exception
                    MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Finally
                    ' Runs in Finally, so the stream is closed whether or not the write threw;
                    ' file stays Nothing if opening failed.
                    If file IsNot Nothing Then file.Close()
                End Try
            End If
        ElseIf sender Is btnMDASaveEEPROMToDatabase Then
            Try
                Dim db As New DatabaseUtilities
                Dim recs() As MDA.Record = db.MDAParseEEPROMContent(_eeprom)
                db.MDASaveRecords(recs)
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Parses the loaded EEPROM text into records and shows them in a modal viewer, then logs a
    ''' summary through EndCommand. For example, 12 parsed records log "Trovati 12 records validi in
    ''' EEPROM". On error the log gets the message, followed by ": " and the inner exception's
    ''' message when there is one.
    ''' </summary>
    Private Sub btnViewParse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMDAViewParse.Click, btnSTK50ViewParse.Click
        Dim info As String = ""
        Try
            Dim db As New DatabaseUtilities
            Dim records() As MDA.Record
            Dim rf As New RecordViewerForm

            If sender Is btnMDAViewParse Then
                records = db.MDAParseEEPROMContent(_eeprom)
                info = String.Format("Trovati {0} records validi in EEPROM", records.Length)
                rf.DataSource = records
            ElseIf sender Is btnSTK50ViewParse Then

            End If

            rf.ShowDialog(Me)
        Catch ex As Exception
            info = ex.Message
            If ex.InnerException IsNot Nothing Then info &= ": " & ex.InnerException.Message
        End Try

        EndCommand(info)
    End Sub

    ''' <summary>
    ''' Shared by three families' buttons: each shows whatever _records currently holds.
    ''' UpdateUIInternal keeps the MDA button disabled while it is Nothing.
    ''' </summary>
    Private Sub btnViewRecords_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMDAViewRecords.Click, btnZKTAViewRecords.Click, btnC3ViewRecords.Click
        Dim rf As New RecordViewerForm
        rf.DataSource = _records
        rf.ShowDialog(Me)
    End Sub

    Private Sub btnPersistentConnectionConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPersistentConnectionConnect.Click
        Connect()
    End Sub

    Private Sub btnPersistentConnectionDisconnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPersistentConnectionDisconnect.Click
        Disconnect()
    End Sub

    Private Sub chkSendCurrentDateTime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMDASendCurrentDateTime.CheckedChanged
        dtpMDADateTime.Enabled = Not chkMDASendCurrentDateTime.Checked
    End Sub

    Private Sub chkSTA50SendCurrentDateTime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSTA50SendCurrentDateTime.CheckedChanged
        dtpSTA50DateTime.Enabled = Not chkSTA50SendCurrentDateTime.Checked
    End Sub

    Private Sub chkSTK50SendCurrentDateTime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSTK50SendCurrentDateTime.CheckedChanged
        dtpSTK50DateTime.Enabled = Not chkSTK50SendCurrentDateTime.Checked
    End Sub

    Private Sub chkZKTASendCurrentDateTime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkZKTASendCurrentDateTime.CheckedChanged
        dtpZKTADateTime.Enabled = Not chkZKTASendCurrentDateTime.Checked
    End Sub

    Private Sub chkSTC50SendCurrentDateTime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSTC50SendCurrentDateTime.CheckedChanged
        dtpSTC50DateTime.Enabled = Not chkSTC50SendCurrentDateTime.Checked
    End Sub

    Private Sub chkC3SendCurrentDateTime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkC3SendCurrentDateTime.CheckedChanged
        dtpC3DateTime.Enabled = Not chkC3SendCurrentDateTime.Checked
    End Sub

    Private Sub cmbDeviceType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDeviceType.SelectedIndexChanged
        If Not cmbDeviceType.SelectedValue Is Nothing AndAlso TypeOf cmbDeviceType.SelectedValue Is String Then
            SetDevice(cmbDeviceType.SelectedValue.ToString())
            UpdateUI()
            ' UpdateUI has put the type's port in the box: the config is built again from the controls.
            configChanged(sender, e)
        End If
    End Sub

    Private Sub chkPersistentConnection_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPersistentConnection.CheckedChanged
        UpdateUI()
    End Sub

    ''' <summary>
    ''' Shows the message and refreshes the UI, so the connect and disconnect buttons and the
    ''' settings panel follow the new stream state.
    ''' </summary>
    Private Sub dev_ConnectionStateChanged(ByVal sender As Object, ByVal e As Obraria.HAL.DeviceConnectionStateEventArgs) Handles dev.ConnectionStateChanged
        ' The line dropped: the GSM drivers report it as Reconnecting or NoMobilePhoneSignal.
        ' Other connection states are ignored.
        If e.State = Obraria.HAL.Enums.DeviceConnectionState.Disconnected OrElse e.State = Obraria.HAL.Enums.DeviceConnectionState.Reconnecting OrElse
           e.State = Obraria.HAL.Enums.DeviceConnectionState.NoMobilePhoneSignal Then
            MessageBox.Show(Me, "Comunicazione interrotta dal dispositivo remoto", "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
            UpdateUI()
        End If
    End Sub

    ''' <summary>
    ''' Appends to the log on the UI thread. From another thread it calls itself through Invoke with
    ''' the same text, then scrolls so the newest text is visible.
    ''' </summary>
    Private Sub AddText(ByVal str As String)
        If Me.InvokeRequired Then
            Me.Invoke(New AddTextDelegate(AddressOf AddText), str)
        Else
            txtBuffers.AppendText(str)
            txtBuffers.SelectionStart = txtBuffers.Text.Length - 1
            txtBuffers.SelectionLength = 0
            txtBuffers.ScrollToCaret()
        End If
    End Sub

    ''' <summary>
    ''' Writes a "&lt;-" marker on a new line only when the direction changes, so consecutive chunks
    ''' in one direction join on one line. For example, sent "AB", sent "CD", then received "OK"
    ''' gives "-&gt;ABCD" and then "&lt;-OK" on the next line.
    ''' </summary>
    Private Sub AddRX(ByVal buf() As Byte)
        If Not _rxAdding Then
            AddText(vbCrLf & "<-")
            _rxAdding = True
            _txAdding = False
        End If
        ' Bytes are shown as ASCII text, so any non-ASCII byte appears as a replacement character
        ' in the log.
        AddText(Encoding.ASCII.GetString(buf))
    End Sub

    ''' <summary>
    ''' Mirror of AddRX for outgoing data; each method clears the other's flag, so the next chunk in
    ''' the other direction starts a new marked line.
    ''' </summary>
    Private Sub AddTX(ByVal buf() As Byte)
        If Not _txAdding Then
            AddText(vbCrLf & "->")
            _txAdding = True
            _rxAdding = False
        End If
        AddText(Encoding.ASCII.GetString(buf))
    End Sub


    ''' <summary>
    ''' Only shows traffic when the device was created with RaiseCommunicationEvents, which
    ''' SetDevice takes from the show-data-flow checkbox.
    ''' </summary>
    Private Sub dev_DataReceived(ByVal sender As Object, ByVal e As Obraria.HAL.DeviceDataEventArgs) Handles dev.DataReceived
        AddRX(e.Buffer)
    End Sub

    Private Sub dev_DataSent(ByVal sender As Object, ByVal e As Obraria.HAL.DeviceDataEventArgs) Handles dev.DataSent
        AddTX(e.Buffer)
    End Sub

    ''' <summary>
    ''' Reads the whole chosen file as ASCII into _eeprom for both families' buttons. If the open or
    ''' read fails, the previous _eeprom is kept; either way UpdateUI then re-enables or disables
    ''' the EEPROM buttons.
    ''' </summary>
    Private Sub btnLoadFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMDALoadFile.Click, btnSTK50LoadFile.Click
        If openFileDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Dim file As System.IO.FileStream = Nothing
            Try
                file = New System.IO.FileStream(openFileDialog.FileName, IO.FileMode.Open)
                ' The array size comes from the file length converted to Integer, so the whole
                ' file is read in one buffer.
                Dim data(CInt(file.Length) - 1) As Byte
                file.Read(data, 0, data.Length)
                _eeprom = System.Text.Encoding.ASCII.GetString(data)
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message, "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                If file IsNot Nothing Then file.Close()
            End Try
            UpdateUI()
        End If
    End Sub

    ''' <summary>
    ''' Shows the wait cursor, the progress bar and a running message.
    ''' </summary>
    Private Sub BeginCommand()
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        prbMain.Visible = True
        lblInfoText.Text = "Esecuzione comando in corso..."
    End Sub

    ''' <summary>
    ''' Undoes the busy state set by BeginCommand and logs the result text on a new line.
    ''' </summary>
    Private Sub EndCommand(ByVal infoText As String)
        prbMain.Visible = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        AddText(vbCrLf & infoText)
    End Sub
End Class
