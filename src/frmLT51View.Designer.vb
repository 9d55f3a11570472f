<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLT51View
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLT51View))
        Me.cbxUSBPort = New System.Windows.Forms.ComboBox
        Me.picProgress = New System.Windows.Forms.PictureBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblProgress = New System.Windows.Forms.Label
        Me.boxOpenFile = New System.Windows.Forms.OpenFileDialog
        Me.boxSaveFile = New System.Windows.Forms.SaveFileDialog
        Me.SerialPortUSB = New System.IO.Ports.SerialPort(Me.components)
        Me.tmrComms = New System.Windows.Forms.Timer(Me.components)
        Me.TabFactory = New System.Windows.Forms.TabPage
        Me.btnResetLT51 = New System.Windows.Forms.Button
        Me.txtPCBRevValue = New System.Windows.Forms.TextBox
        Me.btnCalibrateFDR = New System.Windows.Forms.Button
        Me.btnClearRxCal = New System.Windows.Forms.Button
        Me.btnCalRxFreqResp = New System.Windows.Forms.Button
        Me.btnClearTxCal = New System.Windows.Forms.Button
        Me.btnCalTxFreqResp = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnEepromWrite = New System.Windows.Forms.Button
        Me.btnEepromRead = New System.Windows.Forms.Button
        Me.lblEepromValue = New System.Windows.Forms.Label
        Me.txtEepromValue = New System.Windows.Forms.TextBox
        Me.txtEepromAddress = New System.Windows.Forms.TextBox
        Me.txtDebugRAM = New System.Windows.Forms.TextBox
        Me.lblBuildOptValue = New System.Windows.Forms.Label
        Me.lblSerialNoValue = New System.Windows.Forms.Label
        Me.lblMSPIDValue = New System.Windows.Forms.Label
        Me.lblDSPIDValue = New System.Windows.Forms.Label
        Me.lblModelValue = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.lblPCBRevValue = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnProgTemplates = New System.Windows.Forms.Button
        Me.txtSerialNoValue = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.cbxOpt = New System.Windows.Forms.ComboBox
        Me.cbxPCBRev = New System.Windows.Forms.ComboBox
        Me.cbxModel = New System.Windows.Forms.ComboBox
        Me.optSortName = New System.Windows.Forms.RadioButton
        Me.optSortAddress = New System.Windows.Forms.RadioButton
        Me.lstSymbols = New System.Windows.Forms.ListBox
        Me.TabConfig = New System.Windows.Forms.TabPage
        Me.btnSavePDF = New System.Windows.Forms.Button
        Me.txtBattVoltage = New System.Windows.Forms.TextBox
        Me.btnBattVoltage = New System.Windows.Forms.Button
        Me.btnSendCmd = New System.Windows.Forms.Button
        Me.Label10 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.btnCancelCmds = New System.Windows.Forms.Button
        Me.btnRunCmdFile = New System.Windows.Forms.Button
        Me.txtCmdFile = New System.Windows.Forms.TextBox
        Me.btnCmdFile = New System.Windows.Forms.Button
        Me.picConfigScreen = New System.Windows.Forms.PictureBox
        Me.cbxLT51Cmd = New System.Windows.Forms.ComboBox
        Me.btnCopyConfigImg = New System.Windows.Forms.Button
        Me.txtDebug = New System.Windows.Forms.TextBox
        Me.btnUpdateLT51 = New System.Windows.Forms.Button
        Me.TabDownload = New System.Windows.Forms.TabPage
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.lblAutoUpdate = New System.Windows.Forms.Label
        Me.btnAutoUpdate = New System.Windows.Forms.Button
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.chbProgFreqCalValues = New System.Windows.Forms.CheckBox
        Me.btnShowCalValues = New System.Windows.Forms.Button
        Me.btnProgramCalValues = New System.Windows.Forms.Button
        Me.btnUploadCalValues = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.btnUploadDSP = New System.Windows.Forms.Button
        Me.optCustom = New System.Windows.Forms.RadioButton
        Me.optBF533 = New System.Windows.Forms.RadioButton
        Me.btnProgramDSP = New System.Windows.Forms.Button
        Me.chbVerifyDSP = New System.Windows.Forms.CheckBox
        Me.optBF532 = New System.Windows.Forms.RadioButton
        Me.txtDSPCodeFile = New System.Windows.Forms.TextBox
        Me.btnSelectDSPCode = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.txtMicroCodeFile = New System.Windows.Forms.TextBox
        Me.btnResetMicro = New System.Windows.Forms.Button
        Me.chbVerifyMicro = New System.Windows.Forms.CheckBox
        Me.btnProgramMicro = New System.Windows.Forms.Button
        Me.btnSelectMicroCode = New System.Windows.Forms.Button
        Me.txtInfo = New System.Windows.Forms.TextBox
        Me.lblProgramInfo = New System.Windows.Forms.Label
        Me.TabUpload = New System.Windows.Forms.TabPage
        Me.btnNextPage = New System.Windows.Forms.Button
        Me.btnPrevPage = New System.Windows.Forms.Button
        Me.dataSavedTests = New System.Windows.Forms.DataGridView
        Me.optTimerDisplay = New System.Windows.Forms.RadioButton
        Me.optDateDisplay = New System.Windows.Forms.RadioButton
        Me.btnZoomOut = New System.Windows.Forms.Button
        Me.btnZoomIn = New System.Windows.Forms.Button
        Me.Label9 = New System.Windows.Forms.Label
        Me.btnSaveTest = New System.Windows.Forms.Button
        Me.btnCopyValues = New System.Windows.Forms.Button
        Me.lstGraphValues = New System.Windows.Forms.ListBox
        Me.btnEnd = New System.Windows.Forms.Button
        Me.btnRight = New System.Windows.Forms.Button
        Me.btnLeft = New System.Windows.Forms.Button
        Me.btnHome = New System.Windows.Forms.Button
        Me.btnCopyImage = New System.Windows.Forms.Button
        Me.picLCDScreen = New System.Windows.Forms.PictureBox
        Me.cbxUpload = New System.Windows.Forms.ComboBox
        Me.lstSavedTests = New System.Windows.Forms.ListBox
        Me.TabCtlOpts = New System.Windows.Forms.TabControl
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.lblToolStrip = New System.Windows.Forms.ToolStripStatusLabel
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FileStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OpenRecorderFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        CType(Me.picProgress, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabFactory.SuspendLayout()
        Me.TabConfig.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.picConfigScreen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabDownload.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabUpload.SuspendLayout()
        CType(Me.dataSavedTests, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLCDScreen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabCtlOpts.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cbxUSBPort
        '
        Me.cbxUSBPort.FormattingEnabled = True
        Me.cbxUSBPort.Location = New System.Drawing.Point(92, 488)
        Me.cbxUSBPort.Name = "cbxUSBPort"
        Me.cbxUSBPort.Size = New System.Drawing.Size(134, 21)
        Me.cbxUSBPort.TabIndex = 1
        '
        'picProgress
        '
        Me.picProgress.BackColor = System.Drawing.SystemColors.Window
        Me.picProgress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picProgress.Location = New System.Drawing.Point(374, 488)
        Me.picProgress.Name = "picProgress"
        Me.picProgress.Size = New System.Drawing.Size(246, 21)
        Me.picProgress.TabIndex = 2
        Me.picProgress.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(23, 491)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(54, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "USB Port:"
        '
        'lblProgress
        '
        Me.lblProgress.AutoSize = True
        Me.lblProgress.Location = New System.Drawing.Point(317, 491)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Size = New System.Drawing.Size(51, 13)
        Me.lblProgress.TabIndex = 4
        Me.lblProgress.Text = "Progress:"
        '
        'boxOpenFile
        '
        Me.boxOpenFile.FileName = "OpenFileDialog1"
        '
        'TabFactory
        '
        Me.TabFactory.BackColor = System.Drawing.Color.Transparent
        Me.TabFactory.Controls.Add(Me.btnResetLT51)
        Me.TabFactory.Controls.Add(Me.txtPCBRevValue)
        Me.TabFactory.Controls.Add(Me.btnCalibrateFDR)
        Me.TabFactory.Controls.Add(Me.btnClearRxCal)
        Me.TabFactory.Controls.Add(Me.btnCalRxFreqResp)
        Me.TabFactory.Controls.Add(Me.btnClearTxCal)
        Me.TabFactory.Controls.Add(Me.btnCalTxFreqResp)
        Me.TabFactory.Controls.Add(Me.Label2)
        Me.TabFactory.Controls.Add(Me.btnEepromWrite)
        Me.TabFactory.Controls.Add(Me.btnEepromRead)
        Me.TabFactory.Controls.Add(Me.lblEepromValue)
        Me.TabFactory.Controls.Add(Me.txtEepromValue)
        Me.TabFactory.Controls.Add(Me.txtEepromAddress)
        Me.TabFactory.Controls.Add(Me.txtDebugRAM)
        Me.TabFactory.Controls.Add(Me.lblBuildOptValue)
        Me.TabFactory.Controls.Add(Me.lblSerialNoValue)
        Me.TabFactory.Controls.Add(Me.lblMSPIDValue)
        Me.TabFactory.Controls.Add(Me.lblDSPIDValue)
        Me.TabFactory.Controls.Add(Me.lblModelValue)
        Me.TabFactory.Controls.Add(Me.Label15)
        Me.TabFactory.Controls.Add(Me.lblPCBRevValue)
        Me.TabFactory.Controls.Add(Me.Label8)
        Me.TabFactory.Controls.Add(Me.Label7)
        Me.TabFactory.Controls.Add(Me.Label6)
        Me.TabFactory.Controls.Add(Me.Label5)
        Me.TabFactory.Controls.Add(Me.Label4)
        Me.TabFactory.Controls.Add(Me.Label3)
        Me.TabFactory.Controls.Add(Me.btnProgTemplates)
        Me.TabFactory.Controls.Add(Me.txtSerialNoValue)
        Me.TabFactory.Controls.Add(Me.Label16)
        Me.TabFactory.Controls.Add(Me.cbxOpt)
        Me.TabFactory.Controls.Add(Me.cbxPCBRev)
        Me.TabFactory.Controls.Add(Me.cbxModel)
        Me.TabFactory.Controls.Add(Me.optSortName)
        Me.TabFactory.Controls.Add(Me.optSortAddress)
        Me.TabFactory.Controls.Add(Me.lstSymbols)
        Me.TabFactory.Location = New System.Drawing.Point(4, 22)
        Me.TabFactory.Name = "TabFactory"
        Me.TabFactory.Padding = New System.Windows.Forms.Padding(3)
        Me.TabFactory.Size = New System.Drawing.Size(600, 341)
        Me.TabFactory.TabIndex = 3
        Me.TabFactory.Text = "Factory"
        '
        'btnResetLT51
        '
        Me.btnResetLT51.Location = New System.Drawing.Point(132, 299)
        Me.btnResetLT51.Name = "btnResetLT51"
        Me.btnResetLT51.Size = New System.Drawing.Size(78, 29)
        Me.btnResetLT51.TabIndex = 90
        Me.btnResetLT51.Text = "Reset LT51"
        Me.btnResetLT51.UseVisualStyleBackColor = True
        '
        'txtPCBRevValue
        '
        Me.txtPCBRevValue.Location = New System.Drawing.Point(467, 59)
        Me.txtPCBRevValue.MaxLength = 2
        Me.txtPCBRevValue.Name = "txtPCBRevValue"
        Me.txtPCBRevValue.Size = New System.Drawing.Size(112, 20)
        Me.txtPCBRevValue.TabIndex = 89
        Me.txtPCBRevValue.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnCalibrateFDR
        '
        Me.btnCalibrateFDR.Location = New System.Drawing.Point(276, 266)
        Me.btnCalibrateFDR.Name = "btnCalibrateFDR"
        Me.btnCalibrateFDR.Size = New System.Drawing.Size(83, 29)
        Me.btnCalibrateFDR.TabIndex = 88
        Me.btnCalibrateFDR.Text = "Calibrate FDR"
        Me.btnCalibrateFDR.UseVisualStyleBackColor = True
        '
        'btnClearRxCal
        '
        Me.btnClearRxCal.Location = New System.Drawing.Point(365, 267)
        Me.btnClearRxCal.Name = "btnClearRxCal"
        Me.btnClearRxCal.Size = New System.Drawing.Size(85, 28)
        Me.btnClearRxCal.TabIndex = 87
        Me.btnClearRxCal.Text = "Clear RX Cal"
        Me.btnClearRxCal.UseVisualStyleBackColor = True
        '
        'btnCalRxFreqResp
        '
        Me.btnCalRxFreqResp.Location = New System.Drawing.Point(456, 267)
        Me.btnCalRxFreqResp.Name = "btnCalRxFreqResp"
        Me.btnCalRxFreqResp.Size = New System.Drawing.Size(123, 29)
        Me.btnCalRxFreqResp.TabIndex = 86
        Me.btnCalRxFreqResp.Text = "Calibrate Rx Response"
        Me.btnCalRxFreqResp.UseVisualStyleBackColor = True
        '
        'btnClearTxCal
        '
        Me.btnClearTxCal.Location = New System.Drawing.Point(365, 299)
        Me.btnClearTxCal.Name = "btnClearTxCal"
        Me.btnClearTxCal.Size = New System.Drawing.Size(85, 29)
        Me.btnClearTxCal.TabIndex = 85
        Me.btnClearTxCal.Text = "Clear TX Cal"
        Me.btnClearTxCal.UseVisualStyleBackColor = True
        '
        'btnCalTxFreqResp
        '
        Me.btnCalTxFreqResp.Location = New System.Drawing.Point(456, 299)
        Me.btnCalTxFreqResp.Name = "btnCalTxFreqResp"
        Me.btnCalTxFreqResp.Size = New System.Drawing.Size(124, 29)
        Me.btnCalTxFreqResp.TabIndex = 84
        Me.btnCalTxFreqResp.Text = "Calibrate Tx Response"
        Me.btnCalTxFreqResp.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(296, 229)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(69, 13)
        Me.Label2.TabIndex = 83
        Me.Label2.Text = "values in hex"
        '
        'btnEepromWrite
        '
        Me.btnEepromWrite.Location = New System.Drawing.Point(498, 229)
        Me.btnEepromWrite.Name = "btnEepromWrite"
        Me.btnEepromWrite.Size = New System.Drawing.Size(82, 20)
        Me.btnEepromWrite.TabIndex = 82
        Me.btnEepromWrite.Text = "Write Eeprom"
        Me.btnEepromWrite.UseVisualStyleBackColor = True
        '
        'btnEepromRead
        '
        Me.btnEepromRead.Location = New System.Drawing.Point(380, 229)
        Me.btnEepromRead.Name = "btnEepromRead"
        Me.btnEepromRead.Size = New System.Drawing.Size(82, 20)
        Me.btnEepromRead.TabIndex = 81
        Me.btnEepromRead.Text = "Read Eeprom"
        Me.btnEepromRead.UseVisualStyleBackColor = True
        '
        'lblEepromValue
        '
        Me.lblEepromValue.BackColor = System.Drawing.SystemColors.Window
        Me.lblEepromValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblEepromValue.Location = New System.Drawing.Point(377, 197)
        Me.lblEepromValue.Name = "lblEepromValue"
        Me.lblEepromValue.Size = New System.Drawing.Size(85, 21)
        Me.lblEepromValue.TabIndex = 80
        Me.lblEepromValue.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEepromValue
        '
        Me.txtEepromValue.Location = New System.Drawing.Point(468, 198)
        Me.txtEepromValue.Name = "txtEepromValue"
        Me.txtEepromValue.Size = New System.Drawing.Size(112, 20)
        Me.txtEepromValue.TabIndex = 79
        Me.txtEepromValue.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtEepromAddress
        '
        Me.txtEepromAddress.Location = New System.Drawing.Point(297, 198)
        Me.txtEepromAddress.Name = "txtEepromAddress"
        Me.txtEepromAddress.Size = New System.Drawing.Size(71, 20)
        Me.txtEepromAddress.TabIndex = 78
        Me.txtEepromAddress.Text = "1FFF"
        Me.txtEepromAddress.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtDebugRAM
        '
        Me.txtDebugRAM.Location = New System.Drawing.Point(21, 16)
        Me.txtDebugRAM.Multiline = True
        Me.txtDebugRAM.Name = "txtDebugRAM"
        Me.txtDebugRAM.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDebugRAM.Size = New System.Drawing.Size(230, 71)
        Me.txtDebugRAM.TabIndex = 77
        '
        'lblBuildOptValue
        '
        Me.lblBuildOptValue.BackColor = System.Drawing.SystemColors.Window
        Me.lblBuildOptValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblBuildOptValue.Location = New System.Drawing.Point(377, 86)
        Me.lblBuildOptValue.Name = "lblBuildOptValue"
        Me.lblBuildOptValue.Size = New System.Drawing.Size(85, 21)
        Me.lblBuildOptValue.TabIndex = 76
        Me.lblBuildOptValue.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSerialNoValue
        '
        Me.lblSerialNoValue.BackColor = System.Drawing.SystemColors.Window
        Me.lblSerialNoValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSerialNoValue.Location = New System.Drawing.Point(377, 113)
        Me.lblSerialNoValue.Name = "lblSerialNoValue"
        Me.lblSerialNoValue.Size = New System.Drawing.Size(85, 21)
        Me.lblSerialNoValue.TabIndex = 75
        Me.lblSerialNoValue.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMSPIDValue
        '
        Me.lblMSPIDValue.BackColor = System.Drawing.SystemColors.Window
        Me.lblMSPIDValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMSPIDValue.Location = New System.Drawing.Point(377, 140)
        Me.lblMSPIDValue.Name = "lblMSPIDValue"
        Me.lblMSPIDValue.Size = New System.Drawing.Size(85, 21)
        Me.lblMSPIDValue.TabIndex = 74
        Me.lblMSPIDValue.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDSPIDValue
        '
        Me.lblDSPIDValue.BackColor = System.Drawing.SystemColors.Window
        Me.lblDSPIDValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDSPIDValue.Location = New System.Drawing.Point(377, 167)
        Me.lblDSPIDValue.Name = "lblDSPIDValue"
        Me.lblDSPIDValue.Size = New System.Drawing.Size(85, 21)
        Me.lblDSPIDValue.TabIndex = 73
        Me.lblDSPIDValue.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblModelValue
        '
        Me.lblModelValue.BackColor = System.Drawing.SystemColors.Window
        Me.lblModelValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblModelValue.Location = New System.Drawing.Point(377, 32)
        Me.lblModelValue.Name = "lblModelValue"
        Me.lblModelValue.Size = New System.Drawing.Size(85, 21)
        Me.lblModelValue.TabIndex = 72
        Me.lblModelValue.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(374, 16)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(74, 13)
        Me.Label15.TabIndex = 71
        Me.Label15.Text = "Current Value:"
        '
        'lblPCBRevValue
        '
        Me.lblPCBRevValue.BackColor = System.Drawing.SystemColors.Window
        Me.lblPCBRevValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPCBRevValue.Location = New System.Drawing.Point(377, 59)
        Me.lblPCBRevValue.Name = "lblPCBRevValue"
        Me.lblPCBRevValue.Size = New System.Drawing.Size(85, 21)
        Me.lblPCBRevValue.TabIndex = 70
        Me.lblPCBRevValue.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(294, 175)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(67, 13)
        Me.Label8.TabIndex = 69
        Me.Label8.Text = "DSP Chip ID"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(294, 148)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(71, 13)
        Me.Label7.TabIndex = 68
        Me.Label7.Text = "Micro Chip ID"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(294, 121)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(53, 13)
        Me.Label6.TabIndex = 67
        Me.Label6.Text = "Serial No."
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(294, 94)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 13)
        Me.Label5.TabIndex = 66
        Me.Label5.Text = "Build Opt."
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(294, 67)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(54, 13)
        Me.Label4.TabIndex = 65
        Me.Label4.Text = "PCB Rev."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(294, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(36, 13)
        Me.Label3.TabIndex = 64
        Me.Label3.Text = "Model"
        '
        'btnProgTemplates
        '
        Me.btnProgTemplates.Location = New System.Drawing.Point(238, 299)
        Me.btnProgTemplates.Name = "btnProgTemplates"
        Me.btnProgTemplates.Size = New System.Drawing.Size(121, 29)
        Me.btnProgTemplates.TabIndex = 63
        Me.btnProgTemplates.Text = "Program Templates"
        Me.btnProgTemplates.UseVisualStyleBackColor = True
        '
        'txtSerialNoValue
        '
        Me.txtSerialNoValue.Location = New System.Drawing.Point(468, 113)
        Me.txtSerialNoValue.MaxLength = 5
        Me.txtSerialNoValue.Name = "txtSerialNoValue"
        Me.txtSerialNoValue.Size = New System.Drawing.Size(112, 20)
        Me.txtSerialNoValue.TabIndex = 62
        Me.txtSerialNoValue.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(474, 16)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(62, 13)
        Me.Label16.TabIndex = 61
        Me.Label16.Text = "New Value:"
        '
        'cbxOpt
        '
        Me.cbxOpt.FormattingEnabled = True
        Me.cbxOpt.Location = New System.Drawing.Point(468, 86)
        Me.cbxOpt.Name = "cbxOpt"
        Me.cbxOpt.Size = New System.Drawing.Size(111, 21)
        Me.cbxOpt.TabIndex = 60
        '
        'cbxPCBRev
        '
        Me.cbxPCBRev.FormattingEnabled = True
        Me.cbxPCBRev.Location = New System.Drawing.Point(468, 167)
        Me.cbxPCBRev.Name = "cbxPCBRev"
        Me.cbxPCBRev.Size = New System.Drawing.Size(111, 21)
        Me.cbxPCBRev.TabIndex = 59
        '
        'cbxModel
        '
        Me.cbxModel.FormattingEnabled = True
        Me.cbxModel.Location = New System.Drawing.Point(468, 32)
        Me.cbxModel.Name = "cbxModel"
        Me.cbxModel.Size = New System.Drawing.Size(111, 21)
        Me.cbxModel.TabIndex = 58
        '
        'optSortName
        '
        Me.optSortName.AutoSize = True
        Me.optSortName.Location = New System.Drawing.Point(21, 296)
        Me.optSortName.Name = "optSortName"
        Me.optSortName.Size = New System.Drawing.Size(89, 17)
        Me.optSortName.TabIndex = 57
        Me.optSortName.Text = "Sort by Name"
        Me.optSortName.UseVisualStyleBackColor = True
        '
        'optSortAddress
        '
        Me.optSortAddress.AutoSize = True
        Me.optSortAddress.Location = New System.Drawing.Point(21, 273)
        Me.optSortAddress.Name = "optSortAddress"
        Me.optSortAddress.Size = New System.Drawing.Size(99, 17)
        Me.optSortAddress.TabIndex = 56
        Me.optSortAddress.Text = "Sort by Address"
        Me.optSortAddress.UseVisualStyleBackColor = True
        '
        'lstSymbols
        '
        Me.lstSymbols.FormattingEnabled = True
        Me.lstSymbols.Location = New System.Drawing.Point(21, 93)
        Me.lstSymbols.Name = "lstSymbols"
        Me.lstSymbols.Size = New System.Drawing.Size(230, 173)
        Me.lstSymbols.Sorted = True
        Me.lstSymbols.TabIndex = 55
        '
        'TabConfig
        '
        Me.TabConfig.BackColor = System.Drawing.Color.Transparent
        Me.TabConfig.Controls.Add(Me.btnSavePDF)
        Me.TabConfig.Controls.Add(Me.txtBattVoltage)
        Me.TabConfig.Controls.Add(Me.btnBattVoltage)
        Me.TabConfig.Controls.Add(Me.btnSendCmd)
        Me.TabConfig.Controls.Add(Me.Label10)
        Me.TabConfig.Controls.Add(Me.GroupBox1)
        Me.TabConfig.Controls.Add(Me.picConfigScreen)
        Me.TabConfig.Controls.Add(Me.cbxLT51Cmd)
        Me.TabConfig.Controls.Add(Me.btnCopyConfigImg)
        Me.TabConfig.Controls.Add(Me.txtDebug)
        Me.TabConfig.Controls.Add(Me.btnUpdateLT51)
        Me.TabConfig.Location = New System.Drawing.Point(4, 22)
        Me.TabConfig.Name = "TabConfig"
        Me.TabConfig.Padding = New System.Windows.Forms.Padding(3)
        Me.TabConfig.Size = New System.Drawing.Size(600, 341)
        Me.TabConfig.TabIndex = 2
        Me.TabConfig.Text = "Configuration"
        '
        'btnSavePDF
        '
        Me.btnSavePDF.Location = New System.Drawing.Point(496, 300)
        Me.btnSavePDF.Name = "btnSavePDF"
        Me.btnSavePDF.Size = New System.Drawing.Size(89, 22)
        Me.btnSavePDF.TabIndex = 97
        Me.btnSavePDF.Text = "Save PDF file"
        Me.btnSavePDF.UseVisualStyleBackColor = True
        '
        'txtBattVoltage
        '
        Me.txtBattVoltage.Location = New System.Drawing.Point(424, 302)
        Me.txtBattVoltage.Name = "txtBattVoltage"
        Me.txtBattVoltage.Size = New System.Drawing.Size(45, 20)
        Me.txtBattVoltage.TabIndex = 96
        '
        'btnBattVoltage
        '
        Me.btnBattVoltage.Location = New System.Drawing.Point(321, 301)
        Me.btnBattVoltage.Name = "btnBattVoltage"
        Me.btnBattVoltage.Size = New System.Drawing.Size(89, 22)
        Me.btnBattVoltage.TabIndex = 76
        Me.btnBattVoltage.Text = "Battery Voltage"
        Me.btnBattVoltage.UseVisualStyleBackColor = True
        '
        'btnSendCmd
        '
        Me.btnSendCmd.Location = New System.Drawing.Point(236, 302)
        Me.btnSendCmd.Name = "btnSendCmd"
        Me.btnSendCmd.Size = New System.Drawing.Size(73, 21)
        Me.btnSendCmd.TabIndex = 75
        Me.btnSendCmd.Text = "Send Cmd"
        Me.btnSendCmd.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(10, 305)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(64, 13)
        Me.Label10.TabIndex = 74
        Me.Label10.Text = "LT51 Cmds:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnCancelCmds)
        Me.GroupBox1.Controls.Add(Me.btnRunCmdFile)
        Me.GroupBox1.Controls.Add(Me.txtCmdFile)
        Me.GroupBox1.Controls.Add(Me.btnCmdFile)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(299, 82)
        Me.GroupBox1.TabIndex = 73
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "LT51 Command File"
        '
        'btnCancelCmds
        '
        Me.btnCancelCmds.Location = New System.Drawing.Point(211, 45)
        Me.btnCancelCmds.Name = "btnCancelCmds"
        Me.btnCancelCmds.Size = New System.Drawing.Size(72, 23)
        Me.btnCancelCmds.TabIndex = 70
        Me.btnCancelCmds.Text = "Cancel"
        Me.btnCancelCmds.UseVisualStyleBackColor = True
        '
        'btnRunCmdFile
        '
        Me.btnRunCmdFile.Location = New System.Drawing.Point(127, 45)
        Me.btnRunCmdFile.Name = "btnRunCmdFile"
        Me.btnRunCmdFile.Size = New System.Drawing.Size(73, 23)
        Me.btnRunCmdFile.TabIndex = 69
        Me.btnRunCmdFile.Text = "Run Cmds"
        Me.btnRunCmdFile.UseVisualStyleBackColor = True
        '
        'txtCmdFile
        '
        Me.txtCmdFile.Location = New System.Drawing.Point(13, 19)
        Me.txtCmdFile.Name = "txtCmdFile"
        Me.txtCmdFile.Size = New System.Drawing.Size(270, 20)
        Me.txtCmdFile.TabIndex = 61
        '
        'btnCmdFile
        '
        Me.btnCmdFile.Location = New System.Drawing.Point(13, 45)
        Me.btnCmdFile.Name = "btnCmdFile"
        Me.btnCmdFile.Size = New System.Drawing.Size(97, 23)
        Me.btnCmdFile.TabIndex = 60
        Me.btnCmdFile.Text = "Select Cmd File"
        Me.btnCmdFile.UseVisualStyleBackColor = True
        '
        'picConfigScreen
        '
        Me.picConfigScreen.BackColor = System.Drawing.SystemColors.Window
        Me.picConfigScreen.Location = New System.Drawing.Point(320, 22)
        Me.picConfigScreen.Margin = New System.Windows.Forms.Padding(0)
        Me.picConfigScreen.Name = "picConfigScreen"
        Me.picConfigScreen.Size = New System.Drawing.Size(265, 240)
        Me.picConfigScreen.TabIndex = 72
        Me.picConfigScreen.TabStop = False
        '
        'cbxLT51Cmd
        '
        Me.cbxLT51Cmd.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cbxLT51Cmd.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbxLT51Cmd.FormattingEnabled = True
        Me.cbxLT51Cmd.Items.AddRange(New Object() {"CONFIG", "MEAS:LEVSPCTM", "MEAS:RLOSS", "MEAS:MAGZ", "MEAS:PSD", "MEAS:LCL", "MEAS:TDR", "MEAS:NEXT", "MEAS:FEXT", "MEAS:LOADCOILS", "MEAS:IPNOISE", "MEAS:OSB", "MEAS:ILOSS", "MEAS:RMSFREQ", "MEAS:VOLTAGE", "MEAS:OHMS:LEAKAGE", "MEAS:OHMS:DCR", "MEAS:OHMS:LOOP", "MEAS:OHMS:RFL", "MEAS:IMPEDANCE", "HOOK:ONHOOK", "HOOK:OFFHOOK", "ZRTX:Z50", "ZRTX:Z75", "ZRTX:Z100", "ZRTX:Z135", "ZRTX:Z150", "ZRTX:Z600", "ZRTX:Z900", "ZRTX:ZTN12", "ZTX:Z50", "ZTX:Z75", "ZTX:Z100", "ZTX:Z135", "ZTX:Z150", "ZTX:Z600", "ZTX:Z900", "ZTX:ZTN12", "INTERFACE:TX-RX", "INTERFACE:RTX", "INPUT:TERM", "INPUT:HIZ", "AUTORANGE:OFF", "AUTORANGE:LVLONLY", "AUTORANGE:LVLBW", "RXRANGE:+30DB", "RXRANGE:+20DB", "RXRANGE:+18DB", "RXRANGE:+10DB", "RXRANGE:+6DB", "RXRANGE:0DB", "RXRANGE:-6DB", "RXRANGE:-10DB", "RXRANGE:-18DB", "RXRANGE:-20DB", "RXRANGE:-30DB", "RXRANGE:-42DB", "RXRANGE:-54DB", "FILTER:NOFILTER", "FILTER:HPF", "FILTER:ADSLG2", "FILTER:ADSLG", "FILTER:HDSLF", "FILTER:ISDNE", "FILTER:LPF15K", "FILTER:LPF3K", "FILTER:CMSG", "FILTER:PSOPH", "FILTER:RBWFILTER", "TXLEVEL:", "TXFREQ:", "TXSOURCE:MTF4KHZ", "TXSOURCE:G227TEL", "TXSOURCE:SINE", "TXSOURCE:ON", "TXSOURCE:OFF", "BW:", "SPAN:", "CENTERFREQ:", "MKR:", "IPNOISETHRES:", "ERASE64KSECTOR:", "SWEEPING:OFF", "SWEEPING:ON", "TERMINALS:AB", "TERMINALS:AG", "TERMINALS:BG", "AVERAGING:ON", "AVERAGING:OFF", "NUMOFAVGS:0", "NUMOFAVGS:1", "NUMOFAVGS:2", "NUMOFAVGS:3", "NUMOFAVGS:4", "AUTOOFF:ON", "AUTOOFF:OFF", "VERTZOOM:0", "VERTZOOM:1", "VERTZOOM:2", "VERTZOOM:3", "VERTOFS:", "HORIZOFS:", "HORIZZOOM:0", "HORIZZOOM:1", "HORIZZOOM:2", "HORIZZOOM:3", "HORIZZOOM:4", "HORIZZOOM:5", "TDRRANGE:0", "TDRRANGE:1", "TDRRANGE:2", "TDRRANGE:3", "TDRRANGE:4", "TDRRANGE:5", "TDRWIDTH:0", "TDRWIDTH:1", "TDRWIDTH:2", "TDRWIDTH:3", "TDRWIDTH:4", "TDRWIDTH:5", "DISTORTION:OFF", "DISTORTION:SNR", "DISTORTION:THD", "DISTORTION:SINAD", "DISTORTION:SFDR", "RESBW:FLATTOP", "RESBW:HANNING", "RESBW:KAISER3", "RESBW:HARRIS", "DCFEED:ON", "DCFEED:OFF", "RINGER:ON", "RINGER:OFF", "RECORDERMODE:ON", "RECORDERMODE:OFF", "RECRUNNING:ON", "RECRUNNING:OFF", "CALVDC:IPHASE", "CALVDC:QPHASE", "READ1", "READ2", "READ3"})
        Me.cbxLT51Cmd.Location = New System.Drawing.Point(75, 302)
        Me.cbxLT51Cmd.Name = "cbxLT51Cmd"
        Me.cbxLT51Cmd.Size = New System.Drawing.Size(155, 21)
        Me.cbxLT51Cmd.TabIndex = 71
        '
        'btnCopyConfigImg
        '
        Me.btnCopyConfigImg.Location = New System.Drawing.Point(496, 274)
        Me.btnCopyConfigImg.Name = "btnCopyConfigImg"
        Me.btnCopyConfigImg.Size = New System.Drawing.Size(90, 22)
        Me.btnCopyConfigImg.TabIndex = 68
        Me.btnCopyConfigImg.Text = "Copy Image"
        Me.btnCopyConfigImg.UseVisualStyleBackColor = True
        '
        'txtDebug
        '
        Me.txtDebug.Location = New System.Drawing.Point(9, 104)
        Me.txtDebug.Multiline = True
        Me.txtDebug.Name = "txtDebug"
        Me.txtDebug.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDebug.Size = New System.Drawing.Size(300, 192)
        Me.txtDebug.TabIndex = 66
        '
        'btnUpdateLT51
        '
        Me.btnUpdateLT51.Location = New System.Drawing.Point(321, 274)
        Me.btnUpdateLT51.Name = "btnUpdateLT51"
        Me.btnUpdateLT51.Size = New System.Drawing.Size(89, 22)
        Me.btnUpdateLT51.TabIndex = 65
        Me.btnUpdateLT51.Text = "Update Image"
        Me.btnUpdateLT51.UseVisualStyleBackColor = True
        '
        'TabDownload
        '
        Me.TabDownload.BackColor = System.Drawing.Color.Transparent
        Me.TabDownload.Controls.Add(Me.GroupBox5)
        Me.TabDownload.Controls.Add(Me.GroupBox4)
        Me.TabDownload.Controls.Add(Me.GroupBox3)
        Me.TabDownload.Controls.Add(Me.GroupBox2)
        Me.TabDownload.Controls.Add(Me.txtInfo)
        Me.TabDownload.Controls.Add(Me.lblProgramInfo)
        Me.TabDownload.Location = New System.Drawing.Point(4, 22)
        Me.TabDownload.Name = "TabDownload"
        Me.TabDownload.Padding = New System.Windows.Forms.Padding(5)
        Me.TabDownload.Size = New System.Drawing.Size(600, 341)
        Me.TabDownload.TabIndex = 1
        Me.TabDownload.Text = "Download"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.lblAutoUpdate)
        Me.GroupBox5.Controls.Add(Me.btnAutoUpdate)
        Me.GroupBox5.Location = New System.Drawing.Point(7, 17)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(253, 45)
        Me.GroupBox5.TabIndex = 14
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Auto Update"
        '
        'lblAutoUpdate
        '
        Me.lblAutoUpdate.AutoSize = True
        Me.lblAutoUpdate.Location = New System.Drawing.Point(6, 21)
        Me.lblAutoUpdate.Name = "lblAutoUpdate"
        Me.lblAutoUpdate.Size = New System.Drawing.Size(67, 13)
        Me.lblAutoUpdate.TabIndex = 4
        Me.lblAutoUpdate.Text = "Micro + DSP"
        '
        'btnAutoUpdate
        '
        Me.btnAutoUpdate.Location = New System.Drawing.Point(160, 16)
        Me.btnAutoUpdate.Name = "btnAutoUpdate"
        Me.btnAutoUpdate.Size = New System.Drawing.Size(88, 23)
        Me.btnAutoUpdate.TabIndex = 3
        Me.btnAutoUpdate.Text = "Update Now"
        Me.btnAutoUpdate.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.chbProgFreqCalValues)
        Me.GroupBox4.Controls.Add(Me.btnShowCalValues)
        Me.GroupBox4.Controls.Add(Me.btnProgramCalValues)
        Me.GroupBox4.Controls.Add(Me.btnUploadCalValues)
        Me.GroupBox4.Location = New System.Drawing.Point(7, 286)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(568, 47)
        Me.GroupBox4.TabIndex = 11
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Calibration Values"
        '
        'chbProgFreqCalValues
        '
        Me.chbProgFreqCalValues.AutoSize = True
        Me.chbProgFreqCalValues.Checked = True
        Me.chbProgFreqCalValues.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbProgFreqCalValues.Location = New System.Drawing.Point(274, 22)
        Me.chbProgFreqCalValues.Name = "chbProgFreqCalValues"
        Me.chbProgFreqCalValues.Size = New System.Drawing.Size(185, 17)
        Me.chbProgFreqCalValues.TabIndex = 14
        Me.chbProgFreqCalValues.Text = "Program Frequency Adjust Values"
        Me.chbProgFreqCalValues.UseVisualStyleBackColor = True
        '
        'btnShowCalValues
        '
        Me.btnShowCalValues.Location = New System.Drawing.Point(15, 18)
        Me.btnShowCalValues.Name = "btnShowCalValues"
        Me.btnShowCalValues.Size = New System.Drawing.Size(62, 23)
        Me.btnShowCalValues.TabIndex = 13
        Me.btnShowCalValues.Text = "ShowFile"
        Me.btnShowCalValues.UseVisualStyleBackColor = True
        '
        'btnProgramCalValues
        '
        Me.btnProgramCalValues.Location = New System.Drawing.Point(192, 18)
        Me.btnProgramCalValues.Name = "btnProgramCalValues"
        Me.btnProgramCalValues.Size = New System.Drawing.Size(62, 23)
        Me.btnProgramCalValues.TabIndex = 12
        Me.btnProgramCalValues.Text = "Program"
        Me.btnProgramCalValues.UseVisualStyleBackColor = True
        '
        'btnUploadCalValues
        '
        Me.btnUploadCalValues.Location = New System.Drawing.Point(104, 18)
        Me.btnUploadCalValues.Name = "btnUploadCalValues"
        Me.btnUploadCalValues.Size = New System.Drawing.Size(62, 23)
        Me.btnUploadCalValues.TabIndex = 11
        Me.btnUploadCalValues.Text = "Upload"
        Me.btnUploadCalValues.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.btnUploadDSP)
        Me.GroupBox3.Controls.Add(Me.optCustom)
        Me.GroupBox3.Controls.Add(Me.optBF533)
        Me.GroupBox3.Controls.Add(Me.btnProgramDSP)
        Me.GroupBox3.Controls.Add(Me.chbVerifyDSP)
        Me.GroupBox3.Controls.Add(Me.optBF532)
        Me.GroupBox3.Controls.Add(Me.txtDSPCodeFile)
        Me.GroupBox3.Controls.Add(Me.btnSelectDSPCode)
        Me.GroupBox3.Location = New System.Drawing.Point(7, 159)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(253, 121)
        Me.GroupBox3.TabIndex = 14
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "DSP Firmware"
        '
        'btnUploadDSP
        '
        Me.btnUploadDSP.Location = New System.Drawing.Point(7, 89)
        Me.btnUploadDSP.Name = "btnUploadDSP"
        Me.btnUploadDSP.Size = New System.Drawing.Size(81, 23)
        Me.btnUploadDSP.TabIndex = 13
        Me.btnUploadDSP.Text = "Upload DSP"
        Me.btnUploadDSP.UseVisualStyleBackColor = True
        '
        'optCustom
        '
        Me.optCustom.AutoSize = True
        Me.optCustom.Location = New System.Drawing.Point(120, 95)
        Me.optCustom.Name = "optCustom"
        Me.optCustom.Size = New System.Drawing.Size(60, 17)
        Me.optCustom.TabIndex = 12
        Me.optCustom.TabStop = True
        Me.optCustom.Text = "Custom"
        Me.optCustom.UseVisualStyleBackColor = True
        '
        'optBF533
        '
        Me.optBF533.AutoSize = True
        Me.optBF533.Location = New System.Drawing.Point(120, 72)
        Me.optBF533.Name = "optBF533"
        Me.optBF533.Size = New System.Drawing.Size(56, 17)
        Me.optBF533.TabIndex = 11
        Me.optBF533.TabStop = True
        Me.optBF533.Text = "BF533"
        Me.optBF533.UseVisualStyleBackColor = True
        '
        'btnProgramDSP
        '
        Me.btnProgramDSP.Location = New System.Drawing.Point(179, 51)
        Me.btnProgramDSP.Name = "btnProgramDSP"
        Me.btnProgramDSP.Size = New System.Drawing.Size(68, 23)
        Me.btnProgramDSP.TabIndex = 9
        Me.btnProgramDSP.Text = "Program"
        Me.btnProgramDSP.UseVisualStyleBackColor = True
        '
        'chbVerifyDSP
        '
        Me.chbVerifyDSP.AutoSize = True
        Me.chbVerifyDSP.Location = New System.Drawing.Point(7, 55)
        Me.chbVerifyDSP.Name = "chbVerifyDSP"
        Me.chbVerifyDSP.Size = New System.Drawing.Size(52, 17)
        Me.chbVerifyDSP.TabIndex = 8
        Me.chbVerifyDSP.Text = "Verify"
        Me.chbVerifyDSP.UseVisualStyleBackColor = True
        '
        'optBF532
        '
        Me.optBF532.AutoSize = True
        Me.optBF532.Location = New System.Drawing.Point(120, 49)
        Me.optBF532.Name = "optBF532"
        Me.optBF532.Size = New System.Drawing.Size(56, 17)
        Me.optBF532.TabIndex = 10
        Me.optBF532.TabStop = True
        Me.optBF532.Text = "BF532"
        Me.optBF532.UseVisualStyleBackColor = True
        '
        'txtDSPCodeFile
        '
        Me.txtDSPCodeFile.Location = New System.Drawing.Point(82, 25)
        Me.txtDSPCodeFile.Name = "txtDSPCodeFile"
        Me.txtDSPCodeFile.Size = New System.Drawing.Size(165, 20)
        Me.txtDSPCodeFile.TabIndex = 7
        Me.txtDSPCodeFile.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnSelectDSPCode
        '
        Me.btnSelectDSPCode.Location = New System.Drawing.Point(6, 19)
        Me.btnSelectDSPCode.Name = "btnSelectDSPCode"
        Me.btnSelectDSPCode.Size = New System.Drawing.Size(70, 26)
        Me.btnSelectDSPCode.TabIndex = 6
        Me.btnSelectDSPCode.Text = "DSP File"
        Me.btnSelectDSPCode.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtMicroCodeFile)
        Me.GroupBox2.Controls.Add(Me.btnResetMicro)
        Me.GroupBox2.Controls.Add(Me.chbVerifyMicro)
        Me.GroupBox2.Controls.Add(Me.btnProgramMicro)
        Me.GroupBox2.Controls.Add(Me.btnSelectMicroCode)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 68)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(253, 85)
        Me.GroupBox2.TabIndex = 13
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Micro Firmware"
        '
        'txtMicroCodeFile
        '
        Me.txtMicroCodeFile.Location = New System.Drawing.Point(82, 22)
        Me.txtMicroCodeFile.Name = "txtMicroCodeFile"
        Me.txtMicroCodeFile.Size = New System.Drawing.Size(165, 20)
        Me.txtMicroCodeFile.TabIndex = 1
        Me.txtMicroCodeFile.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnResetMicro
        '
        Me.btnResetMicro.Location = New System.Drawing.Point(82, 48)
        Me.btnResetMicro.Name = "btnResetMicro"
        Me.btnResetMicro.Size = New System.Drawing.Size(60, 23)
        Me.btnResetMicro.TabIndex = 10
        Me.btnResetMicro.Text = "Reset"
        Me.btnResetMicro.UseVisualStyleBackColor = True
        '
        'chbVerifyMicro
        '
        Me.chbVerifyMicro.AutoSize = True
        Me.chbVerifyMicro.Location = New System.Drawing.Point(6, 52)
        Me.chbVerifyMicro.Name = "chbVerifyMicro"
        Me.chbVerifyMicro.Size = New System.Drawing.Size(52, 17)
        Me.chbVerifyMicro.TabIndex = 2
        Me.chbVerifyMicro.Text = "Verify"
        Me.chbVerifyMicro.UseVisualStyleBackColor = True
        '
        'btnProgramMicro
        '
        Me.btnProgramMicro.Location = New System.Drawing.Point(178, 48)
        Me.btnProgramMicro.Name = "btnProgramMicro"
        Me.btnProgramMicro.Size = New System.Drawing.Size(69, 23)
        Me.btnProgramMicro.TabIndex = 3
        Me.btnProgramMicro.Text = "Program"
        Me.btnProgramMicro.UseVisualStyleBackColor = True
        '
        'btnSelectMicroCode
        '
        Me.btnSelectMicroCode.Location = New System.Drawing.Point(6, 19)
        Me.btnSelectMicroCode.Name = "btnSelectMicroCode"
        Me.btnSelectMicroCode.Size = New System.Drawing.Size(69, 25)
        Me.btnSelectMicroCode.TabIndex = 0
        Me.btnSelectMicroCode.Text = "MICRO File"
        Me.btnSelectMicroCode.UseVisualStyleBackColor = True
        '
        'txtInfo
        '
        Me.txtInfo.Location = New System.Drawing.Point(281, 41)
        Me.txtInfo.Margin = New System.Windows.Forms.Padding(0)
        Me.txtInfo.Multiline = True
        Me.txtInfo.Name = "txtInfo"
        Me.txtInfo.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtInfo.Size = New System.Drawing.Size(294, 239)
        Me.txtInfo.TabIndex = 2
        '
        'lblProgramInfo
        '
        Me.lblProgramInfo.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.lblProgramInfo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblProgramInfo.Location = New System.Drawing.Point(281, 17)
        Me.lblProgramInfo.Margin = New System.Windows.Forms.Padding(0)
        Me.lblProgramInfo.Name = "lblProgramInfo"
        Me.lblProgramInfo.Size = New System.Drawing.Size(294, 24)
        Me.lblProgramInfo.TabIndex = 3
        Me.lblProgramInfo.Text = "Information"
        Me.lblProgramInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TabUpload
        '
        Me.TabUpload.BackColor = System.Drawing.Color.Transparent
        Me.TabUpload.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.TabUpload.Controls.Add(Me.btnNextPage)
        Me.TabUpload.Controls.Add(Me.btnPrevPage)
        Me.TabUpload.Controls.Add(Me.dataSavedTests)
        Me.TabUpload.Controls.Add(Me.optTimerDisplay)
        Me.TabUpload.Controls.Add(Me.optDateDisplay)
        Me.TabUpload.Controls.Add(Me.btnZoomOut)
        Me.TabUpload.Controls.Add(Me.btnZoomIn)
        Me.TabUpload.Controls.Add(Me.Label9)
        Me.TabUpload.Controls.Add(Me.btnSaveTest)
        Me.TabUpload.Controls.Add(Me.btnCopyValues)
        Me.TabUpload.Controls.Add(Me.lstGraphValues)
        Me.TabUpload.Controls.Add(Me.btnEnd)
        Me.TabUpload.Controls.Add(Me.btnRight)
        Me.TabUpload.Controls.Add(Me.btnLeft)
        Me.TabUpload.Controls.Add(Me.btnHome)
        Me.TabUpload.Controls.Add(Me.btnCopyImage)
        Me.TabUpload.Controls.Add(Me.cbxUpload)
        Me.TabUpload.Controls.Add(Me.lstSavedTests)
        Me.TabUpload.Controls.Add(Me.picLCDScreen)
        Me.TabUpload.Location = New System.Drawing.Point(4, 22)
        Me.TabUpload.Name = "TabUpload"
        Me.TabUpload.Padding = New System.Windows.Forms.Padding(3)
        Me.TabUpload.Size = New System.Drawing.Size(760, 421)
        Me.TabUpload.TabIndex = 0
        Me.TabUpload.Text = "Upload"
        '
        'btnNextPage
        '
        Me.btnNextPage.Location = New System.Drawing.Point(178, 305)
        Me.btnNextPage.Name = "btnNextPage"
        Me.btnNextPage.Size = New System.Drawing.Size(62, 25)
        Me.btnNextPage.TabIndex = 19
        Me.btnNextPage.Text = "NextPage"
        Me.btnNextPage.UseVisualStyleBackColor = True
        Me.btnNextPage.Visible = False
        '
        'btnPrevPage
        '
        Me.btnPrevPage.Location = New System.Drawing.Point(110, 305)
        Me.btnPrevPage.Name = "btnPrevPage"
        Me.btnPrevPage.Size = New System.Drawing.Size(62, 25)
        Me.btnPrevPage.TabIndex = 18
        Me.btnPrevPage.Text = "PrevPage"
        Me.btnPrevPage.UseVisualStyleBackColor = True
        Me.btnPrevPage.Visible = False
        '
        'dataSavedTests
        '
        Me.dataSavedTests.AllowUserToAddRows = False
        Me.dataSavedTests.AllowUserToDeleteRows = False
        Me.dataSavedTests.AllowUserToResizeColumns = False
        Me.dataSavedTests.AllowUserToResizeRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.dataSavedTests.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dataSavedTests.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dataSavedTests.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dataSavedTests.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dataSavedTests.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dataSavedTests.Location = New System.Drawing.Point(21, 117)
        Me.dataSavedTests.Margin = New System.Windows.Forms.Padding(1)
        Me.dataSavedTests.MultiSelect = False
        Me.dataSavedTests.Name = "dataSavedTests"
        Me.dataSavedTests.ReadOnly = True
        Me.dataSavedTests.RowHeadersVisible = False
        Me.dataSavedTests.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        Me.dataSavedTests.RowTemplate.Height = 16
        Me.dataSavedTests.RowTemplate.ReadOnly = True
        Me.dataSavedTests.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dataSavedTests.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.dataSavedTests.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dataSavedTests.Size = New System.Drawing.Size(219, 71)
        Me.dataSavedTests.TabIndex = 17
        Me.dataSavedTests.Visible = False
        '
        'optTimerDisplay
        '
        Me.optTimerDisplay.AutoSize = True
        Me.optTimerDisplay.Checked = True
        Me.optTimerDisplay.Location = New System.Drawing.Point(153, 318)
        Me.optTimerDisplay.Name = "optTimerDisplay"
        Me.optTimerDisplay.Size = New System.Drawing.Size(88, 17)
        Me.optTimerDisplay.TabIndex = 16
        Me.optTimerDisplay.TabStop = True
        Me.optTimerDisplay.Text = "Timer Display"
        Me.optTimerDisplay.UseVisualStyleBackColor = True
        Me.optTimerDisplay.Visible = False
        '
        'optDateDisplay
        '
        Me.optDateDisplay.AutoSize = True
        Me.optDateDisplay.Location = New System.Drawing.Point(153, 300)
        Me.optDateDisplay.Name = "optDateDisplay"
        Me.optDateDisplay.Size = New System.Drawing.Size(85, 17)
        Me.optDateDisplay.TabIndex = 15
        Me.optDateDisplay.Text = "Date Display"
        Me.optDateDisplay.UseVisualStyleBackColor = True
        Me.optDateDisplay.Visible = False
        '
        'btnZoomOut
        '
        Me.btnZoomOut.Location = New System.Drawing.Point(419, 385)
        Me.btnZoomOut.Name = "btnZoomOut"
        Me.btnZoomOut.Size = New System.Drawing.Size(61, 25)
        Me.btnZoomOut.TabIndex = 14
        Me.btnZoomOut.Text = "Zoom out"
        Me.btnZoomOut.UseVisualStyleBackColor = True
        '
        'btnZoomIn
        '
        Me.btnZoomIn.Location = New System.Drawing.Point(358, 385)
        Me.btnZoomIn.Name = "btnZoomIn"
        Me.btnZoomIn.Size = New System.Drawing.Size(61, 25)
        Me.btnZoomIn.TabIndex = 13
        Me.btnZoomIn.Text = "Zoom In" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.btnZoomIn.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(21, 13)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(40, 13)
        Me.Label9.TabIndex = 12
        Me.Label9.Text = "Action:"
        '
        'btnSaveTest
        '
        Me.btnSaveTest.Location = New System.Drawing.Point(480, 385)
        Me.btnSaveTest.Name = "btnSaveTest"
        Me.btnSaveTest.Size = New System.Drawing.Size(100, 25)
        Me.btnSaveTest.TabIndex = 11
        Me.btnSaveTest.Text = "Save CSV File"
        Me.btnSaveTest.UseVisualStyleBackColor = True
        '
        'btnCopyValues
        '
        Me.btnCopyValues.Location = New System.Drawing.Point(20, 305)
        Me.btnCopyValues.Name = "btnCopyValues"
        Me.btnCopyValues.Size = New System.Drawing.Size(76, 25)
        Me.btnCopyValues.TabIndex = 10
        Me.btnCopyValues.Text = "Copy Values"
        Me.btnCopyValues.UseVisualStyleBackColor = True
        '
        'lstGraphValues
        '
        Me.lstGraphValues.FormattingEnabled = True
        Me.lstGraphValues.Location = New System.Drawing.Point(20, 199)
        Me.lstGraphValues.Name = "lstGraphValues"
        Me.lstGraphValues.Size = New System.Drawing.Size(221, 95)
        Me.lstGraphValues.TabIndex = 9
        '
        'btnEnd
        '
        Me.btnEnd.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnEnd.Location = New System.Drawing.Point(498, 349)
        Me.btnEnd.Margin = New System.Windows.Forms.Padding(0)
        Me.btnEnd.Name = "btnEnd"
        Me.btnEnd.Size = New System.Drawing.Size(80, 25)
        Me.btnEnd.TabIndex = 8
        Me.btnEnd.Text = ">>"
        Me.btnEnd.UseVisualStyleBackColor = True
        '
        'btnRight
        '
        Me.btnRight.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnRight.Location = New System.Drawing.Point(418, 349)
        Me.btnRight.Margin = New System.Windows.Forms.Padding(0)
        Me.btnRight.Name = "btnRight"
        Me.btnRight.Size = New System.Drawing.Size(80, 25)
        Me.btnRight.TabIndex = 7
        Me.btnRight.Text = ">"
        Me.btnRight.UseVisualStyleBackColor = True
        '
        'btnLeft
        '
        Me.btnLeft.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnLeft.Location = New System.Drawing.Point(338, 349)
        Me.btnLeft.Margin = New System.Windows.Forms.Padding(0)
        Me.btnLeft.Name = "btnLeft"
        Me.btnLeft.Size = New System.Drawing.Size(80, 25)
        Me.btnLeft.TabIndex = 6
        Me.btnLeft.Text = "<"
        Me.btnLeft.UseVisualStyleBackColor = True
        '
        'btnHome
        '
        Me.btnHome.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnHome.Location = New System.Drawing.Point(258, 349)
        Me.btnHome.Margin = New System.Windows.Forms.Padding(0)
        Me.btnHome.Name = "btnHome"
        Me.btnHome.Size = New System.Drawing.Size(80, 25)
        Me.btnHome.TabIndex = 5
        Me.btnHome.Text = "<<"
        Me.btnHome.UseVisualStyleBackColor = True
        '
        'btnCopyImage
        '
        Me.btnCopyImage.Location = New System.Drawing.Point(258, 385)
        Me.btnCopyImage.Name = "btnCopyImage"
        Me.btnCopyImage.Size = New System.Drawing.Size(100, 25)
        Me.btnCopyImage.TabIndex = 3
        Me.btnCopyImage.Text = "Copy BMP Image"
        Me.btnCopyImage.UseVisualStyleBackColor = True
        '
        'picLCDScreen
        '
        Me.picLCDScreen.BackColor = System.Drawing.SystemColors.Window
        Me.picLCDScreen.Location = New System.Drawing.Point(258, 29)
        Me.picLCDScreen.Margin = New System.Windows.Forms.Padding(0)
        Me.picLCDScreen.Name = "picLCDScreen"
        Me.picLCDScreen.Size = New System.Drawing.Size(480, 320)
        Me.picLCDScreen.TabIndex = 2
        Me.picLCDScreen.TabStop = False
        '
        'cbxUpload
        '
        Me.cbxUpload.FormattingEnabled = True
        Me.cbxUpload.Items.AddRange(New Object() {"Upload Screen", "Saved DMM Tests", "Saved Graph Tests", "Saved Recorder Tests"})
        Me.cbxUpload.Location = New System.Drawing.Point(20, 30)
        Me.cbxUpload.Name = "cbxUpload"
        Me.cbxUpload.Size = New System.Drawing.Size(221, 21)
        Me.cbxUpload.TabIndex = 1
        '
        'lstSavedTests
        '
        Me.lstSavedTests.FormattingEnabled = True
        Me.lstSavedTests.Location = New System.Drawing.Point(20, 57)
        Me.lstSavedTests.Name = "lstSavedTests"
        Me.lstSavedTests.Size = New System.Drawing.Size(221, 134)
        Me.lstSavedTests.TabIndex = 0
        '
        'TabCtlOpts
        '
        Me.TabCtlOpts.Controls.Add(Me.TabUpload)
        Me.TabCtlOpts.Controls.Add(Me.TabDownload)
        Me.TabCtlOpts.Controls.Add(Me.TabConfig)
        Me.TabCtlOpts.Controls.Add(Me.TabFactory)
        Me.TabCtlOpts.Location = New System.Drawing.Point(12, 27)
        Me.TabCtlOpts.Name = "TabCtlOpts"
        Me.TabCtlOpts.SelectedIndex = 0
        Me.TabCtlOpts.Size = New System.Drawing.Size(768, 447)
        Me.TabCtlOpts.TabIndex = 0
        '
        'StatusStrip1
        '
        Me.StatusStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblToolStrip})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 523)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(799, 22)
        Me.StatusStrip1.TabIndex = 5
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblToolStrip
        '
        Me.lblToolStrip.Name = "lblToolStrip"
        Me.lblToolStrip.Size = New System.Drawing.Size(42, 17)
        Me.lblToolStrip.Text = "Ready:"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(799, 24)
        Me.MenuStrip1.TabIndex = 6
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileStripMenuItem
        '
        Me.FileStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenRecorderFileToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.FileStripMenuItem.Name = "FileStripMenuItem"
        Me.FileStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileStripMenuItem.Text = "File"
        '
        'OpenRecorderFileToolStripMenuItem
        '
        Me.OpenRecorderFileToolStripMenuItem.Name = "OpenRecorderFileToolStripMenuItem"
        Me.OpenRecorderFileToolStripMenuItem.Size = New System.Drawing.Size(174, 22)
        Me.OpenRecorderFileToolStripMenuItem.Text = "Open Recorder File"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(174, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(116, 22)
        Me.AboutToolStripMenuItem.Text = "About..."
        '
        'frmLT51View
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(799, 545)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.lblProgress)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.picProgress)
        Me.Controls.Add(Me.cbxUSBPort)
        Me.Controls.Add(Me.TabCtlOpts)
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLT51View"
        Me.Text = "LT51View"
        CType(Me.picProgress, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabFactory.ResumeLayout(False)
        Me.TabFactory.PerformLayout()
        Me.TabConfig.ResumeLayout(False)
        Me.TabConfig.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.picConfigScreen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabDownload.ResumeLayout(False)
        Me.TabDownload.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TabUpload.ResumeLayout(False)
        Me.TabUpload.PerformLayout()
        CType(Me.dataSavedTests, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLCDScreen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabCtlOpts.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbxUSBPort As System.Windows.Forms.ComboBox
    Public WithEvents picProgress As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lblProgress As System.Windows.Forms.Label
    Public WithEvents tmrComms As System.Windows.Forms.Timer
    Friend WithEvents TabFactory As System.Windows.Forms.TabPage
    Friend WithEvents btnResetLT51 As System.Windows.Forms.Button
    Friend WithEvents btnCalibrateFDR As System.Windows.Forms.Button
    Friend WithEvents btnClearRxCal As System.Windows.Forms.Button
    Friend WithEvents btnCalRxFreqResp As System.Windows.Forms.Button
    Friend WithEvents btnClearTxCal As System.Windows.Forms.Button
    Friend WithEvents btnCalTxFreqResp As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnEepromWrite As System.Windows.Forms.Button
    Friend WithEvents btnEepromRead As System.Windows.Forms.Button
    Friend WithEvents lblMSPIDValue As System.Windows.Forms.Label
    Friend WithEvents lblDSPIDValue As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnProgTemplates As System.Windows.Forms.Button
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents TabConfig As System.Windows.Forms.TabPage
    Friend WithEvents btnSavePDF As System.Windows.Forms.Button
    Friend WithEvents btnBattVoltage As System.Windows.Forms.Button
    Friend WithEvents btnSendCmd As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnCancelCmds As System.Windows.Forms.Button
    Friend WithEvents btnRunCmdFile As System.Windows.Forms.Button
    Friend WithEvents txtCmdFile As System.Windows.Forms.TextBox
    Friend WithEvents btnCmdFile As System.Windows.Forms.Button
    Friend WithEvents picConfigScreen As System.Windows.Forms.PictureBox
    Friend WithEvents btnCopyConfigImg As System.Windows.Forms.Button
    Friend WithEvents btnUpdateLT51 As System.Windows.Forms.Button
    Friend WithEvents TabDownload As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents lblAutoUpdate As System.Windows.Forms.Label
    Friend WithEvents btnAutoUpdate As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents chbProgFreqCalValues As System.Windows.Forms.CheckBox
    Friend WithEvents btnShowCalValues As System.Windows.Forms.Button
    Friend WithEvents btnProgramCalValues As System.Windows.Forms.Button
    Friend WithEvents btnUploadCalValues As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents btnUploadDSP As System.Windows.Forms.Button
    Friend WithEvents optCustom As System.Windows.Forms.RadioButton
    Friend WithEvents optBF533 As System.Windows.Forms.RadioButton
    Friend WithEvents btnProgramDSP As System.Windows.Forms.Button
    Friend WithEvents chbVerifyDSP As System.Windows.Forms.CheckBox
    Friend WithEvents optBF532 As System.Windows.Forms.RadioButton
    Friend WithEvents txtDSPCodeFile As System.Windows.Forms.TextBox
    Friend WithEvents btnSelectDSPCode As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtMicroCodeFile As System.Windows.Forms.TextBox
    Friend WithEvents btnResetMicro As System.Windows.Forms.Button
    Friend WithEvents chbVerifyMicro As System.Windows.Forms.CheckBox
    Friend WithEvents btnProgramMicro As System.Windows.Forms.Button
    Friend WithEvents btnSelectMicroCode As System.Windows.Forms.Button
    Friend WithEvents lblProgramInfo As System.Windows.Forms.Label
    Friend WithEvents TabUpload As System.Windows.Forms.TabPage
    Public WithEvents btnNextPage As System.Windows.Forms.Button
    Public WithEvents btnPrevPage As System.Windows.Forms.Button
    Friend WithEvents dataSavedTests As System.Windows.Forms.DataGridView
    Friend WithEvents optTimerDisplay As System.Windows.Forms.RadioButton
    Friend WithEvents optDateDisplay As System.Windows.Forms.RadioButton
    Friend WithEvents btnZoomOut As System.Windows.Forms.Button
    Friend WithEvents btnZoomIn As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents btnSaveTest As System.Windows.Forms.Button
    Friend WithEvents btnCopyValues As System.Windows.Forms.Button
    Friend WithEvents btnEnd As System.Windows.Forms.Button
    Friend WithEvents btnRight As System.Windows.Forms.Button
    Friend WithEvents btnLeft As System.Windows.Forms.Button
    Friend WithEvents btnHome As System.Windows.Forms.Button
    Friend WithEvents btnCopyImage As System.Windows.Forms.Button
    Friend WithEvents cbxUpload As System.Windows.Forms.ComboBox
    Public WithEvents lstSavedTests As System.Windows.Forms.ListBox
    Friend WithEvents TabCtlOpts As System.Windows.Forms.TabControl
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Public WithEvents lblToolStrip As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenRecorderFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
