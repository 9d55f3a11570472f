<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCalibrationData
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
        Me.btnCalOK = New System.Windows.Forms.Button()
        Me.lblCalSerialNumber = New System.Windows.Forms.Label()
        Me.lblCalDate = New System.Windows.Forms.Label()
        Me.lblCalVersion = New System.Windows.Forms.Label()
        Me.lblCalReceivedCondition = New System.Windows.Forms.Label()
        Me.lblCalAsCompleted = New System.Windows.Forms.Label()
        Me.lblCalInterval = New System.Windows.Forms.Label()
        Me.lblCalCustomerName = New System.Windows.Forms.Label()
        Me.lblCalCustomerAddress = New System.Windows.Forms.Label()
        Me.lblCalResult = New System.Windows.Forms.Label()
        Me.txtCalSerialNo = New System.Windows.Forms.TextBox()
        Me.txtCalDate = New System.Windows.Forms.TextBox()
        Me.txtCalVersion = New System.Windows.Forms.TextBox()
        Me.txtCustomerName = New System.Windows.Forms.TextBox()
        Me.txtCustomerAddress = New System.Windows.Forms.TextBox()
        Me.txtCalResult = New System.Windows.Forms.TextBox()
        Me.txtAsReceived = New System.Windows.Forms.TextBox()
        Me.txtAsCompleted = New System.Windows.Forms.TextBox()
        Me.txtCalInterval = New System.Windows.Forms.TextBox()
        Me.txtEquipmentCalDate = New System.Windows.Forms.TextBox()
        Me.txtEquipmentCalReportNo = New System.Windows.Forms.TextBox()
        Me.lblEquipmentCalDate = New System.Windows.Forms.Label()
        Me.lblEquipmentCalReportNo = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnCalOK
        '
        Me.btnCalOK.Location = New System.Drawing.Point(445, 364)
        Me.btnCalOK.Name = "btnCalOK"
        Me.btnCalOK.Size = New System.Drawing.Size(61, 29)
        Me.btnCalOK.TabIndex = 0
        Me.btnCalOK.Text = "Ok"
        Me.btnCalOK.UseVisualStyleBackColor = True
        '
        'lblCalSerialNumber
        '
        Me.lblCalSerialNumber.AutoSize = True
        Me.lblCalSerialNumber.Location = New System.Drawing.Point(20, 26)
        Me.lblCalSerialNumber.Name = "lblCalSerialNumber"
        Me.lblCalSerialNumber.Size = New System.Drawing.Size(76, 13)
        Me.lblCalSerialNumber.TabIndex = 1
        Me.lblCalSerialNumber.Text = "Serial Number:"
        '
        'lblCalDate
        '
        Me.lblCalDate.AutoSize = True
        Me.lblCalDate.Location = New System.Drawing.Point(20, 51)
        Me.lblCalDate.Name = "lblCalDate"
        Me.lblCalDate.Size = New System.Drawing.Size(85, 13)
        Me.lblCalDate.TabIndex = 2
        Me.lblCalDate.Text = "Calibration Date:"
        '
        'lblCalVersion
        '
        Me.lblCalVersion.AutoSize = True
        Me.lblCalVersion.Location = New System.Drawing.Point(20, 75)
        Me.lblCalVersion.Name = "lblCalVersion"
        Me.lblCalVersion.Size = New System.Drawing.Size(90, 13)
        Me.lblCalVersion.TabIndex = 3
        Me.lblCalVersion.Text = "Firmware Version:"
        '
        'lblCalReceivedCondition
        '
        Me.lblCalReceivedCondition.AutoSize = True
        Me.lblCalReceivedCondition.Location = New System.Drawing.Point(20, 226)
        Me.lblCalReceivedCondition.Name = "lblCalReceivedCondition"
        Me.lblCalReceivedCondition.Size = New System.Drawing.Size(118, 13)
        Me.lblCalReceivedCondition.TabIndex = 4
        Me.lblCalReceivedCondition.Text = "As Received Condition:"
        '
        'lblCalAsCompleted
        '
        Me.lblCalAsCompleted.AutoSize = True
        Me.lblCalAsCompleted.Location = New System.Drawing.Point(20, 253)
        Me.lblCalAsCompleted.Name = "lblCalAsCompleted"
        Me.lblCalAsCompleted.Size = New System.Drawing.Size(122, 13)
        Me.lblCalAsCompleted.TabIndex = 5
        Me.lblCalAsCompleted.Text = "As Completed Condition:"
        '
        'lblCalInterval
        '
        Me.lblCalInterval.AutoSize = True
        Me.lblCalInterval.Location = New System.Drawing.Point(20, 278)
        Me.lblCalInterval.Name = "lblCalInterval"
        Me.lblCalInterval.Size = New System.Drawing.Size(97, 13)
        Me.lblCalInterval.TabIndex = 6
        Me.lblCalInterval.Text = "Calibration Interval:"
        '
        'lblCalCustomerName
        '
        Me.lblCalCustomerName.AutoSize = True
        Me.lblCalCustomerName.Location = New System.Drawing.Point(20, 118)
        Me.lblCalCustomerName.Name = "lblCalCustomerName"
        Me.lblCalCustomerName.Size = New System.Drawing.Size(85, 13)
        Me.lblCalCustomerName.TabIndex = 8
        Me.lblCalCustomerName.Text = "Customer Name:"
        '
        'lblCalCustomerAddress
        '
        Me.lblCalCustomerAddress.AutoSize = True
        Me.lblCalCustomerAddress.Location = New System.Drawing.Point(20, 141)
        Me.lblCalCustomerAddress.Name = "lblCalCustomerAddress"
        Me.lblCalCustomerAddress.Size = New System.Drawing.Size(95, 13)
        Me.lblCalCustomerAddress.TabIndex = 9
        Me.lblCalCustomerAddress.Text = "Customer Address:"
        '
        'lblCalResult
        '
        Me.lblCalResult.AutoSize = True
        Me.lblCalResult.Location = New System.Drawing.Point(20, 184)
        Me.lblCalResult.Name = "lblCalResult"
        Me.lblCalResult.Size = New System.Drawing.Size(128, 13)
        Me.lblCalResult.TabIndex = 10
        Me.lblCalResult.Text = "Overall Calibration Result:"
        '
        'txtCalSerialNo
        '
        Me.txtCalSerialNo.Location = New System.Drawing.Point(221, 23)
        Me.txtCalSerialNo.Name = "txtCalSerialNo"
        Me.txtCalSerialNo.Size = New System.Drawing.Size(285, 20)
        Me.txtCalSerialNo.TabIndex = 11
        '
        'txtCalDate
        '
        Me.txtCalDate.Location = New System.Drawing.Point(221, 48)
        Me.txtCalDate.Name = "txtCalDate"
        Me.txtCalDate.Size = New System.Drawing.Size(285, 20)
        Me.txtCalDate.TabIndex = 12
        '
        'txtCalVersion
        '
        Me.txtCalVersion.Location = New System.Drawing.Point(221, 72)
        Me.txtCalVersion.Name = "txtCalVersion"
        Me.txtCalVersion.Size = New System.Drawing.Size(285, 20)
        Me.txtCalVersion.TabIndex = 13
        '
        'txtCustomerName
        '
        Me.txtCustomerName.Location = New System.Drawing.Point(221, 115)
        Me.txtCustomerName.Name = "txtCustomerName"
        Me.txtCustomerName.Size = New System.Drawing.Size(285, 20)
        Me.txtCustomerName.TabIndex = 14
        '
        'txtCustomerAddress
        '
        Me.txtCustomerAddress.Location = New System.Drawing.Point(221, 138)
        Me.txtCustomerAddress.Name = "txtCustomerAddress"
        Me.txtCustomerAddress.Size = New System.Drawing.Size(285, 20)
        Me.txtCustomerAddress.TabIndex = 15
        '
        'txtCalResult
        '
        Me.txtCalResult.Location = New System.Drawing.Point(221, 177)
        Me.txtCalResult.Name = "txtCalResult"
        Me.txtCalResult.Size = New System.Drawing.Size(285, 20)
        Me.txtCalResult.TabIndex = 16
        Me.txtCalResult.Text = "PASS"
        '
        'txtAsReceived
        '
        Me.txtAsReceived.Location = New System.Drawing.Point(221, 223)
        Me.txtAsReceived.Name = "txtAsReceived"
        Me.txtAsReceived.Size = New System.Drawing.Size(285, 20)
        Me.txtAsReceived.TabIndex = 17
        Me.txtAsReceived.Text = "In Tolerance"
        '
        'txtAsCompleted
        '
        Me.txtAsCompleted.Location = New System.Drawing.Point(221, 250)
        Me.txtAsCompleted.Name = "txtAsCompleted"
        Me.txtAsCompleted.Size = New System.Drawing.Size(285, 20)
        Me.txtAsCompleted.TabIndex = 18
        Me.txtAsCompleted.Text = "As Received, no adjustment performed"
        '
        'txtCalInterval
        '
        Me.txtCalInterval.Location = New System.Drawing.Point(221, 275)
        Me.txtCalInterval.Name = "txtCalInterval"
        Me.txtCalInterval.Size = New System.Drawing.Size(285, 20)
        Me.txtCalInterval.TabIndex = 19
        Me.txtCalInterval.Text = "2 Years"
        '
        'txtEquipmentCalDate
        '
        Me.txtEquipmentCalDate.Location = New System.Drawing.Point(221, 299)
        Me.txtEquipmentCalDate.Name = "txtEquipmentCalDate"
        Me.txtEquipmentCalDate.Size = New System.Drawing.Size(285, 20)
        Me.txtEquipmentCalDate.TabIndex = 0
        Me.txtEquipmentCalDate.Text = "06 November 2024"
        '
        'txtEquipmentCalReportNo
        '
        Me.txtEquipmentCalReportNo.Location = New System.Drawing.Point(221, 325)
        Me.txtEquipmentCalReportNo.Name = "txtEquipmentCalReportNo"
        Me.txtEquipmentCalReportNo.Size = New System.Drawing.Size(285, 20)
        Me.txtEquipmentCalReportNo.TabIndex = 1
        Me.txtEquipmentCalReportNo.Text = "E2411-005803-01"
        '
        'lblEquipmentCalDate
        '
        Me.lblEquipmentCalDate.AutoSize = True
        Me.lblEquipmentCalDate.Location = New System.Drawing.Point(20, 302)
        Me.lblEquipmentCalDate.Name = "lblEquipmentCalDate"
        Me.lblEquipmentCalDate.Size = New System.Drawing.Size(104, 13)
        Me.lblEquipmentCalDate.TabIndex = 20
        Me.lblEquipmentCalDate.Text = "Equipment Cal Date:"
        '
        'lblEquipmentCalReportNo
        '
        Me.lblEquipmentCalReportNo.AutoSize = True
        Me.lblEquipmentCalReportNo.Location = New System.Drawing.Point(20, 328)
        Me.lblEquipmentCalReportNo.Name = "lblEquipmentCalReportNo"
        Me.lblEquipmentCalReportNo.Size = New System.Drawing.Size(130, 13)
        Me.lblEquipmentCalReportNo.TabIndex = 21
        Me.lblEquipmentCalReportNo.Text = "Equipment Cal Report No:"
        '
        'frmCalibrationData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(550, 414)
        Me.Controls.Add(Me.lblEquipmentCalReportNo)
        Me.Controls.Add(Me.lblEquipmentCalDate)
        Me.Controls.Add(Me.txtEquipmentCalDate)
        Me.Controls.Add(Me.txtEquipmentCalReportNo)
        Me.Controls.Add(Me.txtCalInterval)
        Me.Controls.Add(Me.txtAsCompleted)
        Me.Controls.Add(Me.txtAsReceived)
        Me.Controls.Add(Me.txtCalResult)
        Me.Controls.Add(Me.txtCustomerAddress)
        Me.Controls.Add(Me.txtCustomerName)
        Me.Controls.Add(Me.txtCalVersion)
        Me.Controls.Add(Me.txtCalDate)
        Me.Controls.Add(Me.txtCalSerialNo)
        Me.Controls.Add(Me.lblCalResult)
        Me.Controls.Add(Me.lblCalCustomerAddress)
        Me.Controls.Add(Me.lblCalCustomerName)
        Me.Controls.Add(Me.lblCalInterval)
        Me.Controls.Add(Me.lblCalAsCompleted)
        Me.Controls.Add(Me.lblCalReceivedCondition)
        Me.Controls.Add(Me.lblCalVersion)
        Me.Controls.Add(Me.lblCalDate)
        Me.Controls.Add(Me.lblCalSerialNumber)
        Me.Controls.Add(Me.btnCalOK)
        Me.Name = "frmCalibrationData"
        Me.Text = "Calibration Data"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCalOK As System.Windows.Forms.Button
    Friend WithEvents lblCalSerialNumber As System.Windows.Forms.Label
    Friend WithEvents lblCalDate As System.Windows.Forms.Label
    Friend WithEvents lblCalVersion As System.Windows.Forms.Label
    Friend WithEvents lblCalReceivedCondition As System.Windows.Forms.Label
    Friend WithEvents lblCalAsCompleted As System.Windows.Forms.Label
    Friend WithEvents lblCalInterval As System.Windows.Forms.Label
    Friend WithEvents lblCalCustomerName As System.Windows.Forms.Label
    Friend WithEvents lblCalCustomerAddress As System.Windows.Forms.Label
    Friend WithEvents lblCalResult As System.Windows.Forms.Label
    Friend WithEvents txtCalSerialNo As System.Windows.Forms.TextBox
    Friend WithEvents txtCalDate As System.Windows.Forms.TextBox
    Friend WithEvents txtCalVersion As System.Windows.Forms.TextBox
    Friend WithEvents txtCustomerName As System.Windows.Forms.TextBox
    Friend WithEvents txtCustomerAddress As System.Windows.Forms.TextBox
    Friend WithEvents txtCalResult As System.Windows.Forms.TextBox
    Friend WithEvents txtAsReceived As System.Windows.Forms.TextBox
    Friend WithEvents txtAsCompleted As System.Windows.Forms.TextBox
    Friend WithEvents txtCalInterval As System.Windows.Forms.TextBox
    Friend WithEvents txtEquipmentCalDate As System.Windows.Forms.TextBox
    Friend WithEvents txtEquipmentCalReportNo As System.Windows.Forms.TextBox
    Friend WithEvents lblEquipmentCalDate As System.Windows.Forms.Label
    Friend WithEvents lblEquipmentCalReportNo As System.Windows.Forms.Label
End Class
