<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUserOptions
    Inherits FenbeNix.Net.frmMasterDialog

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUserOptions))
        Me.gbPersonal = New System.Windows.Forms.GroupBox()
        Me.cboSubLocation = New System.Windows.Forms.ComboBox()
        Me.chkShowACinAccountCombos = New System.Windows.Forms.CheckBox()
        Me.lblLocFrom = New System.Windows.Forms.Label()
        Me.chkAutoConnect = New System.Windows.Forms.CheckBox()
        Me.cboLocation = New System.Windows.Forms.ComboBox()
        Me.chkExistingUser = New System.Windows.Forms.CheckBox()
        Me.lblMainLoc = New System.Windows.Forms.Label()
        Me.nudPreferredFontSize = New System.Windows.Forms.NumericUpDown()
        Me.PreferredFontSize = New System.Windows.Forms.Label()
        Me.cboPreferredFont = New System.Windows.Forms.ComboBox()
        Me.lblPreferredFont = New System.Windows.Forms.Label()
        Me.chkShowAudit = New System.Windows.Forms.CheckBox()
        Me.txtTimeout = New System.Windows.Forms.TextBox()
        Me.lblTimeout = New System.Windows.Forms.Label()
        Me.txtMyRequisitionerName = New System.Windows.Forms.TextBox()
        Me.lblMyTraderName = New System.Windows.Forms.Label()
        Me.txtMyEmail = New System.Windows.Forms.TextBox()
        Me.lblMyEmail = New System.Windows.Forms.Label()
        Me.gbFiles = New System.Windows.Forms.GroupBox()
        Me.btnTemplatesFolder = New System.Windows.Forms.Button()
        Me.lblTemplatesFolder = New System.Windows.Forms.Label()
        Me.txtTemplatesFolder = New System.Windows.Forms.TextBox()
        Me.btnReportOutputFolder = New System.Windows.Forms.Button()
        Me.txtReportOutputFolder = New System.Windows.Forms.TextBox()
        Me.btnRequisitionOutputFolder = New System.Windows.Forms.Button()
        Me.lblReportOutputFolder = New System.Windows.Forms.Label()
        Me.btnPrintOutputFolder = New System.Windows.Forms.Button()
        Me.txtRequisitionOutputFolder = New System.Windows.Forms.TextBox()
        Me.lblPrintOutputFolder = New System.Windows.Forms.Label()
        Me.lblRequisitionOutputFolder = New System.Windows.Forms.Label()
        Me.txtPrintOutputFolder = New System.Windows.Forms.TextBox()
        Me.gbRequisitions = New System.Windows.Forms.GroupBox()
        Me.txtLastPersonalRequisitionRef = New System.Windows.Forms.TextBox()
        Me.lblLastPersonalRequisitionRef = New System.Windows.Forms.Label()
        Me.gbExcel = New System.Windows.Forms.GroupBox()
        Me.txtDefaultZoomLand = New System.Windows.Forms.TextBox()
        Me.lblDefaultZoomLand = New System.Windows.Forms.Label()
        Me.txtDefaultZoomPort = New System.Windows.Forms.TextBox()
        Me.lblDefaultZoomPort = New System.Windows.Forms.Label()
        Me.chkAlwaysUseNewWorkbook = New System.Windows.Forms.CheckBox()
        Me.gbPersonal.SuspendLayout()
        CType(Me.nudPreferredFontSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbFiles.SuspendLayout()
        Me.gbRequisitions.SuspendLayout()
        Me.gbExcel.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbPersonal
        '
        Me.gbPersonal.Controls.Add(Me.cboSubLocation)
        Me.gbPersonal.Controls.Add(Me.chkShowACinAccountCombos)
        Me.gbPersonal.Controls.Add(Me.lblLocFrom)
        Me.gbPersonal.Controls.Add(Me.chkAutoConnect)
        Me.gbPersonal.Controls.Add(Me.cboLocation)
        Me.gbPersonal.Controls.Add(Me.chkExistingUser)
        Me.gbPersonal.Controls.Add(Me.lblMainLoc)
        Me.gbPersonal.Controls.Add(Me.nudPreferredFontSize)
        Me.gbPersonal.Controls.Add(Me.PreferredFontSize)
        Me.gbPersonal.Controls.Add(Me.cboPreferredFont)
        Me.gbPersonal.Controls.Add(Me.lblPreferredFont)
        Me.gbPersonal.Controls.Add(Me.chkShowAudit)
        Me.gbPersonal.Controls.Add(Me.txtTimeout)
        Me.gbPersonal.Controls.Add(Me.lblTimeout)
        Me.gbPersonal.Controls.Add(Me.txtMyRequisitionerName)
        Me.gbPersonal.Controls.Add(Me.lblMyTraderName)
        Me.gbPersonal.Controls.Add(Me.txtMyEmail)
        Me.gbPersonal.Controls.Add(Me.lblMyEmail)
        Me.gbPersonal.Location = New System.Drawing.Point(12, 50)
        Me.gbPersonal.Name = "gbPersonal"
        Me.gbPersonal.Size = New System.Drawing.Size(510, 238)
        Me.gbPersonal.TabIndex = 0
        Me.gbPersonal.TabStop = False
        Me.gbPersonal.Text = "Personal options"
        '
        'cboSubLocation
        '
        Me.cboSubLocation.BackColor = System.Drawing.Color.LightYellow
        Me.cboSubLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSubLocation.FormattingEnabled = True
        Me.cboSubLocation.Location = New System.Drawing.Point(15, 200)
        Me.cboSubLocation.Name = "cboSubLocation"
        Me.cboSubLocation.Size = New System.Drawing.Size(298, 21)
        Me.cboSubLocation.TabIndex = 10
        '
        'chkShowACinAccountCombos
        '
        Me.chkShowACinAccountCombos.AutoSize = True
        Me.chkShowACinAccountCombos.Location = New System.Drawing.Point(15, 118)
        Me.chkShowACinAccountCombos.Name = "chkShowACinAccountCombos"
        Me.chkShowACinAccountCombos.Size = New System.Drawing.Size(348, 17)
        Me.chkShowACinAccountCombos.TabIndex = 8
        Me.chkShowACinAccountCombos.Text = "Show A/C no in account dropdowns (applied next time you connect)"
        Me.chkShowACinAccountCombos.UseVisualStyleBackColor = True
        '
        'lblLocFrom
        '
        Me.lblLocFrom.AutoSize = True
        Me.lblLocFrom.Location = New System.Drawing.Point(12, 183)
        Me.lblLocFrom.Name = "lblLocFrom"
        Me.lblLocFrom.Size = New System.Drawing.Size(177, 13)
        Me.lblLocFrom.TabIndex = 32
        Me.lblLocFrom.Text = "Set your preferred stock sublocation"
        '
        'chkAutoConnect
        '
        Me.chkAutoConnect.AutoSize = True
        Me.chkAutoConnect.Location = New System.Drawing.Point(134, 68)
        Me.chkAutoConnect.Name = "chkAutoConnect"
        Me.chkAutoConnect.Size = New System.Drawing.Size(90, 17)
        Me.chkAutoConnect.TabIndex = 4
        Me.chkAutoConnect.Text = "Auto-connect"
        Me.chkAutoConnect.UseVisualStyleBackColor = True
        '
        'cboLocation
        '
        Me.cboLocation.BackColor = System.Drawing.Color.LightYellow
        Me.cboLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLocation.FormattingEnabled = True
        Me.cboLocation.Location = New System.Drawing.Point(15, 158)
        Me.cboLocation.Name = "cboLocation"
        Me.cboLocation.Size = New System.Drawing.Size(298, 21)
        Me.cboLocation.TabIndex = 9
        '
        'chkExistingUser
        '
        Me.chkExistingUser.AutoSize = True
        Me.chkExistingUser.Location = New System.Drawing.Point(15, 68)
        Me.chkExistingUser.Name = "chkExistingUser"
        Me.chkExistingUser.Size = New System.Drawing.Size(85, 17)
        Me.chkExistingUser.TabIndex = 3
        Me.chkExistingUser.Text = "Existing user"
        Me.chkExistingUser.UseVisualStyleBackColor = True
        '
        'lblMainLoc
        '
        Me.lblMainLoc.AutoSize = True
        Me.lblMainLoc.Location = New System.Drawing.Point(12, 141)
        Me.lblMainLoc.Name = "lblMainLoc"
        Me.lblMainLoc.Size = New System.Drawing.Size(160, 13)
        Me.lblMainLoc.TabIndex = 30
        Me.lblMainLoc.Text = "Set your preferred stock location"
        '
        'nudPreferredFontSize
        '
        Me.nudPreferredFontSize.Location = New System.Drawing.Point(288, 92)
        Me.nudPreferredFontSize.Maximum = New Decimal(New Integer() {11, 0, 0, 0})
        Me.nudPreferredFontSize.Minimum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.nudPreferredFontSize.Name = "nudPreferredFontSize"
        Me.nudPreferredFontSize.Size = New System.Drawing.Size(44, 20)
        Me.nudPreferredFontSize.TabIndex = 7
        Me.nudPreferredFontSize.Value = New Decimal(New Integer() {8, 0, 0, 0})
        '
        'PreferredFontSize
        '
        Me.PreferredFontSize.AutoSize = True
        Me.PreferredFontSize.Location = New System.Drawing.Point(229, 94)
        Me.PreferredFontSize.Name = "PreferredFontSize"
        Me.PreferredFontSize.Size = New System.Drawing.Size(51, 13)
        Me.PreferredFontSize.TabIndex = 125
        Me.PreferredFontSize.Text = "Font Size"
        '
        'cboPreferredFont
        '
        Me.cboPreferredFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPreferredFont.FormattingEnabled = True
        Me.cboPreferredFont.Location = New System.Drawing.Point(92, 91)
        Me.cboPreferredFont.Name = "cboPreferredFont"
        Me.cboPreferredFont.Size = New System.Drawing.Size(121, 21)
        Me.cboPreferredFont.TabIndex = 6
        '
        'lblPreferredFont
        '
        Me.lblPreferredFont.AutoSize = True
        Me.lblPreferredFont.Location = New System.Drawing.Point(12, 94)
        Me.lblPreferredFont.Name = "lblPreferredFont"
        Me.lblPreferredFont.Size = New System.Drawing.Size(74, 13)
        Me.lblPreferredFont.TabIndex = 124
        Me.lblPreferredFont.Text = "Standard Font"
        '
        'chkShowAudit
        '
        Me.chkShowAudit.AutoSize = True
        Me.chkShowAudit.Location = New System.Drawing.Point(267, 68)
        Me.chkShowAudit.Name = "chkShowAudit"
        Me.chkShowAudit.Size = New System.Drawing.Size(80, 17)
        Me.chkShowAudit.TabIndex = 5
        Me.chkShowAudit.Text = "Show Audit"
        Me.chkShowAudit.UseVisualStyleBackColor = True
        '
        'txtTimeout
        '
        Me.txtTimeout.Location = New System.Drawing.Point(368, 42)
        Me.txtTimeout.MaxLength = 50
        Me.txtTimeout.Name = "txtTimeout"
        Me.txtTimeout.Size = New System.Drawing.Size(55, 20)
        Me.txtTimeout.TabIndex = 2
        '
        'lblTimeout
        '
        Me.lblTimeout.AutoSize = True
        Me.lblTimeout.Location = New System.Drawing.Point(264, 45)
        Me.lblTimeout.Name = "lblTimeout"
        Me.lblTimeout.Size = New System.Drawing.Size(98, 13)
        Me.lblTimeout.TabIndex = 11
        Me.lblTimeout.Text = "Connection timeout"
        '
        'txtMyRequisitionerName
        '
        Me.txtMyRequisitionerName.Location = New System.Drawing.Point(134, 42)
        Me.txtMyRequisitionerName.MaxLength = 50
        Me.txtMyRequisitionerName.Name = "txtMyRequisitionerName"
        Me.txtMyRequisitionerName.Size = New System.Drawing.Size(123, 20)
        Me.txtMyRequisitionerName.TabIndex = 1
        '
        'lblMyTraderName
        '
        Me.lblMyTraderName.AutoSize = True
        Me.lblMyTraderName.Location = New System.Drawing.Point(12, 45)
        Me.lblMyTraderName.Name = "lblMyTraderName"
        Me.lblMyTraderName.Size = New System.Drawing.Size(116, 13)
        Me.lblMyTraderName.TabIndex = 8
        Me.lblMyTraderName.Text = "My Requisitioner Name"
        '
        'txtMyEmail
        '
        Me.txtMyEmail.Location = New System.Drawing.Point(134, 17)
        Me.txtMyEmail.Name = "txtMyEmail"
        Me.txtMyEmail.Size = New System.Drawing.Size(348, 20)
        Me.txtMyEmail.TabIndex = 0
        '
        'lblMyEmail
        '
        Me.lblMyEmail.AutoSize = True
        Me.lblMyEmail.Location = New System.Drawing.Point(12, 20)
        Me.lblMyEmail.Name = "lblMyEmail"
        Me.lblMyEmail.Size = New System.Drawing.Size(82, 13)
        Me.lblMyEmail.TabIndex = 0
        Me.lblMyEmail.Text = "Send from email"
        '
        'gbFiles
        '
        Me.gbFiles.Controls.Add(Me.btnTemplatesFolder)
        Me.gbFiles.Controls.Add(Me.lblTemplatesFolder)
        Me.gbFiles.Controls.Add(Me.txtTemplatesFolder)
        Me.gbFiles.Controls.Add(Me.btnReportOutputFolder)
        Me.gbFiles.Controls.Add(Me.txtReportOutputFolder)
        Me.gbFiles.Controls.Add(Me.btnRequisitionOutputFolder)
        Me.gbFiles.Controls.Add(Me.lblReportOutputFolder)
        Me.gbFiles.Controls.Add(Me.btnPrintOutputFolder)
        Me.gbFiles.Controls.Add(Me.txtRequisitionOutputFolder)
        Me.gbFiles.Controls.Add(Me.lblPrintOutputFolder)
        Me.gbFiles.Controls.Add(Me.lblRequisitionOutputFolder)
        Me.gbFiles.Controls.Add(Me.txtPrintOutputFolder)
        Me.gbFiles.Location = New System.Drawing.Point(10, 294)
        Me.gbFiles.Name = "gbFiles"
        Me.gbFiles.Size = New System.Drawing.Size(510, 200)
        Me.gbFiles.TabIndex = 1
        Me.gbFiles.TabStop = False
        Me.gbFiles.Text = "File locations"
        '
        'btnTemplatesFolder
        '
        Me.btnTemplatesFolder.Location = New System.Drawing.Point(459, 37)
        Me.btnTemplatesFolder.Name = "btnTemplatesFolder"
        Me.btnTemplatesFolder.Size = New System.Drawing.Size(39, 23)
        Me.btnTemplatesFolder.TabIndex = 1
        Me.btnTemplatesFolder.Text = "..."
        Me.btnTemplatesFolder.UseVisualStyleBackColor = True
        '
        'lblTemplatesFolder
        '
        Me.lblTemplatesFolder.AutoSize = True
        Me.lblTemplatesFolder.Location = New System.Drawing.Point(12, 20)
        Me.lblTemplatesFolder.Name = "lblTemplatesFolder"
        Me.lblTemplatesFolder.Size = New System.Drawing.Size(85, 13)
        Me.lblTemplatesFolder.TabIndex = 34
        Me.lblTemplatesFolder.Text = "Templates folder"
        '
        'txtTemplatesFolder
        '
        Me.txtTemplatesFolder.Location = New System.Drawing.Point(15, 37)
        Me.txtTemplatesFolder.Name = "txtTemplatesFolder"
        Me.txtTemplatesFolder.Size = New System.Drawing.Size(438, 20)
        Me.txtTemplatesFolder.TabIndex = 0
        '
        'btnReportOutputFolder
        '
        Me.btnReportOutputFolder.Location = New System.Drawing.Point(459, 164)
        Me.btnReportOutputFolder.Name = "btnReportOutputFolder"
        Me.btnReportOutputFolder.Size = New System.Drawing.Size(39, 23)
        Me.btnReportOutputFolder.TabIndex = 7
        Me.btnReportOutputFolder.Text = "..."
        Me.btnReportOutputFolder.UseVisualStyleBackColor = True
        '
        'txtReportOutputFolder
        '
        Me.txtReportOutputFolder.Location = New System.Drawing.Point(15, 164)
        Me.txtReportOutputFolder.Name = "txtReportOutputFolder"
        Me.txtReportOutputFolder.Size = New System.Drawing.Size(438, 20)
        Me.txtReportOutputFolder.TabIndex = 6
        '
        'btnRequisitionOutputFolder
        '
        Me.btnRequisitionOutputFolder.Location = New System.Drawing.Point(459, 121)
        Me.btnRequisitionOutputFolder.Name = "btnRequisitionOutputFolder"
        Me.btnRequisitionOutputFolder.Size = New System.Drawing.Size(39, 23)
        Me.btnRequisitionOutputFolder.TabIndex = 5
        Me.btnRequisitionOutputFolder.Text = "..."
        Me.btnRequisitionOutputFolder.UseVisualStyleBackColor = True
        '
        'lblReportOutputFolder
        '
        Me.lblReportOutputFolder.AutoSize = True
        Me.lblReportOutputFolder.Location = New System.Drawing.Point(12, 147)
        Me.lblReportOutputFolder.Name = "lblReportOutputFolder"
        Me.lblReportOutputFolder.Size = New System.Drawing.Size(101, 13)
        Me.lblReportOutputFolder.TabIndex = 29
        Me.lblReportOutputFolder.Text = "Report output folder"
        '
        'btnPrintOutputFolder
        '
        Me.btnPrintOutputFolder.Location = New System.Drawing.Point(459, 78)
        Me.btnPrintOutputFolder.Name = "btnPrintOutputFolder"
        Me.btnPrintOutputFolder.Size = New System.Drawing.Size(39, 23)
        Me.btnPrintOutputFolder.TabIndex = 3
        Me.btnPrintOutputFolder.Text = "..."
        Me.btnPrintOutputFolder.UseVisualStyleBackColor = True
        '
        'txtRequisitionOutputFolder
        '
        Me.txtRequisitionOutputFolder.Location = New System.Drawing.Point(15, 121)
        Me.txtRequisitionOutputFolder.Name = "txtRequisitionOutputFolder"
        Me.txtRequisitionOutputFolder.Size = New System.Drawing.Size(438, 20)
        Me.txtRequisitionOutputFolder.TabIndex = 4
        '
        'lblPrintOutputFolder
        '
        Me.lblPrintOutputFolder.AutoSize = True
        Me.lblPrintOutputFolder.Location = New System.Drawing.Point(12, 60)
        Me.lblPrintOutputFolder.Name = "lblPrintOutputFolder"
        Me.lblPrintOutputFolder.Size = New System.Drawing.Size(90, 13)
        Me.lblPrintOutputFolder.TabIndex = 31
        Me.lblPrintOutputFolder.Text = "Print output folder"
        '
        'lblRequisitionOutputFolder
        '
        Me.lblRequisitionOutputFolder.AutoSize = True
        Me.lblRequisitionOutputFolder.Location = New System.Drawing.Point(12, 104)
        Me.lblRequisitionOutputFolder.Name = "lblRequisitionOutputFolder"
        Me.lblRequisitionOutputFolder.Size = New System.Drawing.Size(121, 13)
        Me.lblRequisitionOutputFolder.TabIndex = 30
        Me.lblRequisitionOutputFolder.Text = "Requisition output folder"
        '
        'txtPrintOutputFolder
        '
        Me.txtPrintOutputFolder.Location = New System.Drawing.Point(15, 78)
        Me.txtPrintOutputFolder.Name = "txtPrintOutputFolder"
        Me.txtPrintOutputFolder.Size = New System.Drawing.Size(438, 20)
        Me.txtPrintOutputFolder.TabIndex = 2
        '
        'gbRequisitions
        '
        Me.gbRequisitions.Controls.Add(Me.txtLastPersonalRequisitionRef)
        Me.gbRequisitions.Controls.Add(Me.lblLastPersonalRequisitionRef)
        Me.gbRequisitions.Location = New System.Drawing.Point(10, 500)
        Me.gbRequisitions.Name = "gbRequisitions"
        Me.gbRequisitions.Size = New System.Drawing.Size(510, 55)
        Me.gbRequisitions.TabIndex = 2
        Me.gbRequisitions.TabStop = False
        Me.gbRequisitions.Text = "Requisition defaults"
        '
        'txtLastPersonalRequisitionRef
        '
        Me.txtLastPersonalRequisitionRef.Location = New System.Drawing.Point(103, 19)
        Me.txtLastPersonalRequisitionRef.Name = "txtLastPersonalRequisitionRef"
        Me.txtLastPersonalRequisitionRef.Size = New System.Drawing.Size(62, 20)
        Me.txtLastPersonalRequisitionRef.TabIndex = 10
        Me.txtLastPersonalRequisitionRef.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblLastPersonalRequisitionRef
        '
        Me.lblLastPersonalRequisitionRef.AutoSize = True
        Me.lblLastPersonalRequisitionRef.Location = New System.Drawing.Point(9, 22)
        Me.lblLastPersonalRequisitionRef.Name = "lblLastPersonalRequisitionRef"
        Me.lblLastPersonalRequisitionRef.Size = New System.Drawing.Size(85, 13)
        Me.lblLastPersonalRequisitionRef.TabIndex = 10
        Me.lblLastPersonalRequisitionRef.Text = "Last personal ref"
        '
        'gbExcel
        '
        Me.gbExcel.Controls.Add(Me.txtDefaultZoomLand)
        Me.gbExcel.Controls.Add(Me.lblDefaultZoomLand)
        Me.gbExcel.Controls.Add(Me.txtDefaultZoomPort)
        Me.gbExcel.Controls.Add(Me.lblDefaultZoomPort)
        Me.gbExcel.Controls.Add(Me.chkAlwaysUseNewWorkbook)
        Me.gbExcel.Location = New System.Drawing.Point(10, 561)
        Me.gbExcel.Name = "gbExcel"
        Me.gbExcel.Size = New System.Drawing.Size(510, 80)
        Me.gbExcel.TabIndex = 3
        Me.gbExcel.TabStop = False
        Me.gbExcel.Text = "Excel options"
        '
        'txtDefaultZoomLand
        '
        Me.txtDefaultZoomLand.Location = New System.Drawing.Point(291, 46)
        Me.txtDefaultZoomLand.Name = "txtDefaultZoomLand"
        Me.txtDefaultZoomLand.Size = New System.Drawing.Size(70, 20)
        Me.txtDefaultZoomLand.TabIndex = 13
        Me.txtDefaultZoomLand.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblDefaultZoomLand
        '
        Me.lblDefaultZoomLand.AutoSize = True
        Me.lblDefaultZoomLand.Location = New System.Drawing.Point(159, 49)
        Me.lblDefaultZoomLand.Name = "lblDefaultZoomLand"
        Me.lblDefaultZoomLand.Size = New System.Drawing.Size(127, 13)
        Me.lblDefaultZoomLand.TabIndex = 14
        Me.lblDefaultZoomLand.Text = "Default zoom (landscape)"
        '
        'txtDefaultZoomPort
        '
        Me.txtDefaultZoomPort.Location = New System.Drawing.Point(291, 18)
        Me.txtDefaultZoomPort.Name = "txtDefaultZoomPort"
        Me.txtDefaultZoomPort.Size = New System.Drawing.Size(70, 20)
        Me.txtDefaultZoomPort.TabIndex = 11
        Me.txtDefaultZoomPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblDefaultZoomPort
        '
        Me.lblDefaultZoomPort.AutoSize = True
        Me.lblDefaultZoomPort.Location = New System.Drawing.Point(176, 21)
        Me.lblDefaultZoomPort.Name = "lblDefaultZoomPort"
        Me.lblDefaultZoomPort.Size = New System.Drawing.Size(110, 13)
        Me.lblDefaultZoomPort.TabIndex = 12
        Me.lblDefaultZoomPort.Text = "Default zoom (portrait)"
        '
        'chkAlwaysUseNewWorkbook
        '
        Me.chkAlwaysUseNewWorkbook.AutoSize = True
        Me.chkAlwaysUseNewWorkbook.Location = New System.Drawing.Point(15, 20)
        Me.chkAlwaysUseNewWorkbook.Name = "chkAlwaysUseNewWorkbook"
        Me.chkAlwaysUseNewWorkbook.Size = New System.Drawing.Size(152, 17)
        Me.chkAlwaysUseNewWorkbook.TabIndex = 0
        Me.chkAlwaysUseNewWorkbook.Text = "Always use new workbook"
        Me.chkAlwaysUseNewWorkbook.UseVisualStyleBackColor = True
        '
        'frmUserOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(534, 696)
        Me.Controls.Add(Me.gbExcel)
        Me.Controls.Add(Me.gbRequisitions)
        Me.Controls.Add(Me.gbFiles)
        Me.Controls.Add(Me.gbPersonal)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmUserOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = ""
        Me.Controls.SetChildIndex(Me.gbPersonal, 0)
        Me.Controls.SetChildIndex(Me.gbFiles, 0)
        Me.Controls.SetChildIndex(Me.gbRequisitions, 0)
        Me.Controls.SetChildIndex(Me.gbExcel, 0)
        Me.gbPersonal.ResumeLayout(False)
        Me.gbPersonal.PerformLayout()
        CType(Me.nudPreferredFontSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbFiles.ResumeLayout(False)
        Me.gbFiles.PerformLayout()
        Me.gbRequisitions.ResumeLayout(False)
        Me.gbRequisitions.PerformLayout()
        Me.gbExcel.ResumeLayout(False)
        Me.gbExcel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gbPersonal As System.Windows.Forms.GroupBox
    Friend WithEvents txtMyEmail As System.Windows.Forms.TextBox
    Friend WithEvents lblMyEmail As System.Windows.Forms.Label
    Friend WithEvents gbFiles As System.Windows.Forms.GroupBox
    Friend WithEvents gbRequisitions As System.Windows.Forms.GroupBox
    Friend WithEvents txtLastPersonalRequisitionRef As System.Windows.Forms.TextBox
    Friend WithEvents lblLastPersonalRequisitionRef As System.Windows.Forms.Label
    Friend WithEvents gbExcel As System.Windows.Forms.GroupBox
    Friend WithEvents txtDefaultZoomLand As System.Windows.Forms.TextBox
    Friend WithEvents lblDefaultZoomLand As System.Windows.Forms.Label
    Friend WithEvents txtDefaultZoomPort As System.Windows.Forms.TextBox
    Friend WithEvents lblDefaultZoomPort As System.Windows.Forms.Label
    Friend WithEvents chkAlwaysUseNewWorkbook As System.Windows.Forms.CheckBox
    Friend WithEvents txtMyRequisitionerName As System.Windows.Forms.TextBox
    Friend WithEvents lblMyTraderName As System.Windows.Forms.Label
    Friend WithEvents txtTimeout As System.Windows.Forms.TextBox
    Friend WithEvents lblTimeout As System.Windows.Forms.Label
    Friend WithEvents chkShowAudit As System.Windows.Forms.CheckBox
    Friend WithEvents btnReportOutputFolder As System.Windows.Forms.Button
    Friend WithEvents txtReportOutputFolder As System.Windows.Forms.TextBox
    Friend WithEvents btnRequisitionOutputFolder As System.Windows.Forms.Button
    Friend WithEvents lblReportOutputFolder As System.Windows.Forms.Label
    Friend WithEvents btnPrintOutputFolder As System.Windows.Forms.Button
    Friend WithEvents txtRequisitionOutputFolder As System.Windows.Forms.TextBox
    Friend WithEvents lblPrintOutputFolder As System.Windows.Forms.Label
    Friend WithEvents lblRequisitionOutputFolder As System.Windows.Forms.Label
    Friend WithEvents txtPrintOutputFolder As System.Windows.Forms.TextBox
    Friend WithEvents nudPreferredFontSize As NumericUpDown
    Friend WithEvents PreferredFontSize As Label
    Friend WithEvents cboPreferredFont As ComboBox
    Friend WithEvents lblPreferredFont As Label
    Friend WithEvents btnTemplatesFolder As Button
    Friend WithEvents lblTemplatesFolder As Label
    Friend WithEvents txtTemplatesFolder As TextBox
    Friend WithEvents chkAutoConnect As CheckBox
    Friend WithEvents chkExistingUser As CheckBox
    Friend WithEvents chkShowACinAccountCombos As CheckBox
    Friend WithEvents cboSubLocation As ComboBox
    Friend WithEvents lblLocFrom As Label
    Friend WithEvents cboLocation As ComboBox
    Friend WithEvents lblMainLoc As Label
End Class
