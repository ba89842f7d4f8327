' Holds the designer-managed half of a Windows Forms window. The constructor builds the controls
' through InitializeComponent, and Dispose releases the component container before handing off to
' the base form. Each control is exposed as a Friend WithEvents field, so event handlers can
' attach to it with Handles clauses. The controls are grouped by name prefix into sets of buttons,
' date pickers, numeric inputs, text boxes and check boxes. A few private fields at the end hold
' state for the whole form.
Imports Obraria.HAL

#Region "CONSTANTS"


#End Region

#Region "ENUMERATIONS"

#End Region

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ExampleForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent must run first, because every WithEvents control field stays Nothing
    ''' until it has created and assigned the controls.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base form still releases its window and child controls even
        ' if disposing the container throws.
        Try
            ' When disposing is False the call comes from finalization, so managed objects are
            ' left alone. The Nothing check covers a form whose container was never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are WithEvents, assigning a new control to one moves any Handles-bound
    ''' handlers from the old instance to the new one.
    ''' </summary>
    Friend WithEvents btnZKTAClearData As Button
    Friend WithEvents Label15 As Label
    Friend WithEvents btnZKTADownload As Button
    Friend WithEvents btnZKTASetTime As Button
    Friend WithEvents dtpZKTADateTime As DateTimePicker
    Friend WithEvents btnZKTAGetErrors As Button
    Friend WithEvents btnSTA50Add100Keys As Button
    Friend WithEvents tpgSTC50 As TabPage
    Friend WithEvents pnlSTC50 As Panel
    Friend WithEvents btnSTC50GetVersion As Button
    Friend WithEvents chkSTC50SendCurrentDateTime As CheckBox
    Friend WithEvents btnSTC50GetCount As Button
    Friend WithEvents btnSTC50ClearPointers As Button
    Friend WithEvents Label5 As Label
    Friend WithEvents Button4 As Button
    Friend WithEvents Button5 As Button
    Friend WithEvents Button6 As Button
    Friend WithEvents btnSTC50SetDateTime As Button
    Friend WithEvents Button8 As Button
    Friend WithEvents Button9 As Button
    Friend WithEvents btnSTC50DownloadAll As Button
    Friend WithEvents dtpSTC50DateTime As DateTimePicker
    Friend WithEvents btnSTC50ClearErrors As Button
    Friend WithEvents btnSTC50GetErrors As Button
    Friend WithEvents btnSTK50LoadFile As Button
    Friend WithEvents btnSTK50ViewParse As Button
    Friend WithEvents btnSTK50SaveEEPROMToDatabase As Button
    Friend WithEvents btnSTK50SaveEEPROMContent As Button
    Friend WithEvents chkShowDataFlow As CheckBox
    Friend WithEvents btnZKTAClearKeys As Button
    Friend WithEvents btnZKTASetKeys As Button
    Friend WithEvents btnZKTASave As Button
    Friend WithEvents btnZKTAViewRecords As Button
    Friend WithEvents tpgC3 As TabPage
    Friend WithEvents pnlC3 As Panel
    Friend WithEvents btnC3Save As Button
    Friend WithEvents btnC3ViewRecords As Button
    Friend WithEvents btnC3ClearKeys As Button
    Friend WithEvents btnC3SetKeys As Button
    Friend WithEvents btnC3GetVersion As Button
    Friend WithEvents chkC3SendCurrentDateTime As CheckBox
    Friend WithEvents btnC3GetCount As Button
    Friend WithEvents btnC3ClearData As Button
    Friend WithEvents Label6 As Label
    Friend WithEvents btnC3Download As Button
    Friend WithEvents btnC3SetDatetime As Button
    Friend WithEvents dtpC3DateTime As DateTimePicker
    Friend WithEvents btnC3SetTime As Button
    Friend WithEvents dtpC3 As DateTimePicker
    ''' <summary>
    ''' NumericUpDown.Value is a Decimal kept between Minimum and Maximum, so code reading it must
    ''' convert it to an integer type.
    ''' </summary>
    Friend WithEvents nudC3DoorDriveTime As NumericUpDown
    Friend WithEvents btnC3SetDoorDriveTime As Button
    Friend WithEvents txtC3IPAddress As TextBox
    Friend WithEvents Label19 As Label
    Friend WithEvents btnC3SetIPAddress As Button
    Friend WithEvents txtC3netmask As TextBox
    Friend WithEvents Label20 As Label
    Friend WithEvents txtC3gateway As TextBox
    Friend WithEvents Label21 As Label
    Friend WithEvents nudC3DoorId As NumericUpDown
    Friend WithEvents Label22 As Label
    Friend WithEvents cmbComPhoneNumber As ComboBox

#Region "ATRIBUTES"

    ''' <summary>
    ''' ArrayList is untyped: items are stored as Object and must be cast when read back.
    ''' </summary>
    Private _records As ArrayList
    Private _eeprom As String

    Private _settings As AppSettings

    ''' <summary>
    ''' Both flags start as False, the default value of a Boolean field.
    ''' </summary>
    Private _txAdding As Boolean
    Private _rxAdding As Boolean

#End Region

End Class
