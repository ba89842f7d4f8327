Partial Class ExampleForm
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata tramite Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExampleForm))
        Me.tlbMain = New System.Windows.Forms.StatusStrip()
        Me.lblInfoText = New System.Windows.Forms.ToolStripStatusLabel()
        Me.prbMain = New System.Windows.Forms.ToolStripProgressBar()
        Me.txtBuffers = New System.Windows.Forms.TextBox()
        Me.pnlMDA = New System.Windows.Forms.Panel()
        Me.cmbMDATexts = New System.Windows.Forms.ComboBox()
        Me.btnMDAGetVersion = New System.Windows.Forms.Button()
        Me.chkMDASendCurrentDateTime = New System.Windows.Forms.CheckBox()
        Me.btnMDAGetCount = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnMDAClearPointers = New System.Windows.Forms.Button()
        Me.btnMDALoadText = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnMDARestoreDefault = New System.Windows.Forms.Button()
        Me.btnMDALoadFile = New System.Windows.Forms.Button()
        Me.btnMDAViewParse = New System.Windows.Forms.Button()
        Me.btnMDASaveEEPROMToDatabase = New System.Windows.Forms.Button()
        Me.btnMDASaveEEPROMContent = New System.Windows.Forms.Button()
        Me.btnMDASave = New System.Windows.Forms.Button()
        Me.btnMDAViewRecords = New System.Windows.Forms.Button()
        Me.btnMDADownload = New System.Windows.Forms.Button()
        Me.btnMDASetDateTime = New System.Windows.Forms.Button()
        Me.btnMDAClearKeys = New System.Windows.Forms.Button()
        Me.btnMDASetKeys = New System.Windows.Forms.Button()
        Me.btnMDADownloadEEPROM = New System.Windows.Forms.Button()
        Me.btnMDAClearAlarms = New System.Windows.Forms.Button()
        Me.btnMDAWorkingDays = New System.Windows.Forms.Button()
        Me.btnMDAUploadAlarms = New System.Windows.Forms.Button()
        Me.dtpMDADateTime = New System.Windows.Forms.DateTimePicker()
        Me.btnMDAClearErrors = New System.Windows.Forms.Button()
        Me.btnMDAGetErrors = New System.Windows.Forms.Button()
        Me.cmbMDACurrentText = New System.Windows.Forms.ComboBox()
        Me.saveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.tbcMain = New System.Windows.Forms.TabControl()
        Me.tpgSettings = New System.Windows.Forms.TabPage()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.chkShowDataFlow = New System.Windows.Forms.CheckBox()
        Me.txtReadTimeOut = New System.Windows.Forms.TextBox()
        Me.grpSerial = New System.Windows.Forms.GroupBox()
        Me.cmbComPorts = New System.Windows.Forms.ComboBox()
        Me.cmbBaudRates = New System.Windows.Forms.ComboBox()
        Me.pnlModemConnection = New System.Windows.Forms.Panel()
        Me.chkPersistentConnection = New System.Windows.Forms.CheckBox()
        Me.cmbComPhoneNumber = New System.Windows.Forms.ComboBox()
        Me.btnPersistentConnectionConnect = New System.Windows.Forms.Button()
        Me.btnPersistentConnectionDisconnect = New System.Windows.Forms.Button()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.pnlDeviceSettings = New System.Windows.Forms.Panel()
        Me.nudNetworkAddress = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cmbDeviceType = New System.Windows.Forms.ComboBox()
        Me.grpEthernet = New System.Windows.Forms.GroupBox()
        Me.txtEthGateway = New System.Windows.Forms.TextBox()
        Me.txtEthNetmask = New System.Windows.Forms.TextBox()
        Me.txtEthIP = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtEthPort = New System.Windows.Forms.MaskedTextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tpgMDA = New System.Windows.Forms.TabPage()
        Me.tpgSTA50 = New System.Windows.Forms.TabPage()
        Me.btnSTA50Add100Keys = New System.Windows.Forms.Button()
        Me.chkSTA50SendCurrentDateTime = New System.Windows.Forms.CheckBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.dtpSTA50DateTime = New System.Windows.Forms.DateTimePicker()
        Me.btnSTA50GetCount = New System.Windows.Forms.Button()
        Me.btnSTA50ClearPointers = New System.Windows.Forms.Button()
        Me.btnSTA50Download = New System.Windows.Forms.Button()
        Me.btnSTA50SetDateTime = New System.Windows.Forms.Button()
        Me.btnSTA50ClearErrors = New System.Windows.Forms.Button()
        Me.btnSTA50GetErrors = New System.Windows.Forms.Button()
        Me.btnSTA50SetLevelTimeSlots = New System.Windows.Forms.Button()
        Me.btnSTA50SenProtectionTimeSlots = New System.Windows.Forms.Button()
        Me.btnSTA50SetKeys = New System.Windows.Forms.Button()
        Me.btnSTA50SetFestivities = New System.Windows.Forms.Button()
        Me.btnSTA50GetVersion = New System.Windows.Forms.Button()
        Me.btnSTA50Configure = New System.Windows.Forms.Button()
        Me.btnSTA50GetStatus = New System.Windows.Forms.Button()
        Me.tpgSTK50 = New System.Windows.Forms.TabPage()
        Me.pnlSTK50 = New System.Windows.Forms.Panel()
        Me.btnSTK50LoadFile = New System.Windows.Forms.Button()
        Me.btnSTK50ViewParse = New System.Windows.Forms.Button()
        Me.btnSTK50SaveEEPROMToDatabase = New System.Windows.Forms.Button()
        Me.btnSTK50SaveEEPROMContent = New System.Windows.Forms.Button()
        Me.btnSTK50GetVersion = New System.Windows.Forms.Button()
        Me.chkSTK50SendCurrentDateTime = New System.Windows.Forms.CheckBox()
        Me.btnSTK50GetCount = New System.Windows.Forms.Button()
        Me.btnSTKClearPointers = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.btnSTK50SaveDownloadedDataToDatabase = New System.Windows.Forms.Button()
        Me.btnSTK50ViewDownloadedData = New System.Windows.Forms.Button()
        Me.btnSTK50Download = New System.Windows.Forms.Button()
        Me.btnSTK50SentDateTime = New System.Windows.Forms.Button()
        Me.btnSTK50ClearKeys = New System.Windows.Forms.Button()
        Me.btnSTK50UploadKeys = New System.Windows.Forms.Button()
        Me.btnSTK50DownloadAll = New System.Windows.Forms.Button()
        Me.btnSTK50ClearAlarms = New System.Windows.Forms.Button()
        Me.btnSTK50UploadAlarms = New System.Windows.Forms.Button()
        Me.dtpSTK50DateTime = New System.Windows.Forms.DateTimePicker()
        Me.btnSTK50ClearErrors = New System.Windows.Forms.Button()
        Me.btnSTK50GetErrors = New System.Windows.Forms.Button()
        Me.tpgZKTA = New System.Windows.Forms.TabPage()
        Me.pnlZKTA = New System.Windows.Forms.Panel()
        Me.btnZKTASave = New System.Windows.Forms.Button()
        Me.btnZKTAViewRecords = New System.Windows.Forms.Button()
        Me.btnZKTAClearKeys = New System.Windows.Forms.Button()
        Me.btnZKTASetKeys = New System.Windows.Forms.Button()
        Me.btnZKTAGetVersion = New System.Windows.Forms.Button()
        Me.chkZKTASendCurrentDateTime = New System.Windows.Forms.CheckBox()
        Me.btnZKTAGetCount = New System.Windows.Forms.Button()
        Me.btnZKTAClearData = New System.Windows.Forms.Button()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.btnZKTADownload = New System.Windows.Forms.Button()
        Me.btnZKTASetTime = New System.Windows.Forms.Button()
        Me.dtpZKTADateTime = New System.Windows.Forms.DateTimePicker()
        Me.btnZKTAGetErrors = New System.Windows.Forms.Button()
        Me.tpgSTC50 = New System.Windows.Forms.TabPage()
        Me.pnlSTC50 = New System.Windows.Forms.Panel()
        Me.btnSTC50GetVersion = New System.Windows.Forms.Button()
        Me.chkSTC50SendCurrentDateTime = New System.Windows.Forms.CheckBox()
        Me.btnSTC50GetCount = New System.Windows.Forms.Button()
        Me.btnSTC50ClearPointers = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.btnSTC50SetDateTime = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.btnSTC50DownloadAll = New System.Windows.Forms.Button()
        Me.dtpSTC50DateTime = New System.Windows.Forms.DateTimePicker()
        Me.btnSTC50ClearErrors = New System.Windows.Forms.Button()
        Me.btnSTC50GetErrors = New System.Windows.Forms.Button()
        Me.tpgC3 = New System.Windows.Forms.TabPage()
        Me.pnlC3 = New System.Windows.Forms.Panel()
        Me.txtC3netmask = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txtC3gateway = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.txtC3IPAddress = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.nudC3DoorId = New System.Windows.Forms.NumericUpDown()
        Me.nudC3DoorDriveTime = New System.Windows.Forms.NumericUpDown()
        Me.btnC3Save = New System.Windows.Forms.Button()
        Me.btnC3ViewRecords = New System.Windows.Forms.Button()
        Me.btnC3ClearKeys = New System.Windows.Forms.Button()
        Me.btnC3SetKeys = New System.Windows.Forms.Button()
        Me.btnC3GetVersion = New System.Windows.Forms.Button()
        Me.chkC3SendCurrentDateTime = New System.Windows.Forms.CheckBox()
        Me.btnC3GetCount = New System.Windows.Forms.Button()
        Me.btnC3ClearData = New System.Windows.Forms.Button()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.btnC3Download = New System.Windows.Forms.Button()
        Me.btnC3SetDoorDriveTime = New System.Windows.Forms.Button()
        Me.btnC3SetIPAddress = New System.Windows.Forms.Button()
        Me.btnC3SetTime = New System.Windows.Forms.Button()
        Me.dtpC3DateTime = New System.Windows.Forms.DateTimePicker()
        Me.openFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.dtpC3 = New System.Windows.Forms.DateTimePicker()
        Me.tlbMain.SuspendLayout()
        Me.pnlMDA.SuspendLayout()
        Me.tbcMain.SuspendLayout()
        Me.tpgSettings.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.grpSerial.SuspendLayout()
        Me.pnlModemConnection.SuspendLayout()
        Me.pnlDeviceSettings.SuspendLayout()
        CType(Me.nudNetworkAddress, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpEthernet.SuspendLayout()
        Me.tpgMDA.SuspendLayout()
        Me.tpgSTA50.SuspendLayout()
        Me.tpgSTK50.SuspendLayout()
        Me.pnlSTK50.SuspendLayout()
        Me.tpgZKTA.SuspendLayout()
        Me.pnlZKTA.SuspendLayout()
        Me.tpgSTC50.SuspendLayout()
        Me.pnlSTC50.SuspendLayout()
        Me.tpgC3.SuspendLayout()
        Me.pnlC3.SuspendLayout()
        CType(Me.nudC3DoorId, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudC3DoorDriveTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tlbMain
        '
        Me.tlbMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblInfoText, Me.prbMain})
        Me.tlbMain.Location = New System.Drawing.Point(0, 607)
        Me.tlbMain.Name = "tlbMain"
        Me.tlbMain.Size = New System.Drawing.Size(754, 22)
        Me.tlbMain.TabIndex = 15
        Me.tlbMain.Text = "StatusStrip1"
        '
        'lblInfoText
        '
        Me.lblInfoText.Name = "lblInfoText"
        Me.lblInfoText.Size = New System.Drawing.Size(39, 17)
        Me.lblInfoText.Text = "Pronto"
        '
        'prbMain
        '
        Me.prbMain.Name = "prbMain"
        Me.prbMain.Size = New System.Drawing.Size(100, 16)
        Me.prbMain.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.prbMain.Visible = False
        '
        'txtBuffers
        '
        Me.txtBuffers.AcceptsReturn = True
        Me.txtBuffers.AcceptsTab = True
        Me.txtBuffers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtBuffers.Location = New System.Drawing.Point(7, 426)
        Me.txtBuffers.Multiline = True
        Me.txtBuffers.Name = "txtBuffers"
        Me.txtBuffers.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtBuffers.Size = New System.Drawing.Size(745, 178)
        Me.txtBuffers.TabIndex = 4
        '
        'pnlMDA
        '
        Me.pnlMDA.Controls.Add(Me.cmbMDATexts)
        Me.pnlMDA.Controls.Add(Me.btnMDAGetVersion)
        Me.pnlMDA.Controls.Add(Me.chkMDASendCurrentDateTime)
        Me.pnlMDA.Controls.Add(Me.btnMDAGetCount)
        Me.pnlMDA.Controls.Add(Me.Label1)
        Me.pnlMDA.Controls.Add(Me.Label2)
        Me.pnlMDA.Controls.Add(Me.btnMDAClearPointers)
        Me.pnlMDA.Controls.Add(Me.btnMDALoadText)
        Me.pnlMDA.Controls.Add(Me.Label3)
        Me.pnlMDA.Controls.Add(Me.btnMDARestoreDefault)
        Me.pnlMDA.Controls.Add(Me.btnMDALoadFile)
        Me.pnlMDA.Controls.Add(Me.btnMDAViewParse)
        Me.pnlMDA.Controls.Add(Me.btnMDASaveEEPROMToDatabase)
        Me.pnlMDA.Controls.Add(Me.btnMDASaveEEPROMContent)
        Me.pnlMDA.Controls.Add(Me.btnMDASave)
        Me.pnlMDA.Controls.Add(Me.btnMDAViewRecords)
        Me.pnlMDA.Controls.Add(Me.btnMDADownload)
        Me.pnlMDA.Controls.Add(Me.btnMDASetDateTime)
        Me.pnlMDA.Controls.Add(Me.btnMDAClearKeys)
        Me.pnlMDA.Controls.Add(Me.btnMDASetKeys)
        Me.pnlMDA.Controls.Add(Me.btnMDADownloadEEPROM)
        Me.pnlMDA.Controls.Add(Me.btnMDAClearAlarms)
        Me.pnlMDA.Controls.Add(Me.btnMDAWorkingDays)
        Me.pnlMDA.Controls.Add(Me.btnMDAUploadAlarms)
        Me.pnlMDA.Controls.Add(Me.dtpMDADateTime)
        Me.pnlMDA.Controls.Add(Me.btnMDAClearErrors)
        Me.pnlMDA.Controls.Add(Me.btnMDAGetErrors)
        Me.pnlMDA.Controls.Add(Me.cmbMDACurrentText)
        Me.pnlMDA.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMDA.Location = New System.Drawing.Point(3, 3)
        Me.pnlMDA.Name = "pnlMDA"
        Me.pnlMDA.Size = New System.Drawing.Size(735, 391)
        Me.pnlMDA.TabIndex = 13
        '
        'cmbMDATexts
        '
        Me.cmbMDATexts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMDATexts.FormattingEnabled = True
        Me.cmbMDATexts.Location = New System.Drawing.Point(202, 90)
        Me.cmbMDATexts.Name = "cmbMDATexts"
        Me.cmbMDATexts.Size = New System.Drawing.Size(323, 21)
        Me.cmbMDATexts.TabIndex = 11
        '
        'btnMDAGetVersion
        '
        Me.btnMDAGetVersion.Location = New System.Drawing.Point(3, 3)
        Me.btnMDAGetVersion.Name = "btnMDAGetVersion"
        Me.btnMDAGetVersion.Size = New System.Drawing.Size(150, 23)
        Me.btnMDAGetVersion.TabIndex = 0
        Me.btnMDAGetVersion.Text = "Leggi versione"
        Me.btnMDAGetVersion.UseVisualStyleBackColor = True
        '
        'chkMDASendCurrentDateTime
        '
        Me.chkMDASendCurrentDateTime.AutoSize = True
        Me.chkMDASendCurrentDateTime.Location = New System.Drawing.Point(531, 181)
        Me.chkMDASendCurrentDateTime.Name = "chkMDASendCurrentDateTime"
        Me.chkMDASendCurrentDateTime.Size = New System.Drawing.Size(131, 17)
        Me.chkMDASendCurrentDateTime.TabIndex = 10
        Me.chkMDASendCurrentDateTime.Text = "Invia data e ora attuali"
        Me.chkMDASendCurrentDateTime.UseVisualStyleBackColor = True
        '
        'btnMDAGetCount
        '
        Me.btnMDAGetCount.Location = New System.Drawing.Point(3, 32)
        Me.btnMDAGetCount.Name = "btnMDAGetCount"
        Me.btnMDAGetCount.Size = New System.Drawing.Size(150, 23)
        Me.btnMDAGetCount.TabIndex = 0
        Me.btnMDAGetCount.Text = "N. di record da scaricare"
        Me.btnMDAGetCount.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(165, 93)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "indice"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(531, 93)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(37, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Testo:"
        '
        'btnMDAClearPointers
        '
        Me.btnMDAClearPointers.Location = New System.Drawing.Point(3, 61)
        Me.btnMDAClearPointers.Name = "btnMDAClearPointers"
        Me.btnMDAClearPointers.Size = New System.Drawing.Size(150, 23)
        Me.btnMDAClearPointers.TabIndex = 0
        Me.btnMDAClearPointers.Text = "Azzera puntatori"
        Me.btnMDAClearPointers.UseVisualStyleBackColor = True
        '
        'btnMDALoadText
        '
        Me.btnMDALoadText.Location = New System.Drawing.Point(3, 90)
        Me.btnMDALoadText.Name = "btnMDALoadText"
        Me.btnMDALoadText.Size = New System.Drawing.Size(150, 23)
        Me.btnMDALoadText.TabIndex = 0
        Me.btnMDALoadText.Text = "Carica testo"
        Me.btnMDALoadText.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(167, 182)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(33, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Data:"
        '
        'btnMDARestoreDefault
        '
        Me.btnMDARestoreDefault.Location = New System.Drawing.Point(3, 293)
        Me.btnMDARestoreDefault.Name = "btnMDARestoreDefault"
        Me.btnMDARestoreDefault.Size = New System.Drawing.Size(150, 23)
        Me.btnMDARestoreDefault.TabIndex = 0
        Me.btnMDARestoreDefault.Text = "Ripristina configurazione"
        Me.btnMDARestoreDefault.UseVisualStyleBackColor = True
        '
        'btnMDALoadFile
        '
        Me.btnMDALoadFile.BackColor = System.Drawing.SystemColors.Control
        Me.btnMDALoadFile.Location = New System.Drawing.Point(568, 264)
        Me.btnMDALoadFile.Name = "btnMDALoadFile"
        Me.btnMDALoadFile.Size = New System.Drawing.Size(116, 23)
        Me.btnMDALoadFile.TabIndex = 0
        Me.btnMDALoadFile.Text = "Carica file EEPROM..."
        Me.btnMDALoadFile.UseVisualStyleBackColor = False
        '
        'btnMDAViewParse
        '
        Me.btnMDAViewParse.BackColor = System.Drawing.SystemColors.Control
        Me.btnMDAViewParse.Location = New System.Drawing.Point(170, 264)
        Me.btnMDAViewParse.Name = "btnMDAViewParse"
        Me.btnMDAViewParse.Size = New System.Drawing.Size(148, 23)
        Me.btnMDAViewParse.TabIndex = 0
        Me.btnMDAViewParse.Text = "Visualizza record validi..."
        Me.btnMDAViewParse.UseVisualStyleBackColor = False
        '
        'btnMDASaveEEPROMToDatabase
        '
        Me.btnMDASaveEEPROMToDatabase.BackColor = System.Drawing.SystemColors.Control
        Me.btnMDASaveEEPROMToDatabase.Location = New System.Drawing.Point(446, 264)
        Me.btnMDASaveEEPROMToDatabase.Name = "btnMDASaveEEPROMToDatabase"
        Me.btnMDASaveEEPROMToDatabase.Size = New System.Drawing.Size(116, 23)
        Me.btnMDASaveEEPROMToDatabase.TabIndex = 0
        Me.btnMDASaveEEPROMToDatabase.Text = "Salva su database"
        Me.btnMDASaveEEPROMToDatabase.UseVisualStyleBackColor = False
        '
        'btnMDASaveEEPROMContent
        '
        Me.btnMDASaveEEPROMContent.BackColor = System.Drawing.SystemColors.Control
        Me.btnMDASaveEEPROMContent.Location = New System.Drawing.Point(324, 264)
        Me.btnMDASaveEEPROMContent.Name = "btnMDASaveEEPROMContent"
        Me.btnMDASaveEEPROMContent.Size = New System.Drawing.Size(116, 23)
        Me.btnMDASaveEEPROMContent.TabIndex = 0
        Me.btnMDASaveEEPROMContent.Text = "Salva su file..."
        Me.btnMDASaveEEPROMContent.UseVisualStyleBackColor = False
        '
        'btnMDASave
        '
        Me.btnMDASave.Location = New System.Drawing.Point(324, 322)
        Me.btnMDASave.Name = "btnMDASave"
        Me.btnMDASave.Size = New System.Drawing.Size(116, 23)
        Me.btnMDASave.TabIndex = 0
        Me.btnMDASave.Text = "Salva sul database"
        Me.btnMDASave.UseVisualStyleBackColor = True
        '
        'btnMDAViewRecords
        '
        Me.btnMDAViewRecords.Location = New System.Drawing.Point(170, 322)
        Me.btnMDAViewRecords.Name = "btnMDAViewRecords"
        Me.btnMDAViewRecords.Size = New System.Drawing.Size(148, 23)
        Me.btnMDAViewRecords.TabIndex = 0
        Me.btnMDAViewRecords.Text = "Visualizza dati scaricati..."
        Me.btnMDAViewRecords.UseVisualStyleBackColor = True
        '
        'btnMDADownload
        '
        Me.btnMDADownload.Location = New System.Drawing.Point(3, 322)
        Me.btnMDADownload.Name = "btnMDADownload"
        Me.btnMDADownload.Size = New System.Drawing.Size(150, 23)
        Me.btnMDADownload.TabIndex = 0
        Me.btnMDADownload.Text = "Scarica dati"
        Me.btnMDADownload.UseVisualStyleBackColor = True
        '
        'btnMDASetDateTime
        '
        Me.btnMDASetDateTime.Location = New System.Drawing.Point(3, 177)
        Me.btnMDASetDateTime.Name = "btnMDASetDateTime"
        Me.btnMDASetDateTime.Size = New System.Drawing.Size(150, 23)
        Me.btnMDASetDateTime.TabIndex = 0
        Me.btnMDASetDateTime.Text = "Imposta data e ora"
        Me.btnMDASetDateTime.UseVisualStyleBackColor = True
        '
        'btnMDAClearKeys
        '
        Me.btnMDAClearKeys.Location = New System.Drawing.Point(170, 119)
        Me.btnMDAClearKeys.Name = "btnMDAClearKeys"
        Me.btnMDAClearKeys.Size = New System.Drawing.Size(148, 23)
        Me.btnMDAClearKeys.TabIndex = 0
        Me.btnMDAClearKeys.Text = "Cancella Chiavi"
        Me.btnMDAClearKeys.UseVisualStyleBackColor = True
        '
        'btnMDASetKeys
        '
        Me.btnMDASetKeys.Location = New System.Drawing.Point(3, 119)
        Me.btnMDASetKeys.Name = "btnMDASetKeys"
        Me.btnMDASetKeys.Size = New System.Drawing.Size(150, 23)
        Me.btnMDASetKeys.TabIndex = 0
        Me.btnMDASetKeys.Text = "Upload Chiavi"
        Me.btnMDASetKeys.UseVisualStyleBackColor = True
        '
        'btnMDADownloadEEPROM
        '
        Me.btnMDADownloadEEPROM.Location = New System.Drawing.Point(3, 264)
        Me.btnMDADownloadEEPROM.Name = "btnMDADownloadEEPROM"
        Me.btnMDADownloadEEPROM.Size = New System.Drawing.Size(150, 23)
        Me.btnMDADownloadEEPROM.TabIndex = 0
        Me.btnMDADownloadEEPROM.Text = "Scarica EEPROM"
        Me.btnMDADownloadEEPROM.UseVisualStyleBackColor = True
        '
        'btnMDAClearAlarms
        '
        Me.btnMDAClearAlarms.Location = New System.Drawing.Point(170, 148)
        Me.btnMDAClearAlarms.Name = "btnMDAClearAlarms"
        Me.btnMDAClearAlarms.Size = New System.Drawing.Size(148, 23)
        Me.btnMDAClearAlarms.TabIndex = 0
        Me.btnMDAClearAlarms.Text = "Cancella orari sirena"
        Me.btnMDAClearAlarms.UseVisualStyleBackColor = True
        '
        'btnMDAWorkingDays
        '
        Me.btnMDAWorkingDays.Location = New System.Drawing.Point(324, 148)
        Me.btnMDAWorkingDays.Name = "btnMDAWorkingDays"
        Me.btnMDAWorkingDays.Size = New System.Drawing.Size(201, 23)
        Me.btnMDAWorkingDays.TabIndex = 0
        Me.btnMDAWorkingDays.Text = "Upload giorni lavorativi"
        Me.btnMDAWorkingDays.UseVisualStyleBackColor = True
        '
        'btnMDAUploadAlarms
        '
        Me.btnMDAUploadAlarms.Location = New System.Drawing.Point(3, 148)
        Me.btnMDAUploadAlarms.Name = "btnMDAUploadAlarms"
        Me.btnMDAUploadAlarms.Size = New System.Drawing.Size(150, 23)
        Me.btnMDAUploadAlarms.TabIndex = 0
        Me.btnMDAUploadAlarms.Text = "Upload orari sirena"
        Me.btnMDAUploadAlarms.UseVisualStyleBackColor = True
        '
        'dtpMDADateTime
        '
        Me.dtpMDADateTime.CustomFormat = "dd-MM-yy HH:mm:ss"
        Me.dtpMDADateTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpMDADateTime.Location = New System.Drawing.Point(202, 178)
        Me.dtpMDADateTime.Name = "dtpMDADateTime"
        Me.dtpMDADateTime.Size = New System.Drawing.Size(323, 20)
        Me.dtpMDADateTime.TabIndex = 3
        '
        'btnMDAClearErrors
        '
        Me.btnMDAClearErrors.Location = New System.Drawing.Point(3, 235)
        Me.btnMDAClearErrors.Name = "btnMDAClearErrors"
        Me.btnMDAClearErrors.Size = New System.Drawing.Size(150, 23)
        Me.btnMDAClearErrors.TabIndex = 0
        Me.btnMDAClearErrors.Text = "Cancella errori"
        Me.btnMDAClearErrors.UseVisualStyleBackColor = True
        '
        'btnMDAGetErrors
        '
        Me.btnMDAGetErrors.Location = New System.Drawing.Point(3, 206)
        Me.btnMDAGetErrors.Name = "btnMDAGetErrors"
        Me.btnMDAGetErrors.Size = New System.Drawing.Size(150, 23)
        Me.btnMDAGetErrors.TabIndex = 0
        Me.btnMDAGetErrors.Text = "Leggi stato errori"
        Me.btnMDAGetErrors.UseVisualStyleBackColor = True
        '
        'cmbMDACurrentText
        '
        Me.cmbMDACurrentText.Location = New System.Drawing.Point(574, 90)
        Me.cmbMDACurrentText.MaxLength = 20
        Me.cmbMDACurrentText.Name = "cmbMDACurrentText"
        Me.cmbMDACurrentText.Size = New System.Drawing.Size(158, 21)
        Me.cmbMDACurrentText.TabIndex = 1
        Me.cmbMDACurrentText.Text = "Dalsario"
        '
        'tbcMain
        '
        Me.tbcMain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbcMain.Controls.Add(Me.tpgSettings)
        Me.tbcMain.Controls.Add(Me.tpgMDA)
        Me.tbcMain.Controls.Add(Me.tpgSTA50)
        Me.tbcMain.Controls.Add(Me.tpgSTK50)
        Me.tbcMain.Controls.Add(Me.tpgZKTA)
        Me.tbcMain.Controls.Add(Me.tpgSTC50)
        Me.tbcMain.Controls.Add(Me.tpgC3)
        Me.tbcMain.Location = New System.Drawing.Point(3, 1)
        Me.tbcMain.Name = "tbcMain"
        Me.tbcMain.SelectedIndex = 0
        Me.tbcMain.Size = New System.Drawing.Size(749, 423)
        Me.tbcMain.TabIndex = 16
        '
        'tpgSettings
        '
        Me.tpgSettings.Controls.Add(Me.Panel1)
        Me.tpgSettings.Location = New System.Drawing.Point(4, 22)
        Me.tpgSettings.Name = "tpgSettings"
        Me.tpgSettings.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgSettings.Size = New System.Drawing.Size(741, 397)
        Me.tpgSettings.TabIndex = 1
        Me.tpgSettings.Text = "Impostazioni hardware"
        Me.tpgSettings.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.chkShowDataFlow)
        Me.Panel1.Controls.Add(Me.txtReadTimeOut)
        Me.Panel1.Controls.Add(Me.grpSerial)
        Me.Panel1.Controls.Add(Me.pnlDeviceSettings)
        Me.Panel1.Controls.Add(Me.grpEthernet)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Location = New System.Drawing.Point(6, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(704, 322)
        Me.Panel1.TabIndex = 17
        '
        'chkShowDataFlow
        '
        Me.chkShowDataFlow.AutoSize = True
        Me.chkShowDataFlow.Location = New System.Drawing.Point(209, 39)
        Me.chkShowDataFlow.Name = "chkShowDataFlow"
        Me.chkShowDataFlow.Size = New System.Drawing.Size(113, 17)
        Me.chkShowDataFlow.TabIndex = 20
        Me.chkShowDataFlow.Text = "Mostra traffico dati"
        Me.chkShowDataFlow.UseVisualStyleBackColor = True
        '
        'txtReadTimeOut
        '
        Me.txtReadTimeOut.Location = New System.Drawing.Point(93, 37)
        Me.txtReadTimeOut.Name = "txtReadTimeOut"
        Me.txtReadTimeOut.Size = New System.Drawing.Size(87, 20)
        Me.txtReadTimeOut.TabIndex = 15
        '
        'grpSerial
        '
        Me.grpSerial.Controls.Add(Me.cmbComPorts)
        Me.grpSerial.Controls.Add(Me.cmbBaudRates)
        Me.grpSerial.Controls.Add(Me.pnlModemConnection)
        Me.grpSerial.Controls.Add(Me.Label13)
        Me.grpSerial.Controls.Add(Me.Label12)
        Me.grpSerial.Location = New System.Drawing.Point(209, 63)
        Me.grpSerial.Name = "grpSerial"
        Me.grpSerial.Size = New System.Drawing.Size(225, 147)
        Me.grpSerial.TabIndex = 19
        Me.grpSerial.TabStop = False
        Me.grpSerial.Text = "Impostazioni periferica seriale"
        '
        'cmbComPorts
        '
        Me.cmbComPorts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbComPorts.FormattingEnabled = True
        Me.cmbComPorts.Location = New System.Drawing.Point(87, 19)
        Me.cmbComPorts.Name = "cmbComPorts"
        Me.cmbComPorts.Size = New System.Drawing.Size(121, 21)
        Me.cmbComPorts.TabIndex = 14
        '
        'cmbBaudRates
        '
        Me.cmbBaudRates.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBaudRates.FormattingEnabled = True
        Me.cmbBaudRates.Items.AddRange(New Object() {"9600", "19200", "38400", "57600", "115200"})
        Me.cmbBaudRates.Location = New System.Drawing.Point(87, 46)
        Me.cmbBaudRates.Name = "cmbBaudRates"
        Me.cmbBaudRates.Size = New System.Drawing.Size(121, 21)
        Me.cmbBaudRates.TabIndex = 14
        '
        'pnlModemConnection
        '
        Me.pnlModemConnection.Controls.Add(Me.chkPersistentConnection)
        Me.pnlModemConnection.Controls.Add(Me.cmbComPhoneNumber)
        Me.pnlModemConnection.Controls.Add(Me.btnPersistentConnectionConnect)
        Me.pnlModemConnection.Controls.Add(Me.btnPersistentConnectionDisconnect)
        Me.pnlModemConnection.Controls.Add(Me.Label14)
        Me.pnlModemConnection.Location = New System.Drawing.Point(5, 70)
        Me.pnlModemConnection.Name = "pnlModemConnection"
        Me.pnlModemConnection.Size = New System.Drawing.Size(206, 72)
        Me.pnlModemConnection.TabIndex = 18
        '
        'chkPersistentConnection
        '
        Me.chkPersistentConnection.AutoSize = True
        Me.chkPersistentConnection.Location = New System.Drawing.Point(3, 26)
        Me.chkPersistentConnection.Name = "chkPersistentConnection"
        Me.chkPersistentConnection.Size = New System.Drawing.Size(197, 17)
        Me.chkPersistentConnection.TabIndex = 16
        Me.chkPersistentConnection.Text = "Utilizza una connessione persistente"
        Me.chkPersistentConnection.UseVisualStyleBackColor = True
        '
        'cmbComPhoneNumber
        '
        Me.cmbComPhoneNumber.FormattingEnabled = True
        Me.cmbComPhoneNumber.Location = New System.Drawing.Point(82, 3)
        Me.cmbComPhoneNumber.Name = "cmbComPhoneNumber"
        Me.cmbComPhoneNumber.Size = New System.Drawing.Size(121, 21)
        Me.cmbComPhoneNumber.TabIndex = 14
        '
        'btnPersistentConnectionConnect
        '
        Me.btnPersistentConnectionConnect.Location = New System.Drawing.Point(3, 46)
        Me.btnPersistentConnectionConnect.Name = "btnPersistentConnectionConnect"
        Me.btnPersistentConnectionConnect.Size = New System.Drawing.Size(75, 23)
        Me.btnPersistentConnectionConnect.TabIndex = 17
        Me.btnPersistentConnectionConnect.Text = "Connetti"
        Me.btnPersistentConnectionConnect.UseVisualStyleBackColor = True
        '
        'btnPersistentConnectionDisconnect
        '
        Me.btnPersistentConnectionDisconnect.Location = New System.Drawing.Point(84, 46)
        Me.btnPersistentConnectionDisconnect.Name = "btnPersistentConnectionDisconnect"
        Me.btnPersistentConnectionDisconnect.Size = New System.Drawing.Size(75, 23)
        Me.btnPersistentConnectionDisconnect.TabIndex = 17
        Me.btnPersistentConnectionDisconnect.Text = "Disconnetti"
        Me.btnPersistentConnectionDisconnect.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(1, 6)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(59, 13)
        Me.Label14.TabIndex = 13
        Me.Label14.Text = "N. telefono"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(6, 22)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(62, 13)
        Me.Label13.TabIndex = 13
        Me.Label13.Text = "Porta COM:"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(6, 48)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(53, 13)
        Me.Label12.TabIndex = 13
        Me.Label12.Text = "Baudrate:"
        '
        'pnlDeviceSettings
        '
        Me.pnlDeviceSettings.Controls.Add(Me.nudNetworkAddress)
        Me.pnlDeviceSettings.Controls.Add(Me.Label7)
        Me.pnlDeviceSettings.Controls.Add(Me.Label9)
        Me.pnlDeviceSettings.Controls.Add(Me.cmbDeviceType)
        Me.pnlDeviceSettings.Location = New System.Drawing.Point(6, 3)
        Me.pnlDeviceSettings.Name = "pnlDeviceSettings"
        Me.pnlDeviceSettings.Size = New System.Drawing.Size(695, 28)
        Me.pnlDeviceSettings.TabIndex = 18
        '
        'nudNetworkAddress
        '
        Me.nudNetworkAddress.Location = New System.Drawing.Point(87, 5)
        Me.nudNetworkAddress.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.nudNetworkAddress.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudNetworkAddress.Name = "nudNetworkAddress"
        Me.nudNetworkAddress.Size = New System.Drawing.Size(71, 20)
        Me.nudNetworkAddress.TabIndex = 12
        Me.nudNetworkAddress.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(164, 7)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(123, 13)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "Driver di comunicazione:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 7)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(75, 13)
        Me.Label9.TabIndex = 13
        Me.Label9.Text = "Indirizzo fisico:"
        '
        'cmbDeviceType
        '
        Me.cmbDeviceType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDeviceType.FormattingEnabled = True
        Me.cmbDeviceType.Items.AddRange(New Object() {"Ethernet", "RS232/RS485"})
        Me.cmbDeviceType.Location = New System.Drawing.Point(290, 4)
        Me.cmbDeviceType.MaxDropDownItems = 25
        Me.cmbDeviceType.Name = "cmbDeviceType"
        Me.cmbDeviceType.Size = New System.Drawing.Size(312, 21)
        Me.cmbDeviceType.TabIndex = 15
        '
        'grpEthernet
        '
        Me.grpEthernet.Controls.Add(Me.txtEthGateway)
        Me.grpEthernet.Controls.Add(Me.txtEthNetmask)
        Me.grpEthernet.Controls.Add(Me.txtEthIP)
        Me.grpEthernet.Controls.Add(Me.Label17)
        Me.grpEthernet.Controls.Add(Me.txtEthPort)
        Me.grpEthernet.Controls.Add(Me.Label16)
        Me.grpEthernet.Controls.Add(Me.Label10)
        Me.grpEthernet.Controls.Add(Me.Label8)
        Me.grpEthernet.Location = New System.Drawing.Point(6, 63)
        Me.grpEthernet.Name = "grpEthernet"
        Me.grpEthernet.Size = New System.Drawing.Size(197, 147)
        Me.grpEthernet.TabIndex = 19
        Me.grpEthernet.TabStop = False
        Me.grpEthernet.Text = "Impostazioni periferica Ethernet"
        '
        'txtEthGateway
        '
        Me.txtEthGateway.BackColor = System.Drawing.SystemColors.Window
        Me.txtEthGateway.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtEthGateway.Location = New System.Drawing.Point(87, 97)
        Me.txtEthGateway.MinimumSize = New System.Drawing.Size(87, 20)
        Me.txtEthGateway.Name = "txtEthGateway"
        Me.txtEthGateway.ReadOnly = False
        Me.txtEthGateway.Size = New System.Drawing.Size(87, 20)
        Me.txtEthGateway.TabIndex = 0
        Me.txtEthGateway.Text = "192.168.0.254"
        Me.txtEthGateway.Visible = False
        '
        'txtEthNetmask
        '
        Me.txtEthNetmask.BackColor = System.Drawing.SystemColors.Window
        Me.txtEthNetmask.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtEthNetmask.Location = New System.Drawing.Point(87, 71)
        Me.txtEthNetmask.MinimumSize = New System.Drawing.Size(87, 20)
        Me.txtEthNetmask.Name = "txtEthNetmask"
        Me.txtEthNetmask.ReadOnly = False
        Me.txtEthNetmask.Size = New System.Drawing.Size(87, 20)
        Me.txtEthNetmask.TabIndex = 0
        Me.txtEthNetmask.Text = "255.255.255.0"
        Me.txtEthNetmask.Visible = False
        '
        'txtEthIP
        '
        Me.txtEthIP.BackColor = System.Drawing.SystemColors.Window
        Me.txtEthIP.Location = New System.Drawing.Point(87, 19)
        Me.txtEthIP.MinimumSize = New System.Drawing.Size(87, 20)
        Me.txtEthIP.Name = "txtEthIP"
        Me.txtEthIP.Size = New System.Drawing.Size(87, 20)
        Me.txtEthIP.TabIndex = 0
        Me.txtEthIP.Text = "..."
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(6, 100)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(49, 13)
        Me.Label17.TabIndex = 13
        Me.Label17.Text = "Gateway"
        Me.Label17.Visible = False
        '
        'txtEthPort
        '
        Me.txtEthPort.Location = New System.Drawing.Point(87, 45)
        Me.txtEthPort.Mask = "00000"
        Me.txtEthPort.Name = "txtEthPort"
        Me.txtEthPort.Size = New System.Drawing.Size(87, 20)
        Me.txtEthPort.TabIndex = 14
        Me.txtEthPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(6, 74)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(52, 13)
        Me.Label16.TabIndex = 13
        Me.Label16.Text = "Netmask:"
        Me.Label16.Visible = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 48)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(35, 13)
        Me.Label10.TabIndex = 13
        Me.Label10.Text = "Porta:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 22)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(61, 13)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "Indirizzo IP:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 13)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Timeout lettura:"
        '
        'tpgMDA
        '
        Me.tpgMDA.Controls.Add(Me.pnlMDA)
        Me.tpgMDA.Location = New System.Drawing.Point(4, 22)
        Me.tpgMDA.Name = "tpgMDA"
        Me.tpgMDA.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgMDA.Size = New System.Drawing.Size(741, 397)
        Me.tpgMDA.TabIndex = 0
        Me.tpgMDA.Text = "Comandi Meridiana"
        Me.tpgMDA.UseVisualStyleBackColor = True
        '
        'tpgSTA50
        '
        Me.tpgSTA50.Controls.Add(Me.btnSTA50Add100Keys)
        Me.tpgSTA50.Controls.Add(Me.chkSTA50SendCurrentDateTime)
        Me.tpgSTA50.Controls.Add(Me.Label18)
        Me.tpgSTA50.Controls.Add(Me.dtpSTA50DateTime)
        Me.tpgSTA50.Controls.Add(Me.btnSTA50GetCount)
        Me.tpgSTA50.Controls.Add(Me.btnSTA50ClearPointers)
        Me.tpgSTA50.Controls.Add(Me.btnSTA50Download)
        Me.tpgSTA50.Controls.Add(Me.btnSTA50SetDateTime)
        Me.tpgSTA50.Controls.Add(Me.btnSTA50ClearErrors)
        Me.tpgSTA50.Controls.Add(Me.btnSTA50GetErrors)
        Me.tpgSTA50.Controls.Add(Me.btnSTA50SetLevelTimeSlots)
        Me.tpgSTA50.Controls.Add(Me.btnSTA50SenProtectionTimeSlots)
        Me.tpgSTA50.Controls.Add(Me.btnSTA50SetKeys)
        Me.tpgSTA50.Controls.Add(Me.btnSTA50SetFestivities)
        Me.tpgSTA50.Controls.Add(Me.btnSTA50GetVersion)
        Me.tpgSTA50.Controls.Add(Me.btnSTA50Configure)
        Me.tpgSTA50.Controls.Add(Me.btnSTA50GetStatus)
        Me.tpgSTA50.Location = New System.Drawing.Point(4, 22)
        Me.tpgSTA50.Name = "tpgSTA50"
        Me.tpgSTA50.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgSTA50.Size = New System.Drawing.Size(741, 397)
        Me.tpgSTA50.TabIndex = 2
        Me.tpgSTA50.Text = "Comandi STA50"
        Me.tpgSTA50.UseVisualStyleBackColor = True
        '
        'btnSTA50Add100Keys
        '
        Me.btnSTA50Add100Keys.Location = New System.Drawing.Point(255, 296)
        Me.btnSTA50Add100Keys.Name = "btnSTA50Add100Keys"
        Me.btnSTA50Add100Keys.Size = New System.Drawing.Size(235, 23)
        Me.btnSTA50Add100Keys.TabIndex = 19
        Me.btnSTA50Add100Keys.Text = "Aggiungi 100 chiavi casuali"
        Me.btnSTA50Add100Keys.UseVisualStyleBackColor = True
        '
        'chkSTA50SendCurrentDateTime
        '
        Me.chkSTA50SendCurrentDateTime.AutoSize = True
        Me.chkSTA50SendCurrentDateTime.Location = New System.Drawing.Point(592, 96)
        Me.chkSTA50SendCurrentDateTime.Name = "chkSTA50SendCurrentDateTime"
        Me.chkSTA50SendCurrentDateTime.Size = New System.Drawing.Size(131, 17)
        Me.chkSTA50SendCurrentDateTime.TabIndex = 14
        Me.chkSTA50SendCurrentDateTime.Text = "Invia data e ora attuali"
        Me.chkSTA50SendCurrentDateTime.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(252, 98)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(33, 13)
        Me.Label18.TabIndex = 13
        Me.Label18.Text = "Data:"
        '
        'dtpSTA50DateTime
        '
        Me.dtpSTA50DateTime.CustomFormat = "dd-MM-yy HH:mm:ss"
        Me.dtpSTA50DateTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpSTA50DateTime.Location = New System.Drawing.Point(306, 94)
        Me.dtpSTA50DateTime.Name = "dtpSTA50DateTime"
        Me.dtpSTA50DateTime.Size = New System.Drawing.Size(280, 20)
        Me.dtpSTA50DateTime.TabIndex = 12
        '
        'btnSTA50GetCount
        '
        Me.btnSTA50GetCount.Location = New System.Drawing.Point(6, 64)
        Me.btnSTA50GetCount.Name = "btnSTA50GetCount"
        Me.btnSTA50GetCount.Size = New System.Drawing.Size(235, 23)
        Me.btnSTA50GetCount.TabIndex = 8
        Me.btnSTA50GetCount.Text = "Numero di record da scaricare"
        Me.btnSTA50GetCount.UseVisualStyleBackColor = True
        '
        'btnSTA50ClearPointers
        '
        Me.btnSTA50ClearPointers.Location = New System.Drawing.Point(6, 209)
        Me.btnSTA50ClearPointers.Name = "btnSTA50ClearPointers"
        Me.btnSTA50ClearPointers.Size = New System.Drawing.Size(235, 23)
        Me.btnSTA50ClearPointers.TabIndex = 9
        Me.btnSTA50ClearPointers.Text = "Azzera puntatori"
        Me.btnSTA50ClearPointers.UseVisualStyleBackColor = True
        '
        'btnSTA50Download
        '
        Me.btnSTA50Download.Location = New System.Drawing.Point(6, 180)
        Me.btnSTA50Download.Name = "btnSTA50Download"
        Me.btnSTA50Download.Size = New System.Drawing.Size(235, 23)
        Me.btnSTA50Download.TabIndex = 6
        Me.btnSTA50Download.Text = "Scarica dati"
        Me.btnSTA50Download.UseVisualStyleBackColor = True
        '
        'btnSTA50SetDateTime
        '
        Me.btnSTA50SetDateTime.Location = New System.Drawing.Point(6, 93)
        Me.btnSTA50SetDateTime.Name = "btnSTA50SetDateTime"
        Me.btnSTA50SetDateTime.Size = New System.Drawing.Size(235, 23)
        Me.btnSTA50SetDateTime.TabIndex = 3
        Me.btnSTA50SetDateTime.Text = "Imposta data e ora"
        Me.btnSTA50SetDateTime.UseVisualStyleBackColor = True
        '
        'btnSTA50ClearErrors
        '
        Me.btnSTA50ClearErrors.Location = New System.Drawing.Point(6, 151)
        Me.btnSTA50ClearErrors.Name = "btnSTA50ClearErrors"
        Me.btnSTA50ClearErrors.Size = New System.Drawing.Size(235, 23)
        Me.btnSTA50ClearErrors.TabIndex = 4
        Me.btnSTA50ClearErrors.Text = "Cancella errori"
        Me.btnSTA50ClearErrors.UseVisualStyleBackColor = True
        '
        'btnSTA50GetErrors
        '
        Me.btnSTA50GetErrors.Location = New System.Drawing.Point(6, 122)
        Me.btnSTA50GetErrors.Name = "btnSTA50GetErrors"
        Me.btnSTA50GetErrors.Size = New System.Drawing.Size(235, 23)
        Me.btnSTA50GetErrors.TabIndex = 5
        Me.btnSTA50GetErrors.Text = "Leggi stato errori"
        Me.btnSTA50GetErrors.UseVisualStyleBackColor = True
        '
        'btnSTA50SetLevelTimeSlots
        '
        Me.btnSTA50SetLevelTimeSlots.Location = New System.Drawing.Point(6, 354)
        Me.btnSTA50SetLevelTimeSlots.Name = "btnSTA50SetLevelTimeSlots"
        Me.btnSTA50SetLevelTimeSlots.Size = New System.Drawing.Size(235, 23)
        Me.btnSTA50SetLevelTimeSlots.TabIndex = 2
        Me.btnSTA50SetLevelTimeSlots.Text = "Invia fasce orarie di livello"
        Me.btnSTA50SetLevelTimeSlots.UseVisualStyleBackColor = True
        '
        'btnSTA50SenProtectionTimeSlots
        '
        Me.btnSTA50SenProtectionTimeSlots.Location = New System.Drawing.Point(6, 325)
        Me.btnSTA50SenProtectionTimeSlots.Name = "btnSTA50SenProtectionTimeSlots"
        Me.btnSTA50SenProtectionTimeSlots.Size = New System.Drawing.Size(235, 23)
        Me.btnSTA50SenProtectionTimeSlots.TabIndex = 2
        Me.btnSTA50SenProtectionTimeSlots.Text = "Invia fasce orarie di protezione"
        Me.btnSTA50SenProtectionTimeSlots.UseVisualStyleBackColor = True
        '
        'btnSTA50SetKeys
        '
        Me.btnSTA50SetKeys.Location = New System.Drawing.Point(6, 296)
        Me.btnSTA50SetKeys.Name = "btnSTA50SetKeys"
        Me.btnSTA50SetKeys.Size = New System.Drawing.Size(235, 23)
        Me.btnSTA50SetKeys.TabIndex = 2
        Me.btnSTA50SetKeys.Text = "Invia codici chiave"
        Me.btnSTA50SetKeys.UseVisualStyleBackColor = True
        '
        'btnSTA50SetFestivities
        '
        Me.btnSTA50SetFestivities.Location = New System.Drawing.Point(6, 267)
        Me.btnSTA50SetFestivities.Name = "btnSTA50SetFestivities"
        Me.btnSTA50SetFestivities.Size = New System.Drawing.Size(235, 23)
        Me.btnSTA50SetFestivities.TabIndex = 1
        Me.btnSTA50SetFestivities.Text = "Imposta le festività standard"
        Me.btnSTA50SetFestivities.UseVisualStyleBackColor = True
        '
        'btnSTA50GetVersion
        '
        Me.btnSTA50GetVersion.Location = New System.Drawing.Point(6, 6)
        Me.btnSTA50GetVersion.Name = "btnSTA50GetVersion"
        Me.btnSTA50GetVersion.Size = New System.Drawing.Size(235, 23)
        Me.btnSTA50GetVersion.TabIndex = 1
        Me.btnSTA50GetVersion.Text = "Leggi versione"
        Me.btnSTA50GetVersion.UseVisualStyleBackColor = True
        '
        'btnSTA50Configure
        '
        Me.btnSTA50Configure.Location = New System.Drawing.Point(6, 238)
        Me.btnSTA50Configure.Name = "btnSTA50Configure"
        Me.btnSTA50Configure.Size = New System.Drawing.Size(235, 23)
        Me.btnSTA50Configure.TabIndex = 0
        Me.btnSTA50Configure.Text = "Configura..."
        Me.btnSTA50Configure.UseVisualStyleBackColor = True
        '
        'btnSTA50GetStatus
        '
        Me.btnSTA50GetStatus.Location = New System.Drawing.Point(6, 35)
        Me.btnSTA50GetStatus.Name = "btnSTA50GetStatus"
        Me.btnSTA50GetStatus.Size = New System.Drawing.Size(235, 23)
        Me.btnSTA50GetStatus.TabIndex = 0
        Me.btnSTA50GetStatus.Text = "Leggi stato"
        Me.btnSTA50GetStatus.UseVisualStyleBackColor = True
        '
        'tpgSTK50
        '
        Me.tpgSTK50.Controls.Add(Me.pnlSTK50)
        Me.tpgSTK50.Location = New System.Drawing.Point(4, 22)
        Me.tpgSTK50.Name = "tpgSTK50"
        Me.tpgSTK50.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgSTK50.Size = New System.Drawing.Size(741, 397)
        Me.tpgSTK50.TabIndex = 3
        Me.tpgSTK50.Text = "Comandi STK50"
        Me.tpgSTK50.UseVisualStyleBackColor = True
        '
        'pnlSTK50
        '
        Me.pnlSTK50.Controls.Add(Me.btnSTK50LoadFile)
        Me.pnlSTK50.Controls.Add(Me.btnSTK50ViewParse)
        Me.pnlSTK50.Controls.Add(Me.btnSTK50SaveEEPROMToDatabase)
        Me.pnlSTK50.Controls.Add(Me.btnSTK50SaveEEPROMContent)
        Me.pnlSTK50.Controls.Add(Me.btnSTK50GetVersion)
        Me.pnlSTK50.Controls.Add(Me.chkSTK50SendCurrentDateTime)
        Me.pnlSTK50.Controls.Add(Me.btnSTK50GetCount)
        Me.pnlSTK50.Controls.Add(Me.btnSTKClearPointers)
        Me.pnlSTK50.Controls.Add(Me.Label11)
        Me.pnlSTK50.Controls.Add(Me.btnSTK50SaveDownloadedDataToDatabase)
        Me.pnlSTK50.Controls.Add(Me.btnSTK50ViewDownloadedData)
        Me.pnlSTK50.Controls.Add(Me.btnSTK50Download)
        Me.pnlSTK50.Controls.Add(Me.btnSTK50SentDateTime)
        Me.pnlSTK50.Controls.Add(Me.btnSTK50ClearKeys)
        Me.pnlSTK50.Controls.Add(Me.btnSTK50UploadKeys)
        Me.pnlSTK50.Controls.Add(Me.btnSTK50DownloadAll)
        Me.pnlSTK50.Controls.Add(Me.btnSTK50ClearAlarms)
        Me.pnlSTK50.Controls.Add(Me.btnSTK50UploadAlarms)
        Me.pnlSTK50.Controls.Add(Me.dtpSTK50DateTime)
        Me.pnlSTK50.Controls.Add(Me.btnSTK50ClearErrors)
        Me.pnlSTK50.Controls.Add(Me.btnSTK50GetErrors)
        Me.pnlSTK50.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSTK50.Location = New System.Drawing.Point(3, 3)
        Me.pnlSTK50.Name = "pnlSTK50"
        Me.pnlSTK50.Size = New System.Drawing.Size(735, 391)
        Me.pnlSTK50.TabIndex = 14
        '
        'btnSTK50LoadFile
        '
        Me.btnSTK50LoadFile.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnSTK50LoadFile.Enabled = False
        Me.btnSTK50LoadFile.Location = New System.Drawing.Point(600, 264)
        Me.btnSTK50LoadFile.Name = "btnSTK50LoadFile"
        Me.btnSTK50LoadFile.Size = New System.Drawing.Size(116, 23)
        Me.btnSTK50LoadFile.TabIndex = 13
        Me.btnSTK50LoadFile.Text = "Carica file EEPROM..."
        Me.btnSTK50LoadFile.UseVisualStyleBackColor = False
        Me.btnSTK50LoadFile.Visible = False
        '
        'btnSTK50ViewParse
        '
        Me.btnSTK50ViewParse.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnSTK50ViewParse.Enabled = False
        Me.btnSTK50ViewParse.Location = New System.Drawing.Point(202, 264)
        Me.btnSTK50ViewParse.Name = "btnSTK50ViewParse"
        Me.btnSTK50ViewParse.Size = New System.Drawing.Size(148, 23)
        Me.btnSTK50ViewParse.TabIndex = 14
        Me.btnSTK50ViewParse.Text = "Visualizza record validi..."
        Me.btnSTK50ViewParse.UseVisualStyleBackColor = False
        Me.btnSTK50ViewParse.Visible = False
        '
        'btnSTK50SaveEEPROMToDatabase
        '
        Me.btnSTK50SaveEEPROMToDatabase.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnSTK50SaveEEPROMToDatabase.Enabled = False
        Me.btnSTK50SaveEEPROMToDatabase.Location = New System.Drawing.Point(478, 264)
        Me.btnSTK50SaveEEPROMToDatabase.Name = "btnSTK50SaveEEPROMToDatabase"
        Me.btnSTK50SaveEEPROMToDatabase.Size = New System.Drawing.Size(116, 23)
        Me.btnSTK50SaveEEPROMToDatabase.TabIndex = 11
        Me.btnSTK50SaveEEPROMToDatabase.Text = "Salva su database"
        Me.btnSTK50SaveEEPROMToDatabase.UseVisualStyleBackColor = False
        Me.btnSTK50SaveEEPROMToDatabase.Visible = False
        '
        'btnSTK50SaveEEPROMContent
        '
        Me.btnSTK50SaveEEPROMContent.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnSTK50SaveEEPROMContent.Enabled = False
        Me.btnSTK50SaveEEPROMContent.Location = New System.Drawing.Point(356, 264)
        Me.btnSTK50SaveEEPROMContent.Name = "btnSTK50SaveEEPROMContent"
        Me.btnSTK50SaveEEPROMContent.Size = New System.Drawing.Size(116, 23)
        Me.btnSTK50SaveEEPROMContent.TabIndex = 12
        Me.btnSTK50SaveEEPROMContent.Text = "Salva su file..."
        Me.btnSTK50SaveEEPROMContent.UseVisualStyleBackColor = False
        Me.btnSTK50SaveEEPROMContent.Visible = False
        '
        'btnSTK50GetVersion
        '
        Me.btnSTK50GetVersion.Location = New System.Drawing.Point(3, 3)
        Me.btnSTK50GetVersion.Name = "btnSTK50GetVersion"
        Me.btnSTK50GetVersion.Size = New System.Drawing.Size(180, 23)
        Me.btnSTK50GetVersion.TabIndex = 0
        Me.btnSTK50GetVersion.Text = "Leggi versione"
        Me.btnSTK50GetVersion.UseVisualStyleBackColor = True
        '
        'chkSTK50SendCurrentDateTime
        '
        Me.chkSTK50SendCurrentDateTime.AutoSize = True
        Me.chkSTK50SendCurrentDateTime.Location = New System.Drawing.Point(539, 177)
        Me.chkSTK50SendCurrentDateTime.Name = "chkSTK50SendCurrentDateTime"
        Me.chkSTK50SendCurrentDateTime.Size = New System.Drawing.Size(131, 17)
        Me.chkSTK50SendCurrentDateTime.TabIndex = 10
        Me.chkSTK50SendCurrentDateTime.Text = "Invia data e ora attuali"
        Me.chkSTK50SendCurrentDateTime.UseVisualStyleBackColor = True
        '
        'btnSTK50GetCount
        '
        Me.btnSTK50GetCount.Location = New System.Drawing.Point(3, 32)
        Me.btnSTK50GetCount.Name = "btnSTK50GetCount"
        Me.btnSTK50GetCount.Size = New System.Drawing.Size(180, 23)
        Me.btnSTK50GetCount.TabIndex = 0
        Me.btnSTK50GetCount.Text = "Numero di record da scaricare"
        Me.btnSTK50GetCount.UseVisualStyleBackColor = True
        '
        'btnSTKClearPointers
        '
        Me.btnSTKClearPointers.Location = New System.Drawing.Point(3, 61)
        Me.btnSTKClearPointers.Name = "btnSTKClearPointers"
        Me.btnSTKClearPointers.Size = New System.Drawing.Size(180, 23)
        Me.btnSTKClearPointers.TabIndex = 0
        Me.btnSTKClearPointers.Text = "Azzera puntatori"
        Me.btnSTKClearPointers.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(199, 179)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(33, 13)
        Me.Label11.TabIndex = 8
        Me.Label11.Text = "Data:"
        '
        'btnSTK50SaveDownloadedDataToDatabase
        '
        Me.btnSTK50SaveDownloadedDataToDatabase.Location = New System.Drawing.Point(356, 322)
        Me.btnSTK50SaveDownloadedDataToDatabase.Name = "btnSTK50SaveDownloadedDataToDatabase"
        Me.btnSTK50SaveDownloadedDataToDatabase.Size = New System.Drawing.Size(116, 23)
        Me.btnSTK50SaveDownloadedDataToDatabase.TabIndex = 0
        Me.btnSTK50SaveDownloadedDataToDatabase.Text = "Salva su database"
        Me.btnSTK50SaveDownloadedDataToDatabase.UseVisualStyleBackColor = True
        '
        'btnSTK50ViewDownloadedData
        '
        Me.btnSTK50ViewDownloadedData.Location = New System.Drawing.Point(202, 322)
        Me.btnSTK50ViewDownloadedData.Name = "btnSTK50ViewDownloadedData"
        Me.btnSTK50ViewDownloadedData.Size = New System.Drawing.Size(148, 23)
        Me.btnSTK50ViewDownloadedData.TabIndex = 0
        Me.btnSTK50ViewDownloadedData.Text = "Visualizza dati scaricati..."
        Me.btnSTK50ViewDownloadedData.UseVisualStyleBackColor = True
        '
        'btnSTK50Download
        '
        Me.btnSTK50Download.Location = New System.Drawing.Point(3, 322)
        Me.btnSTK50Download.Name = "btnSTK50Download"
        Me.btnSTK50Download.Size = New System.Drawing.Size(180, 23)
        Me.btnSTK50Download.TabIndex = 0
        Me.btnSTK50Download.Text = "Scarica dati"
        Me.btnSTK50Download.UseVisualStyleBackColor = True
        '
        'btnSTK50SentDateTime
        '
        Me.btnSTK50SentDateTime.Location = New System.Drawing.Point(3, 177)
        Me.btnSTK50SentDateTime.Name = "btnSTK50SentDateTime"
        Me.btnSTK50SentDateTime.Size = New System.Drawing.Size(180, 23)
        Me.btnSTK50SentDateTime.TabIndex = 0
        Me.btnSTK50SentDateTime.Text = "Imposta data e ora"
        Me.btnSTK50SentDateTime.UseVisualStyleBackColor = True
        '
        'btnSTK50ClearKeys
        '
        Me.btnSTK50ClearKeys.Location = New System.Drawing.Point(202, 119)
        Me.btnSTK50ClearKeys.Name = "btnSTK50ClearKeys"
        Me.btnSTK50ClearKeys.Size = New System.Drawing.Size(148, 23)
        Me.btnSTK50ClearKeys.TabIndex = 0
        Me.btnSTK50ClearKeys.Text = "Cancella Chiavi"
        Me.btnSTK50ClearKeys.UseVisualStyleBackColor = True
        '
        'btnSTK50UploadKeys
        '
        Me.btnSTK50UploadKeys.Location = New System.Drawing.Point(3, 119)
        Me.btnSTK50UploadKeys.Name = "btnSTK50UploadKeys"
        Me.btnSTK50UploadKeys.Size = New System.Drawing.Size(180, 23)
        Me.btnSTK50UploadKeys.TabIndex = 0
        Me.btnSTK50UploadKeys.Text = "Upload Chiavi"
        Me.btnSTK50UploadKeys.UseVisualStyleBackColor = True
        '
        'btnSTK50DownloadAll
        '
        Me.btnSTK50DownloadAll.Location = New System.Drawing.Point(3, 264)
        Me.btnSTK50DownloadAll.Name = "btnSTK50DownloadAll"
        Me.btnSTK50DownloadAll.Size = New System.Drawing.Size(180, 23)
        Me.btnSTK50DownloadAll.TabIndex = 0
        Me.btnSTK50DownloadAll.Text = "Scarica memoria completa"
        Me.btnSTK50DownloadAll.UseVisualStyleBackColor = True
        '
        'btnSTK50ClearAlarms
        '
        Me.btnSTK50ClearAlarms.Location = New System.Drawing.Point(202, 148)
        Me.btnSTK50ClearAlarms.Name = "btnSTK50ClearAlarms"
        Me.btnSTK50ClearAlarms.Size = New System.Drawing.Size(148, 23)
        Me.btnSTK50ClearAlarms.TabIndex = 0
        Me.btnSTK50ClearAlarms.Text = "Cancella orari sirena"
        Me.btnSTK50ClearAlarms.UseVisualStyleBackColor = True
        '
        'btnSTK50UploadAlarms
        '
        Me.btnSTK50UploadAlarms.Location = New System.Drawing.Point(3, 148)
        Me.btnSTK50UploadAlarms.Name = "btnSTK50UploadAlarms"
        Me.btnSTK50UploadAlarms.Size = New System.Drawing.Size(180, 23)
        Me.btnSTK50UploadAlarms.TabIndex = 0
        Me.btnSTK50UploadAlarms.Text = "Upload orari sirena"
        Me.btnSTK50UploadAlarms.UseVisualStyleBackColor = True
        '
        'dtpSTK50DateTime
        '
        Me.dtpSTK50DateTime.CustomFormat = "dd-MM-yy HH:mm:ss"
        Me.dtpSTK50DateTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpSTK50DateTime.Location = New System.Drawing.Point(253, 175)
        Me.dtpSTK50DateTime.Name = "dtpSTK50DateTime"
        Me.dtpSTK50DateTime.Size = New System.Drawing.Size(280, 20)
        Me.dtpSTK50DateTime.TabIndex = 3
        '
        'btnSTK50ClearErrors
        '
        Me.btnSTK50ClearErrors.Location = New System.Drawing.Point(3, 235)
        Me.btnSTK50ClearErrors.Name = "btnSTK50ClearErrors"
        Me.btnSTK50ClearErrors.Size = New System.Drawing.Size(180, 23)
        Me.btnSTK50ClearErrors.TabIndex = 0
        Me.btnSTK50ClearErrors.Text = "Cancella errori"
        Me.btnSTK50ClearErrors.UseVisualStyleBackColor = True
        '
        'btnSTK50GetErrors
        '
        Me.btnSTK50GetErrors.Location = New System.Drawing.Point(3, 206)
        Me.btnSTK50GetErrors.Name = "btnSTK50GetErrors"
        Me.btnSTK50GetErrors.Size = New System.Drawing.Size(180, 23)
        Me.btnSTK50GetErrors.TabIndex = 0
        Me.btnSTK50GetErrors.Text = "Leggi stato errori"
        Me.btnSTK50GetErrors.UseVisualStyleBackColor = True
        '
        'tpgZKTA
        '
        Me.tpgZKTA.Controls.Add(Me.pnlZKTA)
        Me.tpgZKTA.Location = New System.Drawing.Point(4, 22)
        Me.tpgZKTA.Name = "tpgZKTA"
        Me.tpgZKTA.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgZKTA.Size = New System.Drawing.Size(741, 397)
        Me.tpgZKTA.TabIndex = 4
        Me.tpgZKTA.Text = "Comandi Bollatici ZKTA"
        Me.tpgZKTA.UseVisualStyleBackColor = True
        '
        'pnlZKTA
        '
        Me.pnlZKTA.Controls.Add(Me.btnZKTASave)
        Me.pnlZKTA.Controls.Add(Me.btnZKTAViewRecords)
        Me.pnlZKTA.Controls.Add(Me.btnZKTAClearKeys)
        Me.pnlZKTA.Controls.Add(Me.btnZKTASetKeys)
        Me.pnlZKTA.Controls.Add(Me.btnZKTAGetVersion)
        Me.pnlZKTA.Controls.Add(Me.chkZKTASendCurrentDateTime)
        Me.pnlZKTA.Controls.Add(Me.btnZKTAGetCount)
        Me.pnlZKTA.Controls.Add(Me.btnZKTAClearData)
        Me.pnlZKTA.Controls.Add(Me.Label15)
        Me.pnlZKTA.Controls.Add(Me.btnZKTADownload)
        Me.pnlZKTA.Controls.Add(Me.btnZKTASetTime)
        Me.pnlZKTA.Controls.Add(Me.dtpZKTADateTime)
        Me.pnlZKTA.Controls.Add(Me.btnZKTAGetErrors)
        Me.pnlZKTA.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlZKTA.Location = New System.Drawing.Point(3, 3)
        Me.pnlZKTA.Name = "pnlZKTA"
        Me.pnlZKTA.Size = New System.Drawing.Size(735, 391)
        Me.pnlZKTA.TabIndex = 14
        '
        'btnZKTASave
        '
        Me.btnZKTASave.Location = New System.Drawing.Point(324, 322)
        Me.btnZKTASave.Name = "btnZKTASave"
        Me.btnZKTASave.Size = New System.Drawing.Size(116, 23)
        Me.btnZKTASave.TabIndex = 14
        Me.btnZKTASave.Text = "Salva sul database"
        Me.btnZKTASave.UseVisualStyleBackColor = True
        '
        'btnZKTAViewRecords
        '
        Me.btnZKTAViewRecords.Location = New System.Drawing.Point(170, 322)
        Me.btnZKTAViewRecords.Name = "btnZKTAViewRecords"
        Me.btnZKTAViewRecords.Size = New System.Drawing.Size(148, 23)
        Me.btnZKTAViewRecords.TabIndex = 13
        Me.btnZKTAViewRecords.Text = "Visualizza dati scaricati..."
        Me.btnZKTAViewRecords.UseVisualStyleBackColor = True
        '
        'btnZKTAClearKeys
        '
        Me.btnZKTAClearKeys.Location = New System.Drawing.Point(170, 90)
        Me.btnZKTAClearKeys.Name = "btnZKTAClearKeys"
        Me.btnZKTAClearKeys.Size = New System.Drawing.Size(148, 23)
        Me.btnZKTAClearKeys.TabIndex = 12
        Me.btnZKTAClearKeys.Text = "Cancella Chiavi"
        Me.btnZKTAClearKeys.UseVisualStyleBackColor = True
        '
        'btnZKTASetKeys
        '
        Me.btnZKTASetKeys.Location = New System.Drawing.Point(3, 90)
        Me.btnZKTASetKeys.Name = "btnZKTASetKeys"
        Me.btnZKTASetKeys.Size = New System.Drawing.Size(150, 23)
        Me.btnZKTASetKeys.TabIndex = 11
        Me.btnZKTASetKeys.Text = "Upload Chiavi"
        Me.btnZKTASetKeys.UseVisualStyleBackColor = True
        '
        'btnZKTAGetVersion
        '
        Me.btnZKTAGetVersion.Location = New System.Drawing.Point(3, 3)
        Me.btnZKTAGetVersion.Name = "btnZKTAGetVersion"
        Me.btnZKTAGetVersion.Size = New System.Drawing.Size(150, 23)
        Me.btnZKTAGetVersion.TabIndex = 0
        Me.btnZKTAGetVersion.Text = "Leggi versione"
        Me.btnZKTAGetVersion.UseVisualStyleBackColor = True
        '
        'chkZKTASendCurrentDateTime
        '
        Me.chkZKTASendCurrentDateTime.AutoSize = True
        Me.chkZKTASendCurrentDateTime.Location = New System.Drawing.Point(531, 181)
        Me.chkZKTASendCurrentDateTime.Name = "chkZKTASendCurrentDateTime"
        Me.chkZKTASendCurrentDateTime.Size = New System.Drawing.Size(131, 17)
        Me.chkZKTASendCurrentDateTime.TabIndex = 10
        Me.chkZKTASendCurrentDateTime.Text = "Invia data e ora attuali"
        Me.chkZKTASendCurrentDateTime.UseVisualStyleBackColor = True
        '
        'btnZKTAGetCount
        '
        Me.btnZKTAGetCount.Location = New System.Drawing.Point(3, 32)
        Me.btnZKTAGetCount.Name = "btnZKTAGetCount"
        Me.btnZKTAGetCount.Size = New System.Drawing.Size(150, 23)
        Me.btnZKTAGetCount.TabIndex = 0
        Me.btnZKTAGetCount.Text = "N. di record da scaricare"
        Me.btnZKTAGetCount.UseVisualStyleBackColor = True
        '
        'btnZKTAClearData
        '
        Me.btnZKTAClearData.Location = New System.Drawing.Point(3, 61)
        Me.btnZKTAClearData.Name = "btnZKTAClearData"
        Me.btnZKTAClearData.Size = New System.Drawing.Size(150, 23)
        Me.btnZKTAClearData.TabIndex = 0
        Me.btnZKTAClearData.Text = "Azzera puntatori"
        Me.btnZKTAClearData.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(167, 182)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(33, 13)
        Me.Label15.TabIndex = 8
        Me.Label15.Text = "Data:"
        '
        'btnZKTADownload
        '
        Me.btnZKTADownload.Location = New System.Drawing.Point(3, 322)
        Me.btnZKTADownload.Name = "btnZKTADownload"
        Me.btnZKTADownload.Size = New System.Drawing.Size(150, 23)
        Me.btnZKTADownload.TabIndex = 0
        Me.btnZKTADownload.Text = "Scarica dati"
        Me.btnZKTADownload.UseVisualStyleBackColor = True
        '
        'btnZKTASetTime
        '
        Me.btnZKTASetTime.Location = New System.Drawing.Point(3, 177)
        Me.btnZKTASetTime.Name = "btnZKTASetTime"
        Me.btnZKTASetTime.Size = New System.Drawing.Size(150, 23)
        Me.btnZKTASetTime.TabIndex = 0
        Me.btnZKTASetTime.Text = "Imposta data e ora"
        Me.btnZKTASetTime.UseVisualStyleBackColor = True
        '
        'dtpZKTADateTime
        '
        Me.dtpZKTADateTime.CustomFormat = "dd-MM-yy HH:mm:ss"
        Me.dtpZKTADateTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpZKTADateTime.Location = New System.Drawing.Point(202, 178)
        Me.dtpZKTADateTime.Name = "dtpZKTADateTime"
        Me.dtpZKTADateTime.Size = New System.Drawing.Size(323, 20)
        Me.dtpZKTADateTime.TabIndex = 3
        '
        'btnZKTAGetErrors
        '
        Me.btnZKTAGetErrors.Location = New System.Drawing.Point(3, 206)
        Me.btnZKTAGetErrors.Name = "btnZKTAGetErrors"
        Me.btnZKTAGetErrors.Size = New System.Drawing.Size(150, 23)
        Me.btnZKTAGetErrors.TabIndex = 0
        Me.btnZKTAGetErrors.Text = "Leggi stato errori"
        Me.btnZKTAGetErrors.UseVisualStyleBackColor = True
        '
        'tpgSTC50
        '
        Me.tpgSTC50.Controls.Add(Me.pnlSTC50)
        Me.tpgSTC50.Location = New System.Drawing.Point(4, 22)
        Me.tpgSTC50.Name = "tpgSTC50"
        Me.tpgSTC50.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgSTC50.Size = New System.Drawing.Size(741, 397)
        Me.tpgSTC50.TabIndex = 5
        Me.tpgSTC50.Text = "Comandi STC50"
        Me.tpgSTC50.UseVisualStyleBackColor = True
        '
        'pnlSTC50
        '
        Me.pnlSTC50.Controls.Add(Me.btnSTC50GetVersion)
        Me.pnlSTC50.Controls.Add(Me.chkSTC50SendCurrentDateTime)
        Me.pnlSTC50.Controls.Add(Me.btnSTC50GetCount)
        Me.pnlSTC50.Controls.Add(Me.btnSTC50ClearPointers)
        Me.pnlSTC50.Controls.Add(Me.Label5)
        Me.pnlSTC50.Controls.Add(Me.Button4)
        Me.pnlSTC50.Controls.Add(Me.Button5)
        Me.pnlSTC50.Controls.Add(Me.Button6)
        Me.pnlSTC50.Controls.Add(Me.btnSTC50SetDateTime)
        Me.pnlSTC50.Controls.Add(Me.Button8)
        Me.pnlSTC50.Controls.Add(Me.Button9)
        Me.pnlSTC50.Controls.Add(Me.btnSTC50DownloadAll)
        Me.pnlSTC50.Controls.Add(Me.dtpSTC50DateTime)
        Me.pnlSTC50.Controls.Add(Me.btnSTC50ClearErrors)
        Me.pnlSTC50.Controls.Add(Me.btnSTC50GetErrors)
        Me.pnlSTC50.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSTC50.Location = New System.Drawing.Point(3, 3)
        Me.pnlSTC50.Name = "pnlSTC50"
        Me.pnlSTC50.Size = New System.Drawing.Size(735, 391)
        Me.pnlSTC50.TabIndex = 15
        '
        'btnSTC50GetVersion
        '
        Me.btnSTC50GetVersion.Location = New System.Drawing.Point(3, 3)
        Me.btnSTC50GetVersion.Name = "btnSTC50GetVersion"
        Me.btnSTC50GetVersion.Size = New System.Drawing.Size(180, 23)
        Me.btnSTC50GetVersion.TabIndex = 0
        Me.btnSTC50GetVersion.Text = "Leggi versione"
        Me.btnSTC50GetVersion.UseVisualStyleBackColor = True
        '
        'chkSTC50SendCurrentDateTime
        '
        Me.chkSTC50SendCurrentDateTime.AutoSize = True
        Me.chkSTC50SendCurrentDateTime.Location = New System.Drawing.Point(539, 177)
        Me.chkSTC50SendCurrentDateTime.Name = "chkSTC50SendCurrentDateTime"
        Me.chkSTC50SendCurrentDateTime.Size = New System.Drawing.Size(131, 17)
        Me.chkSTC50SendCurrentDateTime.TabIndex = 10
        Me.chkSTC50SendCurrentDateTime.Text = "Invia data e ora attuali"
        Me.chkSTC50SendCurrentDateTime.UseVisualStyleBackColor = True
        '
        'btnSTC50GetCount
        '
        Me.btnSTC50GetCount.Location = New System.Drawing.Point(3, 32)
        Me.btnSTC50GetCount.Name = "btnSTC50GetCount"
        Me.btnSTC50GetCount.Size = New System.Drawing.Size(180, 23)
        Me.btnSTC50GetCount.TabIndex = 0
        Me.btnSTC50GetCount.Text = "Numero di record da scaricare"
        Me.btnSTC50GetCount.UseVisualStyleBackColor = True
        '
        'btnSTC50ClearPointers
        '
        Me.btnSTC50ClearPointers.Location = New System.Drawing.Point(3, 61)
        Me.btnSTC50ClearPointers.Name = "btnSTC50ClearPointers"
        Me.btnSTC50ClearPointers.Size = New System.Drawing.Size(180, 23)
        Me.btnSTC50ClearPointers.TabIndex = 0
        Me.btnSTC50ClearPointers.Text = "Azzera puntatori"
        Me.btnSTC50ClearPointers.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(199, 179)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(33, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Data:"
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Button4.Enabled = False
        Me.Button4.Location = New System.Drawing.Point(356, 322)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(116, 23)
        Me.Button4.TabIndex = 0
        Me.Button4.Text = "Salva su database"
        Me.Button4.UseVisualStyleBackColor = False
        Me.Button4.Visible = False
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Button5.Enabled = False
        Me.Button5.Location = New System.Drawing.Point(202, 322)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(148, 23)
        Me.Button5.TabIndex = 0
        Me.Button5.Text = "Visualizza dati scaricati..."
        Me.Button5.UseVisualStyleBackColor = False
        Me.Button5.Visible = False
        '
        'Button6
        '
        Me.Button6.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Button6.Enabled = False
        Me.Button6.Location = New System.Drawing.Point(3, 322)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(180, 23)
        Me.Button6.TabIndex = 0
        Me.Button6.Text = "Scarica dati"
        Me.Button6.UseVisualStyleBackColor = False
        Me.Button6.Visible = False
        '
        'btnSTC50SetDateTime
        '
        Me.btnSTC50SetDateTime.Location = New System.Drawing.Point(3, 177)
        Me.btnSTC50SetDateTime.Name = "btnSTC50SetDateTime"
        Me.btnSTC50SetDateTime.Size = New System.Drawing.Size(180, 23)
        Me.btnSTC50SetDateTime.TabIndex = 0
        Me.btnSTC50SetDateTime.Text = "Imposta data e ora"
        Me.btnSTC50SetDateTime.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Button8.Enabled = False
        Me.Button8.Location = New System.Drawing.Point(202, 119)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(148, 23)
        Me.Button8.TabIndex = 0
        Me.Button8.Text = "Cancella Chiavi"
        Me.Button8.UseVisualStyleBackColor = False
        Me.Button8.Visible = False
        '
        'Button9
        '
        Me.Button9.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Button9.Enabled = False
        Me.Button9.Location = New System.Drawing.Point(3, 119)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(180, 23)
        Me.Button9.TabIndex = 0
        Me.Button9.Text = "Upload Chiavi"
        Me.Button9.UseVisualStyleBackColor = False
        Me.Button9.Visible = False
        '
        'btnSTC50DownloadAll
        '
        Me.btnSTC50DownloadAll.Location = New System.Drawing.Point(3, 264)
        Me.btnSTC50DownloadAll.Name = "btnSTC50DownloadAll"
        Me.btnSTC50DownloadAll.Size = New System.Drawing.Size(180, 23)
        Me.btnSTC50DownloadAll.TabIndex = 0
        Me.btnSTC50DownloadAll.Text = "Scarica memoria completa"
        Me.btnSTC50DownloadAll.UseVisualStyleBackColor = True
        '
        'dtpSTC50DateTime
        '
        Me.dtpSTC50DateTime.CustomFormat = "dd-MM-yy HH:mm:ss"
        Me.dtpSTC50DateTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpSTC50DateTime.Location = New System.Drawing.Point(253, 175)
        Me.dtpSTC50DateTime.Name = "dtpSTC50DateTime"
        Me.dtpSTC50DateTime.Size = New System.Drawing.Size(280, 20)
        Me.dtpSTC50DateTime.TabIndex = 3
        '
        'btnSTC50ClearErrors
        '
        Me.btnSTC50ClearErrors.Location = New System.Drawing.Point(3, 235)
        Me.btnSTC50ClearErrors.Name = "btnSTC50ClearErrors"
        Me.btnSTC50ClearErrors.Size = New System.Drawing.Size(180, 23)
        Me.btnSTC50ClearErrors.TabIndex = 0
        Me.btnSTC50ClearErrors.Text = "Cancella errori"
        Me.btnSTC50ClearErrors.UseVisualStyleBackColor = True
        '
        'btnSTC50GetErrors
        '
        Me.btnSTC50GetErrors.Location = New System.Drawing.Point(3, 206)
        Me.btnSTC50GetErrors.Name = "btnSTC50GetErrors"
        Me.btnSTC50GetErrors.Size = New System.Drawing.Size(180, 23)
        Me.btnSTC50GetErrors.TabIndex = 0
        Me.btnSTC50GetErrors.Text = "Leggi stato errori"
        Me.btnSTC50GetErrors.UseVisualStyleBackColor = True
        '
        'tpgC3
        '
        Me.tpgC3.Controls.Add(Me.pnlC3)
        Me.tpgC3.Location = New System.Drawing.Point(4, 22)
        Me.tpgC3.Name = "tpgC3"
        Me.tpgC3.Padding = New System.Windows.Forms.Padding(3)
        Me.tpgC3.Size = New System.Drawing.Size(741, 397)
        Me.tpgC3.TabIndex = 6
        Me.tpgC3.Text = "Comandi Controlli accessi Cx"
        Me.tpgC3.UseVisualStyleBackColor = True
        '
        'pnlC3
        '
        Me.pnlC3.Controls.Add(Me.txtC3netmask)
        Me.pnlC3.Controls.Add(Me.Label20)
        Me.pnlC3.Controls.Add(Me.txtC3gateway)
        Me.pnlC3.Controls.Add(Me.Label21)
        Me.pnlC3.Controls.Add(Me.txtC3IPAddress)
        Me.pnlC3.Controls.Add(Me.Label19)
        Me.pnlC3.Controls.Add(Me.nudC3DoorId)
        Me.pnlC3.Controls.Add(Me.nudC3DoorDriveTime)
        Me.pnlC3.Controls.Add(Me.btnC3Save)
        Me.pnlC3.Controls.Add(Me.btnC3ViewRecords)
        Me.pnlC3.Controls.Add(Me.btnC3ClearKeys)
        Me.pnlC3.Controls.Add(Me.btnC3SetKeys)
        Me.pnlC3.Controls.Add(Me.btnC3GetVersion)
        Me.pnlC3.Controls.Add(Me.chkC3SendCurrentDateTime)
        Me.pnlC3.Controls.Add(Me.btnC3GetCount)
        Me.pnlC3.Controls.Add(Me.btnC3ClearData)
        Me.pnlC3.Controls.Add(Me.Label22)
        Me.pnlC3.Controls.Add(Me.Label6)
        Me.pnlC3.Controls.Add(Me.btnC3Download)
        Me.pnlC3.Controls.Add(Me.btnC3SetDoorDriveTime)
        Me.pnlC3.Controls.Add(Me.btnC3SetIPAddress)
        Me.pnlC3.Controls.Add(Me.btnC3SetTime)
        Me.pnlC3.Controls.Add(Me.dtpC3DateTime)
        Me.pnlC3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlC3.Location = New System.Drawing.Point(3, 3)
        Me.pnlC3.Name = "pnlC3"
        Me.pnlC3.Size = New System.Drawing.Size(735, 391)
        Me.pnlC3.TabIndex = 15
        '
        'txtC3netmask
        '
        Me.txtC3netmask.BackColor = System.Drawing.SystemColors.Window
        Me.txtC3netmask.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtC3netmask.Location = New System.Drawing.Point(353, 237)
        Me.txtC3netmask.MinimumSize = New System.Drawing.Size(87, 20)
        Me.txtC3netmask.Name = "txtC3netmask"
        Me.txtC3netmask.ReadOnly = False
        Me.txtC3netmask.Size = New System.Drawing.Size(87, 20)
        Me.txtC3netmask.TabIndex = 16
        Me.txtC3netmask.Text = "255.255.255.0"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(298, 240)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(50, 13)
        Me.Label20.TabIndex = 17
        Me.Label20.Text = "netmask:"
        '
        'txtC3gateway
        '
        Me.txtC3gateway.BackColor = System.Drawing.SystemColors.Window
        Me.txtC3gateway.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtC3gateway.Location = New System.Drawing.Point(502, 237)
        Me.txtC3gateway.MinimumSize = New System.Drawing.Size(87, 20)
        Me.txtC3gateway.Name = "txtC3gateway"
        Me.txtC3gateway.ReadOnly = False
        Me.txtC3gateway.Size = New System.Drawing.Size(87, 20)
        Me.txtC3gateway.TabIndex = 16
        Me.txtC3gateway.Text = "192.168.0.1"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(446, 240)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(50, 13)
        Me.Label21.TabIndex = 17
        Me.Label21.Text = "gateway:"
        '
        'txtC3IPAddress
        '
        Me.txtC3IPAddress.BackColor = System.Drawing.SystemColors.Window
        Me.txtC3IPAddress.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtC3IPAddress.Location = New System.Drawing.Point(202, 237)
        Me.txtC3IPAddress.MinimumSize = New System.Drawing.Size(87, 20)
        Me.txtC3IPAddress.Name = "txtC3IPAddress"
        Me.txtC3IPAddress.ReadOnly = False
        Me.txtC3IPAddress.Size = New System.Drawing.Size(87, 20)
        Me.txtC3IPAddress.TabIndex = 16
        Me.txtC3IPAddress.Text = "192.168.0.80"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(176, 240)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(20, 13)
        Me.Label19.TabIndex = 17
        Me.Label19.Text = "IP:"
        '
        'nudC3DoorId
        '
        Me.nudC3DoorId.Location = New System.Drawing.Point(74, 9)
        Me.nudC3DoorId.Maximum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.nudC3DoorId.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudC3DoorId.Name = "nudC3DoorId"
        Me.nudC3DoorId.Size = New System.Drawing.Size(53, 20)
        Me.nudC3DoorId.TabIndex = 15
        Me.nudC3DoorId.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'nudC3DoorDriveTime
        '
        Me.nudC3DoorDriveTime.Location = New System.Drawing.Point(202, 209)
        Me.nudC3DoorDriveTime.Maximum = New Decimal(New Integer() {254, 0, 0, 0})
        Me.nudC3DoorDriveTime.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudC3DoorDriveTime.Name = "nudC3DoorDriveTime"
        Me.nudC3DoorDriveTime.Size = New System.Drawing.Size(53, 20)
        Me.nudC3DoorDriveTime.TabIndex = 15
        Me.nudC3DoorDriveTime.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'btnC3Save
        '
        Me.btnC3Save.Location = New System.Drawing.Point(324, 322)
        Me.btnC3Save.Name = "btnC3Save"
        Me.btnC3Save.Size = New System.Drawing.Size(116, 23)
        Me.btnC3Save.TabIndex = 14
        Me.btnC3Save.Text = "Salva sul database"
        Me.btnC3Save.UseVisualStyleBackColor = True
        '
        'btnC3ViewRecords
        '
        Me.btnC3ViewRecords.Location = New System.Drawing.Point(170, 322)
        Me.btnC3ViewRecords.Name = "btnC3ViewRecords"
        Me.btnC3ViewRecords.Size = New System.Drawing.Size(148, 23)
        Me.btnC3ViewRecords.TabIndex = 13
        Me.btnC3ViewRecords.Text = "Visualizza dati scaricati..."
        Me.btnC3ViewRecords.UseVisualStyleBackColor = True
        '
        'btnC3ClearKeys
        '
        Me.btnC3ClearKeys.Location = New System.Drawing.Point(170, 122)
        Me.btnC3ClearKeys.Name = "btnC3ClearKeys"
        Me.btnC3ClearKeys.Size = New System.Drawing.Size(148, 23)
        Me.btnC3ClearKeys.TabIndex = 12
        Me.btnC3ClearKeys.Text = "Cancella Chiavi"
        Me.btnC3ClearKeys.UseVisualStyleBackColor = True
        '
        'btnC3SetKeys
        '
        Me.btnC3SetKeys.Location = New System.Drawing.Point(3, 122)
        Me.btnC3SetKeys.Name = "btnC3SetKeys"
        Me.btnC3SetKeys.Size = New System.Drawing.Size(150, 23)
        Me.btnC3SetKeys.TabIndex = 11
        Me.btnC3SetKeys.Text = "Upload Chiavi"
        Me.btnC3SetKeys.UseVisualStyleBackColor = True
        '
        'btnC3GetVersion
        '
        Me.btnC3GetVersion.Location = New System.Drawing.Point(3, 35)
        Me.btnC3GetVersion.Name = "btnC3GetVersion"
        Me.btnC3GetVersion.Size = New System.Drawing.Size(150, 23)
        Me.btnC3GetVersion.TabIndex = 0
        Me.btnC3GetVersion.Text = "Leggi versione"
        Me.btnC3GetVersion.UseVisualStyleBackColor = True
        '
        'chkC3SendCurrentDateTime
        '
        Me.chkC3SendCurrentDateTime.AutoSize = True
        Me.chkC3SendCurrentDateTime.Location = New System.Drawing.Point(531, 181)
        Me.chkC3SendCurrentDateTime.Name = "chkC3SendCurrentDateTime"
        Me.chkC3SendCurrentDateTime.Size = New System.Drawing.Size(131, 17)
        Me.chkC3SendCurrentDateTime.TabIndex = 10
        Me.chkC3SendCurrentDateTime.Text = "Invia data e ora attuali"
        Me.chkC3SendCurrentDateTime.UseVisualStyleBackColor = True
        '
        'btnC3GetCount
        '
        Me.btnC3GetCount.Location = New System.Drawing.Point(3, 64)
        Me.btnC3GetCount.Name = "btnC3GetCount"
        Me.btnC3GetCount.Size = New System.Drawing.Size(150, 23)
        Me.btnC3GetCount.TabIndex = 0
        Me.btnC3GetCount.Text = "N. di record da scaricare"
        Me.btnC3GetCount.UseVisualStyleBackColor = True
        '
        'btnC3ClearData
        '
        Me.btnC3ClearData.Location = New System.Drawing.Point(3, 93)
        Me.btnC3ClearData.Name = "btnC3ClearData"
        Me.btnC3ClearData.Size = New System.Drawing.Size(150, 23)
        Me.btnC3ClearData.TabIndex = 0
        Me.btnC3ClearData.Text = "Azzera puntatori"
        Me.btnC3ClearData.UseVisualStyleBackColor = True
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(24, 11)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(48, 13)
        Me.Label22.TabIndex = 8
        Me.Label22.Text = "ID porta:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(167, 182)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(33, 13)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Data:"
        '
        'btnC3Download
        '
        Me.btnC3Download.Location = New System.Drawing.Point(3, 322)
        Me.btnC3Download.Name = "btnC3Download"
        Me.btnC3Download.Size = New System.Drawing.Size(150, 23)
        Me.btnC3Download.TabIndex = 0
        Me.btnC3Download.Text = "Scarica dati"
        Me.btnC3Download.UseVisualStyleBackColor = True
        '
        'btnC3SetDoorDriveTime
        '
        Me.btnC3SetDoorDriveTime.Location = New System.Drawing.Point(3, 206)
        Me.btnC3SetDoorDriveTime.Name = "btnC3SetDoorDriveTime"
        Me.btnC3SetDoorDriveTime.Size = New System.Drawing.Size(150, 23)
        Me.btnC3SetDoorDriveTime.TabIndex = 0
        Me.btnC3SetDoorDriveTime.Text = "Imposta durata relè"
        Me.btnC3SetDoorDriveTime.UseVisualStyleBackColor = True
        '
        'btnC3SetIPAddress
        '
        Me.btnC3SetIPAddress.Location = New System.Drawing.Point(3, 235)
        Me.btnC3SetIPAddress.Name = "btnC3SetIPAddress"
        Me.btnC3SetIPAddress.Size = New System.Drawing.Size(150, 23)
        Me.btnC3SetIPAddress.TabIndex = 0
        Me.btnC3SetIPAddress.Text = "Imposta indirizzo IP"
        Me.btnC3SetIPAddress.UseVisualStyleBackColor = True
        '
        'btnC3SetTime
        '
        Me.btnC3SetTime.Location = New System.Drawing.Point(3, 177)
        Me.btnC3SetTime.Name = "btnC3SetTime"
        Me.btnC3SetTime.Size = New System.Drawing.Size(150, 23)
        Me.btnC3SetTime.TabIndex = 0
        Me.btnC3SetTime.Text = "Imposta data e ora"
        Me.btnC3SetTime.UseVisualStyleBackColor = True
        '
        'dtpC3DateTime
        '
        Me.dtpC3DateTime.CustomFormat = "dd-MM-yy HH:mm:ss"
        Me.dtpC3DateTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpC3DateTime.Location = New System.Drawing.Point(202, 178)
        Me.dtpC3DateTime.Name = "dtpC3DateTime"
        Me.dtpC3DateTime.Size = New System.Drawing.Size(323, 20)
        Me.dtpC3DateTime.TabIndex = 3
        '
        'dtpC3
        '
        Me.dtpC3.CustomFormat = "dd-MM-yy HH:mm:ss"
        Me.dtpC3.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpC3.Location = New System.Drawing.Point(202, 178)
        Me.dtpC3.Name = "dtpC3"
        Me.dtpC3.Size = New System.Drawing.Size(323, 20)
        Me.dtpC3.TabIndex = 3
        '
        'ExampleForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(754, 629)
        Me.Controls.Add(Me.txtBuffers)
        Me.Controls.Add(Me.tbcMain)
        Me.Controls.Add(Me.tlbMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ExampleForm"
        Me.Text = "ExampleForm"
        Me.tlbMain.ResumeLayout(False)
        Me.tlbMain.PerformLayout()
        Me.pnlMDA.ResumeLayout(False)
        Me.pnlMDA.PerformLayout()
        Me.tbcMain.ResumeLayout(False)
        Me.tpgSettings.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.grpSerial.ResumeLayout(False)
        Me.grpSerial.PerformLayout()
        Me.pnlModemConnection.ResumeLayout(False)
        Me.pnlModemConnection.PerformLayout()
        Me.pnlDeviceSettings.ResumeLayout(False)
        Me.pnlDeviceSettings.PerformLayout()
        CType(Me.nudNetworkAddress, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpEthernet.ResumeLayout(False)
        Me.grpEthernet.PerformLayout()
        Me.tpgMDA.ResumeLayout(False)
        Me.tpgSTA50.ResumeLayout(False)
        Me.tpgSTA50.PerformLayout()
        Me.tpgSTK50.ResumeLayout(False)
        Me.pnlSTK50.ResumeLayout(False)
        Me.pnlSTK50.PerformLayout()
        Me.tpgZKTA.ResumeLayout(False)
        Me.pnlZKTA.ResumeLayout(False)
        Me.pnlZKTA.PerformLayout()
        Me.tpgSTC50.ResumeLayout(False)
        Me.pnlSTC50.ResumeLayout(False)
        Me.pnlSTC50.PerformLayout()
        Me.tpgC3.ResumeLayout(False)
        Me.pnlC3.ResumeLayout(False)
        Me.pnlC3.PerformLayout()
        CType(Me.nudC3DoorId, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudC3DoorDriveTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
