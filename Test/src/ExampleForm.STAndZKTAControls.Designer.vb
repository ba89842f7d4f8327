Partial Class ExampleForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtReadTimeOut As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tpgSTA50 As System.Windows.Forms.TabPage
    Friend WithEvents btnSTA50GetStatus As System.Windows.Forms.Button
    Friend WithEvents btnSTA50GetVersion As System.Windows.Forms.Button
    Friend WithEvents btnSTA50SetFestivities As System.Windows.Forms.Button
    Friend WithEvents btnSTA50Configure As System.Windows.Forms.Button
    Friend WithEvents btnSTA50SetKeys As System.Windows.Forms.Button
    Friend WithEvents btnSTA50SenProtectionTimeSlots As System.Windows.Forms.Button
    Friend WithEvents btnSTA50GetCount As System.Windows.Forms.Button
    Friend WithEvents btnSTA50ClearPointers As System.Windows.Forms.Button
    Friend WithEvents btnSTA50Download As System.Windows.Forms.Button
    Friend WithEvents btnSTA50SetDateTime As System.Windows.Forms.Button
    Friend WithEvents btnSTA50ClearErrors As System.Windows.Forms.Button
    Friend WithEvents btnSTA50GetErrors As System.Windows.Forms.Button
    Friend WithEvents btnSTA50SetLevelTimeSlots As System.Windows.Forms.Button
    Friend WithEvents tpgSTK50 As System.Windows.Forms.TabPage
    Friend WithEvents pnlSTK50 As System.Windows.Forms.Panel
    Friend WithEvents btnSTK50GetVersion As System.Windows.Forms.Button
    Friend WithEvents chkSTK50SendCurrentDateTime As System.Windows.Forms.CheckBox
    Friend WithEvents btnSTK50GetCount As System.Windows.Forms.Button
    Friend WithEvents btnSTKClearPointers As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents btnSTK50SaveDownloadedDataToDatabase As System.Windows.Forms.Button
    Friend WithEvents btnSTK50ViewDownloadedData As System.Windows.Forms.Button
    Friend WithEvents btnSTK50Download As System.Windows.Forms.Button
    Friend WithEvents btnSTK50SentDateTime As System.Windows.Forms.Button
    Friend WithEvents btnSTK50ClearKeys As System.Windows.Forms.Button
    Friend WithEvents btnSTK50UploadKeys As System.Windows.Forms.Button
    Friend WithEvents btnSTK50DownloadAll As System.Windows.Forms.Button
    Friend WithEvents btnSTK50ClearAlarms As System.Windows.Forms.Button
    Friend WithEvents btnSTK50UploadAlarms As System.Windows.Forms.Button
    Friend WithEvents dtpSTK50DateTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnSTK50ClearErrors As System.Windows.Forms.Button
    Friend WithEvents txtEthGateway As System.Windows.Forms.TextBox
    Friend WithEvents txtEthNetmask As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents chkSTA50SendCurrentDateTime As System.Windows.Forms.CheckBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents dtpSTA50DateTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents cmbMDATexts As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblInfoText As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnSTK50GetErrors As System.Windows.Forms.Button
    Friend WithEvents tpgZKTA As System.Windows.Forms.TabPage
    Friend WithEvents pnlZKTA As System.Windows.Forms.Panel
    Friend WithEvents btnZKTAGetVersion As System.Windows.Forms.Button
    Friend WithEvents chkZKTASendCurrentDateTime As System.Windows.Forms.CheckBox
    Friend WithEvents btnZKTAGetCount As System.Windows.Forms.Button

End Class
