Partial Class frmWizard
    Inherits FenbeNix.Net.frmMasterWizardForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWizard))
        Me.gbWizInfo = New System.Windows.Forms.GroupBox()
        Me.cmdGetAttachment = New System.Windows.Forms.Button()
        Me.chkStraightToItems = New System.Windows.Forms.CheckBox()
        Me.chkQuickStart = New System.Windows.Forms.CheckBox()
        Me.txtRequisitioner = New System.Windows.Forms.TextBox()
        Me.lblFullName = New System.Windows.Forms.Label()
        Me.gbWizType = New System.Windows.Forms.GroupBox()
        Me.lblTask = New System.Windows.Forms.Label()
        Me.lblTransfer = New System.Windows.Forms.Label()
        Me.rbTransfer = New System.Windows.Forms.RadioButton()
        Me.rbUnpriced = New System.Windows.Forms.RadioButton()
        Me.rbPriced = New System.Windows.Forms.RadioButton()
        Me.chkTask = New System.Windows.Forms.CheckBox()
        Me.lblNext1 = New System.Windows.Forms.Label()
        Me.gbWizEssentials = New System.Windows.Forms.GroupBox()
        Me.cboLocTo = New System.Windows.Forms.ComboBox()
        Me.lblLocTo = New System.Windows.Forms.Label()
        Me.lblNext2 = New System.Windows.Forms.Label()
        Me.chkShowReferences = New System.Windows.Forms.CheckBox()
        Me.cboLocFrom = New System.Windows.Forms.ComboBox()
        Me.lblLocFrom = New System.Windows.Forms.Label()
        Me.cboMainLoc = New System.Windows.Forms.ComboBox()
        Me.lblDepts = New System.Windows.Forms.Label()
        Me.cboDepts = New System.Windows.Forms.ComboBox()
        Me.lblMainLoc = New System.Windows.Forms.Label()
        Me.cboTemplates = New System.Windows.Forms.ComboBox()
        Me.lblTemplates = New System.Windows.Forms.Label()
        Me.cboLedgers = New System.Windows.Forms.ComboBox()
        Me.lblLedgers = New System.Windows.Forms.Label()
        Me.rbPrototypes = New System.Windows.Forms.RadioButton()
        Me.rbTemplates = New System.Windows.Forms.RadioButton()
        Me.gbWizComments = New System.Windows.Forms.GroupBox()
        Me.txtReference = New System.Windows.Forms.TextBox()
        Me.cmdOLEheader = New System.Windows.Forms.Button()
        Me.lblOLEHeader = New System.Windows.Forms.Label()
        Me.lblNext3 = New System.Windows.Forms.Label()
        Me.cboRef3 = New System.Windows.Forms.ComboBox()
        Me.cboRef4 = New System.Windows.Forms.ComboBox()
        Me.cboRef5 = New System.Windows.Forms.ComboBox()
        Me.cboRef6 = New System.Windows.Forms.ComboBox()
        Me.cboRef2 = New System.Windows.Forms.ComboBox()
        Me.cboRef1 = New System.Windows.Forms.ComboBox()
        Me.txtRef6 = New System.Windows.Forms.TextBox()
        Me.lblRef6 = New System.Windows.Forms.Label()
        Me.chkRem6 = New System.Windows.Forms.CheckBox()
        Me.txtRef3 = New System.Windows.Forms.TextBox()
        Me.lblRef3 = New System.Windows.Forms.Label()
        Me.chkRem3 = New System.Windows.Forms.CheckBox()
        Me.txtRef5 = New System.Windows.Forms.TextBox()
        Me.lblRef5 = New System.Windows.Forms.Label()
        Me.chkRem5 = New System.Windows.Forms.CheckBox()
        Me.txtRef2 = New System.Windows.Forms.TextBox()
        Me.lblRef2 = New System.Windows.Forms.Label()
        Me.chkRem2 = New System.Windows.Forms.CheckBox()
        Me.txtRef4 = New System.Windows.Forms.TextBox()
        Me.lblRef4 = New System.Windows.Forms.Label()
        Me.chkRem4 = New System.Windows.Forms.CheckBox()
        Me.txtRef1 = New System.Windows.Forms.TextBox()
        Me.lblRef1 = New System.Windows.Forms.Label()
        Me.chkRem1 = New System.Windows.Forms.CheckBox()
        Me.chkRemComm = New System.Windows.Forms.CheckBox()
        Me.txtComments = New System.Windows.Forms.TextBox()
        Me.lblReference = New System.Windows.Forms.Label()
        Me.lblComments = New System.Windows.Forms.Label()
        Me.gbWizSupplier = New System.Windows.Forms.GroupBox()
        Me.dtpDocDelDate = New System.Windows.Forms.DateTimePicker()
        Me.lblNext4 = New System.Windows.Forms.Label()
        Me.cboItemGroups = New System.Windows.Forms.ComboBox()
        Me.lblDocDelDate = New System.Windows.Forms.Label()
        Me.lblItemGroups = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.cboInvAdd = New System.Windows.Forms.ComboBox()
        Me.lblInvAdd = New System.Windows.Forms.Label()
        Me.cboDelAdd = New System.Windows.Forms.ComboBox()
        Me.gbWizSupplierSub = New System.Windows.Forms.GroupBox()
        Me.lstSupplier = New System.Windows.Forms.ListBox()
        Me.txtFindAC = New System.Windows.Forms.TextBox()
        Me.rbFindName = New System.Windows.Forms.RadioButton()
        Me.rbFindCode = New System.Windows.Forms.RadioButton()
        Me.chkEnterAddress = New System.Windows.Forms.CheckBox()
        Me.chkDefSupp = New System.Windows.Forms.CheckBox()
        Me.cboItemStatus = New System.Windows.Forms.ComboBox()
        Me.chkSuppItems = New System.Windows.Forms.CheckBox()
        Me.lblDelAdd = New System.Windows.Forms.Label()
        Me.chkOneItemGroup = New System.Windows.Forms.CheckBox()
        Me.gbWizItems = New System.Windows.Forms.GroupBox()
        Me.dtpItemDelDate = New System.Windows.Forms.DateTimePicker()
        Me.dtpDocDelDateConf = New System.Windows.Forms.DateTimePicker()
        Me.cmdOLEitem = New System.Windows.Forms.Button()
        Me.lblItemDelDate = New System.Windows.Forms.Label()
        Me.txt2Acc = New System.Windows.Forms.TextBox()
        Me.lbl2Acc = New System.Windows.Forms.Label()
        Me.txt1Acc = New System.Windows.Forms.TextBox()
        Me.lbl1Acc = New System.Windows.Forms.Label()
        Me.txtNominal = New System.Windows.Forms.TextBox()
        Me.lblNominal = New System.Windows.Forms.Label()
        Me.lblNextItems = New System.Windows.Forms.Label()
        Me.txtItemRef = New System.Windows.Forms.TextBox()
        Me.lblItemReference = New System.Windows.Forms.Label()
        Me.txtItemComments = New System.Windows.Forms.TextBox()
        Me.lblItemComments = New System.Windows.Forms.Label()
        Me.cboUoM2 = New System.Windows.Forms.ComboBox()
        Me.cboUoM1 = New System.Windows.Forms.ComboBox()
        Me.txtPrice = New System.Windows.Forms.TextBox()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.txtCatNo = New System.Windows.Forms.TextBox()
        Me.txtQty = New System.Windows.Forms.TextBox()
        Me.lblUoM2 = New System.Windows.Forms.Label()
        Me.lblPrice = New System.Windows.Forms.Label()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.lblCatNo = New System.Windows.Forms.Label()
        Me.lblUoM1 = New System.Windows.Forms.Label()
        Me.lblDocDelDateConf = New System.Windows.Forms.Label()
        Me.lblQty = New System.Windows.Forms.Label()
        Me.cboItems = New System.Windows.Forms.ComboBox()
        Me.lblSelectItem = New System.Windows.Forms.Label()
        Me.btnDeleteItem = New System.Windows.Forms.Button()
        Me.btnEditItem = New System.Windows.Forms.Button()
        Me.btnAddItem = New System.Windows.Forms.Button()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.txtRunTot = New System.Windows.Forms.TextBox()
        Me.lblRunTot = New System.Windows.Forms.Label()
        Me.chkGenOnly = New System.Windows.Forms.CheckBox()
        Me.chkDefItem = New System.Windows.Forms.CheckBox()
        Me.gbWizComplete = New System.Windows.Forms.GroupBox()
        Me.lblAdvice2 = New System.Windows.Forms.Label()
        Me.lblFinish = New System.Windows.Forms.Label()
        Me.gbWizWhatNext = New System.Windows.Forms.GroupBox()
        Me.chkCheckStk = New System.Windows.Forms.CheckBox()
        Me.chkLgeFormat = New System.Windows.Forms.CheckBox()
        Me.chkShowPrintOptions = New System.Windows.Forms.CheckBox()
        Me.chkRouteToBuyer = New System.Windows.Forms.CheckBox()
        Me.lblAdvice1 = New System.Windows.Forms.Label()
        Me.cboTasks = New System.Windows.Forms.ComboBox()
        Me.chkRef1 = New System.Windows.Forms.CheckBox()
        Me.chkRef2 = New System.Windows.Forms.CheckBox()
        Me.chkRef3 = New System.Windows.Forms.CheckBox()
        Me.chkRef4 = New System.Windows.Forms.CheckBox()
        Me.chkRef5 = New System.Windows.Forms.CheckBox()
        Me.chkRef6 = New System.Windows.Forms.CheckBox()
        Me.gbWizTransfer = New System.Windows.Forms.GroupBox()
        Me.lblNext5 = New System.Windows.Forms.Label()
        Me.cmdDeleteItem2 = New System.Windows.Forms.Button()
        Me.cmdAddItem2 = New System.Windows.Forms.Button()
        Me.lstTransferGroups2 = New System.Windows.Forms.ListBox()
        Me.lstTransferItems = New System.Windows.Forms.ListBox()
        Me.lstTransferGroups1 = New System.Windows.Forms.ListBox()
        Me.txtQtyTF = New System.Windows.Forms.TextBox()
        Me.lblUoMTF = New System.Windows.Forms.Label()
        Me.lblQtyTF = New System.Windows.Forms.Label()
        Me.txtFindItem = New System.Windows.Forms.TextBox()
        Me.lblFindItem = New System.Windows.Forms.Label()
        Me.gbWizTasks = New System.Windows.Forms.GroupBox()
        Me.chkTaskComments = New System.Windows.Forms.CheckBox()
        Me.gbWizInfo.SuspendLayout()
        Me.gbWizType.SuspendLayout()
        Me.gbWizEssentials.SuspendLayout()
        Me.gbWizComments.SuspendLayout()
        Me.gbWizSupplier.SuspendLayout()
        Me.gbWizSupplierSub.SuspendLayout()
        Me.gbWizItems.SuspendLayout()
        Me.gbWizComplete.SuspendLayout()
        Me.gbWizWhatNext.SuspendLayout()
        Me.gbWizTransfer.SuspendLayout()
        Me.gbWizTasks.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbWizInfo
        '
        Me.gbWizInfo.Controls.Add(Me.cmdGetAttachment)
        Me.gbWizInfo.Controls.Add(Me.chkStraightToItems)
        Me.gbWizInfo.Controls.Add(Me.chkQuickStart)
        Me.gbWizInfo.Controls.Add(Me.txtRequisitioner)
        Me.gbWizInfo.Controls.Add(Me.lblFullName)
        Me.gbWizInfo.Location = New System.Drawing.Point(12, 12)
        Me.gbWizInfo.Name = "gbWizInfo"
        Me.gbWizInfo.Size = New System.Drawing.Size(568, 76)
        Me.gbWizInfo.TabIndex = 0
        Me.gbWizInfo.TabStop = False
        Me.gbWizInfo.Text = "Information"
        '
        'cmdGetAttachment
        '
        Me.cmdGetAttachment.Location = New System.Drawing.Point(482, 31)
        Me.cmdGetAttachment.Name = "cmdGetAttachment"
        Me.cmdGetAttachment.Size = New System.Drawing.Size(75, 23)
        Me.cmdGetAttachment.TabIndex = 3
        Me.cmdGetAttachment.Text = "Button1"
        Me.cmdGetAttachment.UseVisualStyleBackColor = True
        '
        'chkStraightToItems
        '
        Me.chkStraightToItems.AutoSize = True
        Me.chkStraightToItems.Location = New System.Drawing.Point(242, 42)
        Me.chkStraightToItems.Name = "chkStraightToItems"
        Me.chkStraightToItems.Size = New System.Drawing.Size(208, 17)
        Me.chkStraightToItems.TabIndex = 2
        Me.chkStraightToItems.Text = "Straight To Items - if all settings are OK"
        Me.chkStraightToItems.UseVisualStyleBackColor = True
        '
        'chkQuickStart
        '
        Me.chkQuickStart.AutoSize = True
        Me.chkQuickStart.Location = New System.Drawing.Point(242, 19)
        Me.chkQuickStart.Name = "chkQuickStart"
        Me.chkQuickStart.Size = New System.Drawing.Size(79, 17)
        Me.chkQuickStart.TabIndex = 1
        Me.chkQuickStart.Text = "Quick Start"
        Me.chkQuickStart.UseVisualStyleBackColor = True
        '
        'txtRequisitioner
        '
        Me.txtRequisitioner.BackColor = System.Drawing.Color.LightYellow
        Me.txtRequisitioner.Location = New System.Drawing.Point(73, 17)
        Me.txtRequisitioner.Name = "txtRequisitioner"
        Me.txtRequisitioner.Size = New System.Drawing.Size(155, 20)
        Me.txtRequisitioner.TabIndex = 0
        '
        'lblFullName
        '
        Me.lblFullName.AutoSize = True
        Me.lblFullName.Location = New System.Drawing.Point(12, 20)
        Me.lblFullName.Name = "lblFullName"
        Me.lblFullName.Size = New System.Drawing.Size(55, 13)
        Me.lblFullName.TabIndex = 0
        Me.lblFullName.Text = "My Name:"
        '
        'gbWizType
        '
        Me.gbWizType.Controls.Add(Me.lblTask)
        Me.gbWizType.Controls.Add(Me.lblTransfer)
        Me.gbWizType.Controls.Add(Me.rbTransfer)
        Me.gbWizType.Controls.Add(Me.rbUnpriced)
        Me.gbWizType.Controls.Add(Me.rbPriced)
        Me.gbWizType.Controls.Add(Me.chkTask)
        Me.gbWizType.Location = New System.Drawing.Point(12, 94)
        Me.gbWizType.Name = "gbWizType"
        Me.gbWizType.Size = New System.Drawing.Size(568, 121)
        Me.gbWizType.TabIndex = 1
        Me.gbWizType.TabStop = False
        Me.gbWizType.Text = "Request Type"
        '
        'lblTask
        '
        Me.lblTask.Location = New System.Drawing.Point(276, 60)
        Me.lblTask.Name = "lblTask"
        Me.lblTask.Size = New System.Drawing.Size(288, 38)
        Me.lblTask.TabIndex = 2
        Me.lblTask.Text = "A requisition for task items will generate an unpriced requisition, and no supplie" & _
    "r will be specified."
        '
        'lblTransfer
        '
        Me.lblTransfer.Location = New System.Drawing.Point(276, 20)
        Me.lblTransfer.Name = "lblTransfer"
        Me.lblTransfer.Size = New System.Drawing.Size(288, 33)
        Me.lblTransfer.TabIndex = 2
        Me.lblTransfer.Text = "A transfer request will generate an unauthorised stock transfer document in Proac" & _
    "tis."
        '
        'rbTransfer
        '
        Me.rbTransfer.AutoSize = True
        Me.rbTransfer.Location = New System.Drawing.Point(12, 65)
        Me.rbTransfer.Name = "rbTransfer"
        Me.rbTransfer.Size = New System.Drawing.Size(135, 17)
        Me.rbTransfer.TabIndex = 2
        Me.rbTransfer.TabStop = True
        Me.rbTransfer.Text = "Stores Transfer request"
        Me.rbTransfer.UseVisualStyleBackColor = True
        '
        'rbUnpriced
        '
        Me.rbUnpriced.AutoSize = True
        Me.rbUnpriced.Location = New System.Drawing.Point(12, 42)
        Me.rbUnpriced.Name = "rbUnpriced"
        Me.rbUnpriced.Size = New System.Drawing.Size(199, 17)
        Me.rbUnpriced.TabIndex = 1
        Me.rbUnpriced.TabStop = True
        Me.rbUnpriced.Text = "Unpriced Requisition without supplier"
        Me.rbUnpriced.UseVisualStyleBackColor = True
        '
        'rbPriced
        '
        Me.rbPriced.AutoSize = True
        Me.rbPriced.Location = New System.Drawing.Point(12, 20)
        Me.rbPriced.Name = "rbPriced"
        Me.rbPriced.Size = New System.Drawing.Size(176, 17)
        Me.rbPriced.TabIndex = 0
        Me.rbPriced.TabStop = True
        Me.rbPriced.Text = "Priced Requisitions with supplier"
        Me.rbPriced.UseVisualStyleBackColor = True
        '
        'chkTask
        '
        Me.chkTask.AutoSize = True
        Me.chkTask.Location = New System.Drawing.Point(12, 88)
        Me.chkTask.Name = "chkTask"
        Me.chkTask.Size = New System.Drawing.Size(163, 17)
        Me.chkTask.TabIndex = 3
        Me.chkTask.Text = "Create Requisition for a Task"
        Me.chkTask.UseVisualStyleBackColor = True
        '
        'lblNext1
        '
        Me.lblNext1.AutoSize = True
        Me.lblNext1.Location = New System.Drawing.Point(490, 228)
        Me.lblNext1.Name = "lblNext1"
        Me.lblNext1.Size = New System.Drawing.Size(90, 13)
        Me.lblNext1.TabIndex = 29
        Me.lblNext1.Text = "Now Click ""Next"""
        '
        'gbWizEssentials
        '
        Me.gbWizEssentials.Controls.Add(Me.cboLocTo)
        Me.gbWizEssentials.Controls.Add(Me.lblLocTo)
        Me.gbWizEssentials.Controls.Add(Me.lblNext2)
        Me.gbWizEssentials.Controls.Add(Me.chkShowReferences)
        Me.gbWizEssentials.Controls.Add(Me.cboLocFrom)
        Me.gbWizEssentials.Controls.Add(Me.lblLocFrom)
        Me.gbWizEssentials.Controls.Add(Me.cboMainLoc)
        Me.gbWizEssentials.Controls.Add(Me.lblDepts)
        Me.gbWizEssentials.Controls.Add(Me.cboDepts)
        Me.gbWizEssentials.Controls.Add(Me.lblMainLoc)
        Me.gbWizEssentials.Controls.Add(Me.cboTemplates)
        Me.gbWizEssentials.Controls.Add(Me.lblTemplates)
        Me.gbWizEssentials.Controls.Add(Me.cboLedgers)
        Me.gbWizEssentials.Controls.Add(Me.lblLedgers)
        Me.gbWizEssentials.Controls.Add(Me.rbPrototypes)
        Me.gbWizEssentials.Controls.Add(Me.rbTemplates)
        Me.gbWizEssentials.Location = New System.Drawing.Point(12, 264)
        Me.gbWizEssentials.Name = "gbWizEssentials"
        Me.gbWizEssentials.Size = New System.Drawing.Size(568, 350)
        Me.gbWizEssentials.TabIndex = 2
        Me.gbWizEssentials.TabStop = False
        Me.gbWizEssentials.Text = "Essentials"
        '
        'cboLocTo
        '
        Me.cboLocTo.BackColor = System.Drawing.Color.LightYellow
        Me.cboLocTo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLocTo.FormattingEnabled = True
        Me.cboLocTo.Location = New System.Drawing.Point(15, 269)
        Me.cboLocTo.Name = "cboLocTo"
        Me.cboLocTo.Size = New System.Drawing.Size(298, 21)
        Me.cboLocTo.TabIndex = 7
        '
        'lblLocTo
        '
        Me.lblLocTo.AutoSize = True
        Me.lblLocTo.Location = New System.Drawing.Point(12, 252)
        Me.lblLocTo.Name = "lblLocTo"
        Me.lblLocTo.Size = New System.Drawing.Size(177, 13)
        Me.lblLocTo.TabIndex = 31
        Me.lblLocTo.Text = "Select a stock location to transfer to"
        '
        'lblNext2
        '
        Me.lblNext2.AutoSize = True
        Me.lblNext2.Location = New System.Drawing.Point(459, 323)
        Me.lblNext2.Name = "lblNext2"
        Me.lblNext2.Size = New System.Drawing.Size(90, 13)
        Me.lblNext2.TabIndex = 30
        Me.lblNext2.Text = "Now Click ""Next"""
        '
        'chkShowReferences
        '
        Me.chkShowReferences.AutoSize = True
        Me.chkShowReferences.Location = New System.Drawing.Point(288, 322)
        Me.chkShowReferences.Name = "chkShowReferences"
        Me.chkShowReferences.Size = New System.Drawing.Size(165, 17)
        Me.chkShowReferences.TabIndex = 8
        Me.chkShowReferences.Text = "Show References/Comments"
        Me.chkShowReferences.UseVisualStyleBackColor = True
        '
        'cboLocFrom
        '
        Me.cboLocFrom.BackColor = System.Drawing.Color.LightYellow
        Me.cboLocFrom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLocFrom.FormattingEnabled = True
        Me.cboLocFrom.Location = New System.Drawing.Point(15, 227)
        Me.cboLocFrom.Name = "cboLocFrom"
        Me.cboLocFrom.Size = New System.Drawing.Size(298, 21)
        Me.cboLocFrom.TabIndex = 6
        '
        'lblLocFrom
        '
        Me.lblLocFrom.AutoSize = True
        Me.lblLocFrom.Location = New System.Drawing.Point(12, 210)
        Me.lblLocFrom.Name = "lblLocFrom"
        Me.lblLocFrom.Size = New System.Drawing.Size(188, 13)
        Me.lblLocFrom.TabIndex = 7
        Me.lblLocFrom.Text = "Select a stock location to transfer from"
        '
        'cboMainLoc
        '
        Me.cboMainLoc.BackColor = System.Drawing.Color.LightYellow
        Me.cboMainLoc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMainLoc.FormattingEnabled = True
        Me.cboMainLoc.Location = New System.Drawing.Point(15, 185)
        Me.cboMainLoc.Name = "cboMainLoc"
        Me.cboMainLoc.Size = New System.Drawing.Size(298, 21)
        Me.cboMainLoc.TabIndex = 5
        '
        'lblDepts
        '
        Me.lblDepts.AutoSize = True
        Me.lblDepts.Location = New System.Drawing.Point(12, 104)
        Me.lblDepts.Name = "lblDepts"
        Me.lblDepts.Size = New System.Drawing.Size(111, 13)
        Me.lblDepts.TabIndex = 5
        Me.lblDepts.Text = "Enter your department"
        '
        'cboDepts
        '
        Me.cboDepts.BackColor = System.Drawing.Color.LightYellow
        Me.cboDepts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDepts.FormattingEnabled = True
        Me.cboDepts.Location = New System.Drawing.Point(15, 121)
        Me.cboDepts.Name = "cboDepts"
        Me.cboDepts.Size = New System.Drawing.Size(298, 21)
        Me.cboDepts.TabIndex = 4
        '
        'lblMainLoc
        '
        Me.lblMainLoc.AutoSize = True
        Me.lblMainLoc.Location = New System.Drawing.Point(12, 168)
        Me.lblMainLoc.Name = "lblMainLoc"
        Me.lblMainLoc.Size = New System.Drawing.Size(416, 13)
        Me.lblMainLoc.TabIndex = 5
        Me.lblMainLoc.Text = "Select a main stock location (transfer will be between two sublocations of this l" & _
    "ocation):"
        '
        'cboTemplates
        '
        Me.cboTemplates.BackColor = System.Drawing.Color.LightYellow
        Me.cboTemplates.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTemplates.FormattingEnabled = True
        Me.cboTemplates.Location = New System.Drawing.Point(15, 79)
        Me.cboTemplates.Name = "cboTemplates"
        Me.cboTemplates.Size = New System.Drawing.Size(298, 21)
        Me.cboTemplates.TabIndex = 1
        '
        'lblTemplates
        '
        Me.lblTemplates.AutoSize = True
        Me.lblTemplates.Location = New System.Drawing.Point(12, 63)
        Me.lblTemplates.Name = "lblTemplates"
        Me.lblTemplates.Size = New System.Drawing.Size(139, 13)
        Me.lblTemplates.TabIndex = 3
        Me.lblTemplates.Text = "Select a P-2/P-Ex Template"
        '
        'cboLedgers
        '
        Me.cboLedgers.BackColor = System.Drawing.Color.LightYellow
        Me.cboLedgers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLedgers.FormattingEnabled = True
        Me.cboLedgers.Location = New System.Drawing.Point(15, 37)
        Me.cboLedgers.Name = "cboLedgers"
        Me.cboLedgers.Size = New System.Drawing.Size(298, 21)
        Me.cboLedgers.TabIndex = 0
        '
        'lblLedgers
        '
        Me.lblLedgers.AutoSize = True
        Me.lblLedgers.Location = New System.Drawing.Point(12, 20)
        Me.lblLedgers.Name = "lblLedgers"
        Me.lblLedgers.Size = New System.Drawing.Size(145, 13)
        Me.lblLedgers.TabIndex = 1
        Me.lblLedgers.Text = "Choose your purchase ledger"
        '
        'rbPrototypes
        '
        Me.rbPrototypes.AutoSize = True
        Me.rbPrototypes.Location = New System.Drawing.Point(401, 81)
        Me.rbPrototypes.Name = "rbPrototypes"
        Me.rbPrototypes.Size = New System.Drawing.Size(75, 17)
        Me.rbPrototypes.TabIndex = 3
        Me.rbPrototypes.TabStop = True
        Me.rbPrototypes.Text = "Prototypes"
        Me.rbPrototypes.UseVisualStyleBackColor = True
        '
        'rbTemplates
        '
        Me.rbTemplates.AutoSize = True
        Me.rbTemplates.Location = New System.Drawing.Point(321, 80)
        Me.rbTemplates.Name = "rbTemplates"
        Me.rbTemplates.Size = New System.Drawing.Size(74, 17)
        Me.rbTemplates.TabIndex = 2
        Me.rbTemplates.TabStop = True
        Me.rbTemplates.Text = "Templates"
        Me.rbTemplates.UseVisualStyleBackColor = True
        '
        'gbWizComments
        '
        Me.gbWizComments.Controls.Add(Me.txtReference)
        Me.gbWizComments.Controls.Add(Me.cmdOLEheader)
        Me.gbWizComments.Controls.Add(Me.lblOLEHeader)
        Me.gbWizComments.Controls.Add(Me.lblNext3)
        Me.gbWizComments.Controls.Add(Me.cboRef3)
        Me.gbWizComments.Controls.Add(Me.cboRef4)
        Me.gbWizComments.Controls.Add(Me.cboRef5)
        Me.gbWizComments.Controls.Add(Me.cboRef6)
        Me.gbWizComments.Controls.Add(Me.cboRef2)
        Me.gbWizComments.Controls.Add(Me.cboRef1)
        Me.gbWizComments.Controls.Add(Me.txtRef6)
        Me.gbWizComments.Controls.Add(Me.lblRef6)
        Me.gbWizComments.Controls.Add(Me.chkRem6)
        Me.gbWizComments.Controls.Add(Me.txtRef3)
        Me.gbWizComments.Controls.Add(Me.lblRef3)
        Me.gbWizComments.Controls.Add(Me.chkRem3)
        Me.gbWizComments.Controls.Add(Me.txtRef5)
        Me.gbWizComments.Controls.Add(Me.lblRef5)
        Me.gbWizComments.Controls.Add(Me.chkRem5)
        Me.gbWizComments.Controls.Add(Me.txtRef2)
        Me.gbWizComments.Controls.Add(Me.lblRef2)
        Me.gbWizComments.Controls.Add(Me.chkRem2)
        Me.gbWizComments.Controls.Add(Me.txtRef4)
        Me.gbWizComments.Controls.Add(Me.lblRef4)
        Me.gbWizComments.Controls.Add(Me.chkRem4)
        Me.gbWizComments.Controls.Add(Me.txtRef1)
        Me.gbWizComments.Controls.Add(Me.lblRef1)
        Me.gbWizComments.Controls.Add(Me.chkRem1)
        Me.gbWizComments.Controls.Add(Me.chkRemComm)
        Me.gbWizComments.Controls.Add(Me.txtComments)
        Me.gbWizComments.Controls.Add(Me.lblReference)
        Me.gbWizComments.Controls.Add(Me.lblComments)
        Me.gbWizComments.Location = New System.Drawing.Point(12, 616)
        Me.gbWizComments.Name = "gbWizComments"
        Me.gbWizComments.Size = New System.Drawing.Size(568, 350)
        Me.gbWizComments.TabIndex = 3
        Me.gbWizComments.TabStop = False
        Me.gbWizComments.Text = "Comments and References"
        '
        'txtReference
        '
        Me.txtReference.Location = New System.Drawing.Point(213, 16)
        Me.txtReference.MaxLength = 60
        Me.txtReference.Name = "txtReference"
        Me.txtReference.Size = New System.Drawing.Size(254, 20)
        Me.txtReference.TabIndex = 0
        '
        'cmdOLEheader
        '
        Me.cmdOLEheader.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOLEheader.ForeColor = System.Drawing.Color.Blue
        Me.cmdOLEheader.Location = New System.Drawing.Point(341, 315)
        Me.cmdOLEheader.Name = "cmdOLEheader"
        Me.cmdOLEheader.Size = New System.Drawing.Size(75, 23)
        Me.cmdOLEheader.TabIndex = 14
        Me.cmdOLEheader.Text = "Word"
        Me.cmdOLEheader.UseVisualStyleBackColor = True
        '
        'lblOLEHeader
        '
        Me.lblOLEHeader.AutoSize = True
        Me.lblOLEHeader.Location = New System.Drawing.Point(18, 320)
        Me.lblOLEHeader.Name = "lblOLEHeader"
        Me.lblOLEHeader.Size = New System.Drawing.Size(317, 13)
        Me.lblOLEHeader.TabIndex = 31
        Me.lblOLEHeader.Text = "To enter comments in the form of a Word document, press 'Word':"
        '
        'lblNext3
        '
        Me.lblNext3.AutoSize = True
        Me.lblNext3.Location = New System.Drawing.Point(460, 320)
        Me.lblNext3.Name = "lblNext3"
        Me.lblNext3.Size = New System.Drawing.Size(90, 13)
        Me.lblNext3.TabIndex = 30
        Me.lblNext3.Text = "Now Click ""Next"""
        '
        'cboRef3
        '
        Me.cboRef3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRef3.FormattingEnabled = True
        Me.cboRef3.Location = New System.Drawing.Point(321, 192)
        Me.cboRef3.Name = "cboRef3"
        Me.cboRef3.Size = New System.Drawing.Size(140, 21)
        Me.cboRef3.TabIndex = 4
        '
        'cboRef4
        '
        Me.cboRef4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRef4.FormattingEnabled = True
        Me.cboRef4.Location = New System.Drawing.Point(15, 260)
        Me.cboRef4.Name = "cboRef4"
        Me.cboRef4.Size = New System.Drawing.Size(140, 21)
        Me.cboRef4.TabIndex = 8
        '
        'cboRef5
        '
        Me.cboRef5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRef5.FormattingEnabled = True
        Me.cboRef5.Location = New System.Drawing.Point(170, 260)
        Me.cboRef5.Name = "cboRef5"
        Me.cboRef5.Size = New System.Drawing.Size(140, 21)
        Me.cboRef5.TabIndex = 9
        '
        'cboRef6
        '
        Me.cboRef6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRef6.FormattingEnabled = True
        Me.cboRef6.Location = New System.Drawing.Point(321, 260)
        Me.cboRef6.Name = "cboRef6"
        Me.cboRef6.Size = New System.Drawing.Size(140, 21)
        Me.cboRef6.TabIndex = 10
        '
        'cboRef2
        '
        Me.cboRef2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRef2.FormattingEnabled = True
        Me.cboRef2.Location = New System.Drawing.Point(170, 192)
        Me.cboRef2.Name = "cboRef2"
        Me.cboRef2.Size = New System.Drawing.Size(140, 21)
        Me.cboRef2.TabIndex = 3
        '
        'cboRef1
        '
        Me.cboRef1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRef1.FormattingEnabled = True
        Me.cboRef1.Location = New System.Drawing.Point(15, 192)
        Me.cboRef1.Name = "cboRef1"
        Me.cboRef1.Size = New System.Drawing.Size(140, 21)
        Me.cboRef1.TabIndex = 2
        '
        'txtRef6
        '
        Me.txtRef6.Location = New System.Drawing.Point(321, 261)
        Me.txtRef6.Name = "txtRef6"
        Me.txtRef6.Size = New System.Drawing.Size(140, 20)
        Me.txtRef6.TabIndex = 10
        '
        'lblRef6
        '
        Me.lblRef6.AutoSize = True
        Me.lblRef6.Location = New System.Drawing.Point(318, 245)
        Me.lblRef6.Name = "lblRef6"
        Me.lblRef6.Size = New System.Drawing.Size(66, 13)
        Me.lblRef6.TabIndex = 21
        Me.lblRef6.Text = "Reference 6"
        '
        'chkRem6
        '
        Me.chkRem6.AutoSize = True
        Me.chkRem6.Location = New System.Drawing.Point(321, 287)
        Me.chkRem6.Name = "chkRem6"
        Me.chkRem6.Size = New System.Drawing.Size(77, 17)
        Me.chkRem6.TabIndex = 13
        Me.chkRem6.Text = "Remember"
        Me.chkRem6.UseVisualStyleBackColor = True
        '
        'txtRef3
        '
        Me.txtRef3.Location = New System.Drawing.Point(321, 193)
        Me.txtRef3.Name = "txtRef3"
        Me.txtRef3.Size = New System.Drawing.Size(140, 20)
        Me.txtRef3.TabIndex = 4
        '
        'lblRef3
        '
        Me.lblRef3.AutoSize = True
        Me.lblRef3.Location = New System.Drawing.Point(318, 177)
        Me.lblRef3.Name = "lblRef3"
        Me.lblRef3.Size = New System.Drawing.Size(66, 13)
        Me.lblRef3.TabIndex = 18
        Me.lblRef3.Text = "Reference 3"
        '
        'chkRem3
        '
        Me.chkRem3.AutoSize = True
        Me.chkRem3.Location = New System.Drawing.Point(321, 219)
        Me.chkRem3.Name = "chkRem3"
        Me.chkRem3.Size = New System.Drawing.Size(77, 17)
        Me.chkRem3.TabIndex = 7
        Me.chkRem3.Text = "Remember"
        Me.chkRem3.UseVisualStyleBackColor = True
        '
        'txtRef5
        '
        Me.txtRef5.Location = New System.Drawing.Point(170, 261)
        Me.txtRef5.Name = "txtRef5"
        Me.txtRef5.Size = New System.Drawing.Size(140, 20)
        Me.txtRef5.TabIndex = 9
        '
        'lblRef5
        '
        Me.lblRef5.AutoSize = True
        Me.lblRef5.Location = New System.Drawing.Point(167, 245)
        Me.lblRef5.Name = "lblRef5"
        Me.lblRef5.Size = New System.Drawing.Size(66, 13)
        Me.lblRef5.TabIndex = 15
        Me.lblRef5.Text = "Reference 5"
        '
        'chkRem5
        '
        Me.chkRem5.AutoSize = True
        Me.chkRem5.Location = New System.Drawing.Point(170, 287)
        Me.chkRem5.Name = "chkRem5"
        Me.chkRem5.Size = New System.Drawing.Size(77, 17)
        Me.chkRem5.TabIndex = 12
        Me.chkRem5.Text = "Remember"
        Me.chkRem5.UseVisualStyleBackColor = True
        '
        'txtRef2
        '
        Me.txtRef2.Location = New System.Drawing.Point(170, 193)
        Me.txtRef2.Name = "txtRef2"
        Me.txtRef2.Size = New System.Drawing.Size(140, 20)
        Me.txtRef2.TabIndex = 3
        '
        'lblRef2
        '
        Me.lblRef2.AutoSize = True
        Me.lblRef2.Location = New System.Drawing.Point(167, 177)
        Me.lblRef2.Name = "lblRef2"
        Me.lblRef2.Size = New System.Drawing.Size(66, 13)
        Me.lblRef2.TabIndex = 12
        Me.lblRef2.Text = "Reference 2"
        '
        'chkRem2
        '
        Me.chkRem2.AutoSize = True
        Me.chkRem2.Location = New System.Drawing.Point(170, 219)
        Me.chkRem2.Name = "chkRem2"
        Me.chkRem2.Size = New System.Drawing.Size(77, 17)
        Me.chkRem2.TabIndex = 6
        Me.chkRem2.Text = "Remember"
        Me.chkRem2.UseVisualStyleBackColor = True
        '
        'txtRef4
        '
        Me.txtRef4.Location = New System.Drawing.Point(15, 261)
        Me.txtRef4.Name = "txtRef4"
        Me.txtRef4.Size = New System.Drawing.Size(140, 20)
        Me.txtRef4.TabIndex = 8
        '
        'lblRef4
        '
        Me.lblRef4.AutoSize = True
        Me.lblRef4.Location = New System.Drawing.Point(12, 245)
        Me.lblRef4.Name = "lblRef4"
        Me.lblRef4.Size = New System.Drawing.Size(66, 13)
        Me.lblRef4.TabIndex = 9
        Me.lblRef4.Text = "Reference 4"
        '
        'chkRem4
        '
        Me.chkRem4.AutoSize = True
        Me.chkRem4.Location = New System.Drawing.Point(15, 287)
        Me.chkRem4.Name = "chkRem4"
        Me.chkRem4.Size = New System.Drawing.Size(77, 17)
        Me.chkRem4.TabIndex = 11
        Me.chkRem4.Text = "Remember"
        Me.chkRem4.UseVisualStyleBackColor = True
        '
        'txtRef1
        '
        Me.txtRef1.Location = New System.Drawing.Point(15, 193)
        Me.txtRef1.Name = "txtRef1"
        Me.txtRef1.Size = New System.Drawing.Size(140, 20)
        Me.txtRef1.TabIndex = 2
        '
        'lblRef1
        '
        Me.lblRef1.AutoSize = True
        Me.lblRef1.Location = New System.Drawing.Point(12, 177)
        Me.lblRef1.Name = "lblRef1"
        Me.lblRef1.Size = New System.Drawing.Size(66, 13)
        Me.lblRef1.TabIndex = 6
        Me.lblRef1.Text = "Reference 1"
        '
        'chkRem1
        '
        Me.chkRem1.AutoSize = True
        Me.chkRem1.Location = New System.Drawing.Point(15, 219)
        Me.chkRem1.Name = "chkRem1"
        Me.chkRem1.Size = New System.Drawing.Size(77, 17)
        Me.chkRem1.TabIndex = 5
        Me.chkRem1.Text = "Remember"
        Me.chkRem1.UseVisualStyleBackColor = True
        '
        'chkRemComm
        '
        Me.chkRemComm.AutoSize = True
        Me.chkRemComm.Location = New System.Drawing.Point(473, 162)
        Me.chkRemComm.Name = "chkRemComm"
        Me.chkRemComm.Size = New System.Drawing.Size(77, 17)
        Me.chkRemComm.TabIndex = 15
        Me.chkRemComm.Text = "Remember"
        Me.chkRemComm.UseVisualStyleBackColor = True
        '
        'txtComments
        '
        Me.txtComments.Location = New System.Drawing.Point(12, 61)
        Me.txtComments.MaxLength = 250
        Me.txtComments.Multiline = True
        Me.txtComments.Name = "txtComments"
        Me.txtComments.Size = New System.Drawing.Size(529, 95)
        Me.txtComments.TabIndex = 1
        '
        'lblReference
        '
        Me.lblReference.AutoSize = True
        Me.lblReference.Location = New System.Drawing.Point(12, 20)
        Me.lblReference.Name = "lblReference"
        Me.lblReference.Size = New System.Drawing.Size(187, 13)
        Me.lblReference.TabIndex = 2
        Me.lblReference.Text = "Reference for this requisition (optional)"
        '
        'lblComments
        '
        Me.lblComments.AutoSize = True
        Me.lblComments.Location = New System.Drawing.Point(12, 45)
        Me.lblComments.Name = "lblComments"
        Me.lblComments.Size = New System.Drawing.Size(195, 13)
        Me.lblComments.TabIndex = 2
        Me.lblComments.Text = "Enter comments for the entire requisition"
        '
        'gbWizSupplier
        '
        Me.gbWizSupplier.Controls.Add(Me.dtpDocDelDate)
        Me.gbWizSupplier.Controls.Add(Me.lblNext4)
        Me.gbWizSupplier.Controls.Add(Me.cboItemGroups)
        Me.gbWizSupplier.Controls.Add(Me.lblDocDelDate)
        Me.gbWizSupplier.Controls.Add(Me.lblItemGroups)
        Me.gbWizSupplier.Controls.Add(Me.lblStatus)
        Me.gbWizSupplier.Controls.Add(Me.cboInvAdd)
        Me.gbWizSupplier.Controls.Add(Me.lblInvAdd)
        Me.gbWizSupplier.Controls.Add(Me.cboDelAdd)
        Me.gbWizSupplier.Controls.Add(Me.gbWizSupplierSub)
        Me.gbWizSupplier.Controls.Add(Me.lblDelAdd)
        Me.gbWizSupplier.Controls.Add(Me.chkOneItemGroup)
        Me.gbWizSupplier.Location = New System.Drawing.Point(600, 12)
        Me.gbWizSupplier.Name = "gbWizSupplier"
        Me.gbWizSupplier.Size = New System.Drawing.Size(570, 350)
        Me.gbWizSupplier.TabIndex = 4
        Me.gbWizSupplier.TabStop = False
        Me.gbWizSupplier.Text = "Supplier and Delivery"
        '
        'dtpDocDelDate
        '
        Me.dtpDocDelDate.Location = New System.Drawing.Point(12, 209)
        Me.dtpDocDelDate.Name = "dtpDocDelDate"
        Me.dtpDocDelDate.Size = New System.Drawing.Size(200, 20)
        Me.dtpDocDelDate.TabIndex = 4
        '
        'lblNext4
        '
        Me.lblNext4.AutoSize = True
        Me.lblNext4.Location = New System.Drawing.Point(460, 320)
        Me.lblNext4.Name = "lblNext4"
        Me.lblNext4.Size = New System.Drawing.Size(90, 13)
        Me.lblNext4.TabIndex = 31
        Me.lblNext4.Text = "Now Click ""Next"""
        '
        'cboItemGroups
        '
        Me.cboItemGroups.BackColor = System.Drawing.SystemColors.Window
        Me.cboItemGroups.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboItemGroups.FormattingEnabled = True
        Me.cboItemGroups.Location = New System.Drawing.Point(86, 153)
        Me.cboItemGroups.Name = "cboItemGroups"
        Me.cboItemGroups.Size = New System.Drawing.Size(209, 21)
        Me.cboItemGroups.TabIndex = 3
        '
        'lblDocDelDate
        '
        Me.lblDocDelDate.AutoSize = True
        Me.lblDocDelDate.Location = New System.Drawing.Point(9, 190)
        Me.lblDocDelDate.Name = "lblDocDelDate"
        Me.lblDocDelDate.Size = New System.Drawing.Size(222, 13)
        Me.lblDocDelDate.TabIndex = 11
        Me.lblDocDelDate.Text = "Date by which you want your goods delivered"
        '
        'lblItemGroups
        '
        Me.lblItemGroups.AutoSize = True
        Me.lblItemGroups.Location = New System.Drawing.Point(12, 156)
        Me.lblItemGroups.Name = "lblItemGroups"
        Me.lblItemGroups.Size = New System.Drawing.Size(67, 13)
        Me.lblItemGroups.TabIndex = 7
        Me.lblItemGroups.Text = "If so, which?"
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(12, 106)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(67, 13)
        Me.lblStatus.TabIndex = 7
        Me.lblStatus.Text = "If so, which?"
        '
        'cboInvAdd
        '
        Me.cboInvAdd.BackColor = System.Drawing.Color.LightYellow
        Me.cboInvAdd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboInvAdd.FormattingEnabled = True
        Me.cboInvAdd.Location = New System.Drawing.Point(15, 82)
        Me.cboInvAdd.Name = "cboInvAdd"
        Me.cboInvAdd.Size = New System.Drawing.Size(282, 21)
        Me.cboInvAdd.TabIndex = 1
        '
        'lblInvAdd
        '
        Me.lblInvAdd.AutoSize = True
        Me.lblInvAdd.Location = New System.Drawing.Point(12, 66)
        Me.lblInvAdd.Name = "lblInvAdd"
        Me.lblInvAdd.Size = New System.Drawing.Size(131, 13)
        Me.lblInvAdd.TabIndex = 7
        Me.lblInvAdd.Text = "Select an Invoice Address"
        '
        'cboDelAdd
        '
        Me.cboDelAdd.BackColor = System.Drawing.Color.LightYellow
        Me.cboDelAdd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDelAdd.FormattingEnabled = True
        Me.cboDelAdd.Location = New System.Drawing.Point(15, 36)
        Me.cboDelAdd.Name = "cboDelAdd"
        Me.cboDelAdd.Size = New System.Drawing.Size(282, 21)
        Me.cboDelAdd.TabIndex = 0
        '
        'gbWizSupplierSub
        '
        Me.gbWizSupplierSub.Controls.Add(Me.lstSupplier)
        Me.gbWizSupplierSub.Controls.Add(Me.txtFindAC)
        Me.gbWizSupplierSub.Controls.Add(Me.rbFindName)
        Me.gbWizSupplierSub.Controls.Add(Me.rbFindCode)
        Me.gbWizSupplierSub.Controls.Add(Me.chkEnterAddress)
        Me.gbWizSupplierSub.Controls.Add(Me.chkDefSupp)
        Me.gbWizSupplierSub.Controls.Add(Me.cboItemStatus)
        Me.gbWizSupplierSub.Controls.Add(Me.chkSuppItems)
        Me.gbWizSupplierSub.Location = New System.Drawing.Point(305, 12)
        Me.gbWizSupplierSub.Name = "gbWizSupplierSub"
        Me.gbWizSupplierSub.Size = New System.Drawing.Size(242, 305)
        Me.gbWizSupplierSub.TabIndex = 5
        Me.gbWizSupplierSub.TabStop = False
        Me.gbWizSupplierSub.Text = "Find Supplier"
        '
        'lstSupplier
        '
        Me.lstSupplier.BackColor = System.Drawing.Color.LightYellow
        Me.lstSupplier.FormattingEnabled = True
        Me.lstSupplier.Location = New System.Drawing.Point(12, 65)
        Me.lstSupplier.Name = "lstSupplier"
        Me.lstSupplier.Size = New System.Drawing.Size(217, 186)
        Me.lstSupplier.TabIndex = 5
        '
        'txtFindAC
        '
        Me.txtFindAC.Location = New System.Drawing.Point(127, 39)
        Me.txtFindAC.Name = "txtFindAC"
        Me.txtFindAC.Size = New System.Drawing.Size(102, 20)
        Me.txtFindAC.TabIndex = 4
        '
        'rbFindName
        '
        Me.rbFindName.AutoSize = True
        Me.rbFindName.Location = New System.Drawing.Point(68, 40)
        Me.rbFindName.Name = "rbFindName"
        Me.rbFindName.Size = New System.Drawing.Size(53, 17)
        Me.rbFindName.TabIndex = 3
        Me.rbFindName.TabStop = True
        Me.rbFindName.Text = "Name"
        Me.rbFindName.UseVisualStyleBackColor = True
        '
        'rbFindCode
        '
        Me.rbFindCode.AutoSize = True
        Me.rbFindCode.Location = New System.Drawing.Point(12, 40)
        Me.rbFindCode.Name = "rbFindCode"
        Me.rbFindCode.Size = New System.Drawing.Size(50, 17)
        Me.rbFindCode.TabIndex = 2
        Me.rbFindCode.TabStop = True
        Me.rbFindCode.Text = "Code"
        Me.rbFindCode.UseVisualStyleBackColor = True
        '
        'chkEnterAddress
        '
        Me.chkEnterAddress.AutoSize = True
        Me.chkEnterAddress.Location = New System.Drawing.Point(127, 20)
        Me.chkEnterAddress.Name = "chkEnterAddress"
        Me.chkEnterAddress.Size = New System.Drawing.Size(101, 17)
        Me.chkEnterAddress.TabIndex = 1
        Me.chkEnterAddress.Text = "Specify address"
        Me.chkEnterAddress.UseVisualStyleBackColor = True
        '
        'chkDefSupp
        '
        Me.chkDefSupp.AutoSize = True
        Me.chkDefSupp.Location = New System.Drawing.Point(12, 20)
        Me.chkDefSupp.Name = "chkDefSupp"
        Me.chkDefSupp.Size = New System.Drawing.Size(99, 17)
        Me.chkDefSupp.TabIndex = 0
        Me.chkDefSupp.Text = "Default supplier"
        Me.chkDefSupp.UseVisualStyleBackColor = True
        '
        'cboItemStatus
        '
        Me.cboItemStatus.BackColor = System.Drawing.SystemColors.Window
        Me.cboItemStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboItemStatus.FormattingEnabled = True
        Me.cboItemStatus.Location = New System.Drawing.Point(12, 277)
        Me.cboItemStatus.Name = "cboItemStatus"
        Me.cboItemStatus.Size = New System.Drawing.Size(122, 21)
        Me.cboItemStatus.TabIndex = 7
        '
        'chkSuppItems
        '
        Me.chkSuppItems.AutoSize = True
        Me.chkSuppItems.Location = New System.Drawing.Point(12, 256)
        Me.chkSuppItems.Name = "chkSuppItems"
        Me.chkSuppItems.Size = New System.Drawing.Size(162, 17)
        Me.chkSuppItems.TabIndex = 6
        Me.chkSuppItems.Text = "List this supplier's items only?"
        Me.chkSuppItems.UseVisualStyleBackColor = True
        '
        'lblDelAdd
        '
        Me.lblDelAdd.AutoSize = True
        Me.lblDelAdd.Location = New System.Drawing.Point(12, 20)
        Me.lblDelAdd.Name = "lblDelAdd"
        Me.lblDelAdd.Size = New System.Drawing.Size(128, 13)
        Me.lblDelAdd.TabIndex = 7
        Me.lblDelAdd.Text = "Select a Delivery Address"
        '
        'chkOneItemGroup
        '
        Me.chkOneItemGroup.AutoSize = True
        Me.chkOneItemGroup.Location = New System.Drawing.Point(12, 130)
        Me.chkOneItemGroup.Name = "chkOneItemGroup"
        Me.chkOneItemGroup.Size = New System.Drawing.Size(143, 17)
        Me.chkOneItemGroup.TabIndex = 2
        Me.chkOneItemGroup.Text = "One group of items only?"
        Me.chkOneItemGroup.UseVisualStyleBackColor = True
        '
        'gbWizItems
        '
        Me.gbWizItems.Controls.Add(Me.dtpItemDelDate)
        Me.gbWizItems.Controls.Add(Me.dtpDocDelDateConf)
        Me.gbWizItems.Controls.Add(Me.cmdOLEitem)
        Me.gbWizItems.Controls.Add(Me.lblItemDelDate)
        Me.gbWizItems.Controls.Add(Me.txt2Acc)
        Me.gbWizItems.Controls.Add(Me.lbl2Acc)
        Me.gbWizItems.Controls.Add(Me.txt1Acc)
        Me.gbWizItems.Controls.Add(Me.lbl1Acc)
        Me.gbWizItems.Controls.Add(Me.txtNominal)
        Me.gbWizItems.Controls.Add(Me.lblNominal)
        Me.gbWizItems.Controls.Add(Me.lblNextItems)
        Me.gbWizItems.Controls.Add(Me.txtItemRef)
        Me.gbWizItems.Controls.Add(Me.lblItemReference)
        Me.gbWizItems.Controls.Add(Me.txtItemComments)
        Me.gbWizItems.Controls.Add(Me.lblItemComments)
        Me.gbWizItems.Controls.Add(Me.cboUoM2)
        Me.gbWizItems.Controls.Add(Me.cboUoM1)
        Me.gbWizItems.Controls.Add(Me.txtPrice)
        Me.gbWizItems.Controls.Add(Me.txtDescription)
        Me.gbWizItems.Controls.Add(Me.txtCatNo)
        Me.gbWizItems.Controls.Add(Me.txtQty)
        Me.gbWizItems.Controls.Add(Me.lblUoM2)
        Me.gbWizItems.Controls.Add(Me.lblPrice)
        Me.gbWizItems.Controls.Add(Me.lblDescription)
        Me.gbWizItems.Controls.Add(Me.lblCatNo)
        Me.gbWizItems.Controls.Add(Me.lblUoM1)
        Me.gbWizItems.Controls.Add(Me.lblDocDelDateConf)
        Me.gbWizItems.Controls.Add(Me.lblQty)
        Me.gbWizItems.Controls.Add(Me.cboItems)
        Me.gbWizItems.Controls.Add(Me.lblSelectItem)
        Me.gbWizItems.Controls.Add(Me.btnDeleteItem)
        Me.gbWizItems.Controls.Add(Me.btnEditItem)
        Me.gbWizItems.Controls.Add(Me.btnAddItem)
        Me.gbWizItems.Controls.Add(Me.btnSearch)
        Me.gbWizItems.Controls.Add(Me.txtRunTot)
        Me.gbWizItems.Controls.Add(Me.lblRunTot)
        Me.gbWizItems.Controls.Add(Me.chkGenOnly)
        Me.gbWizItems.Controls.Add(Me.chkDefItem)
        Me.gbWizItems.Location = New System.Drawing.Point(600, 370)
        Me.gbWizItems.Name = "gbWizItems"
        Me.gbWizItems.Size = New System.Drawing.Size(570, 350)
        Me.gbWizItems.TabIndex = 5
        Me.gbWizItems.TabStop = False
        Me.gbWizItems.Text = "Items"
        '
        'dtpItemDelDate
        '
        Me.dtpItemDelDate.Location = New System.Drawing.Point(15, 282)
        Me.dtpItemDelDate.Name = "dtpItemDelDate"
        Me.dtpItemDelDate.ShowCheckBox = True
        Me.dtpItemDelDate.Size = New System.Drawing.Size(203, 20)
        Me.dtpItemDelDate.TabIndex = 10
        '
        'dtpDocDelDateConf
        '
        Me.dtpDocDelDateConf.Location = New System.Drawing.Point(379, 16)
        Me.dtpDocDelDateConf.Name = "dtpDocDelDateConf"
        Me.dtpDocDelDateConf.Size = New System.Drawing.Size(181, 20)
        Me.dtpDocDelDateConf.TabIndex = 12
        '
        'cmdOLEitem
        '
        Me.cmdOLEitem.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOLEitem.ForeColor = System.Drawing.Color.Blue
        Me.cmdOLEitem.Location = New System.Drawing.Point(462, 279)
        Me.cmdOLEitem.Name = "cmdOLEitem"
        Me.cmdOLEitem.Size = New System.Drawing.Size(75, 23)
        Me.cmdOLEitem.TabIndex = 18
        Me.cmdOLEitem.Text = "Word"
        Me.cmdOLEitem.UseVisualStyleBackColor = True
        '
        'lblItemDelDate
        '
        Me.lblItemDelDate.AutoSize = True
        Me.lblItemDelDate.Location = New System.Drawing.Point(13, 265)
        Me.lblItemDelDate.Name = "lblItemDelDate"
        Me.lblItemDelDate.Size = New System.Drawing.Size(206, 13)
        Me.lblItemDelDate.TabIndex = 35
        Me.lblItemDelDate.Text = "Enter a delivery date for this item (optional)"
        '
        'txt2Acc
        '
        Me.txt2Acc.Location = New System.Drawing.Point(460, 234)
        Me.txt2Acc.Name = "txt2Acc"
        Me.txt2Acc.Size = New System.Drawing.Size(100, 20)
        Me.txt2Acc.TabIndex = 17
        '
        'lbl2Acc
        '
        Me.lbl2Acc.AutoSize = True
        Me.lbl2Acc.Location = New System.Drawing.Point(462, 217)
        Me.lbl2Acc.Name = "lbl2Acc"
        Me.lbl2Acc.Size = New System.Drawing.Size(75, 13)
        Me.lbl2Acc.TabIndex = 35
        Me.lbl2Acc.Text = "2nd Acc mask"
        '
        'txt1Acc
        '
        Me.txt1Acc.Location = New System.Drawing.Point(460, 194)
        Me.txt1Acc.Name = "txt1Acc"
        Me.txt1Acc.Size = New System.Drawing.Size(100, 20)
        Me.txt1Acc.TabIndex = 16
        '
        'lbl1Acc
        '
        Me.lbl1Acc.AutoSize = True
        Me.lbl1Acc.Location = New System.Drawing.Point(462, 178)
        Me.lbl1Acc.Name = "lbl1Acc"
        Me.lbl1Acc.Size = New System.Drawing.Size(75, 13)
        Me.lbl1Acc.TabIndex = 35
        Me.lbl1Acc.Text = "Account mask"
        '
        'txtNominal
        '
        Me.txtNominal.Location = New System.Drawing.Point(460, 154)
        Me.txtNominal.Name = "txtNominal"
        Me.txtNominal.Size = New System.Drawing.Size(100, 20)
        Me.txtNominal.TabIndex = 15
        '
        'lblNominal
        '
        Me.lblNominal.AutoSize = True
        Me.lblNominal.Location = New System.Drawing.Point(462, 138)
        Me.lblNominal.Name = "lblNominal"
        Me.lblNominal.Size = New System.Drawing.Size(73, 13)
        Me.lblNominal.TabIndex = 33
        Me.lblNominal.Text = "Nominal mask"
        '
        'lblNextItems
        '
        Me.lblNextItems.AutoSize = True
        Me.lblNextItems.Location = New System.Drawing.Point(327, 320)
        Me.lblNextItems.Name = "lblNextItems"
        Me.lblNextItems.Size = New System.Drawing.Size(223, 13)
        Me.lblNextItems.TabIndex = 32
        Me.lblNextItems.Text = "When you've added all your items, click 'Next'"
        '
        'txtItemRef
        '
        Me.txtItemRef.Location = New System.Drawing.Point(16, 234)
        Me.txtItemRef.MaxLength = 40
        Me.txtItemRef.Name = "txtItemRef"
        Me.txtItemRef.Size = New System.Drawing.Size(434, 20)
        Me.txtItemRef.TabIndex = 9
        '
        'lblItemReference
        '
        Me.lblItemReference.AutoSize = True
        Me.lblItemReference.Location = New System.Drawing.Point(13, 218)
        Me.lblItemReference.Name = "lblItemReference"
        Me.lblItemReference.Size = New System.Drawing.Size(191, 13)
        Me.lblItemReference.TabIndex = 17
        Me.lblItemReference.Text = "Enter a reference for this item (optional)"
        '
        'txtItemComments
        '
        Me.txtItemComments.BackColor = System.Drawing.Color.LightYellow
        Me.txtItemComments.Location = New System.Drawing.Point(16, 178)
        Me.txtItemComments.MaxLength = 250
        Me.txtItemComments.Multiline = True
        Me.txtItemComments.Name = "txtItemComments"
        Me.txtItemComments.Size = New System.Drawing.Size(434, 37)
        Me.txtItemComments.TabIndex = 8
        '
        'lblItemComments
        '
        Me.lblItemComments.AutoSize = True
        Me.lblItemComments.Location = New System.Drawing.Point(13, 161)
        Me.lblItemComments.Name = "lblItemComments"
        Me.lblItemComments.Size = New System.Drawing.Size(185, 13)
        Me.lblItemComments.TabIndex = 15
        Me.lblItemComments.Text = "Enter comments for this item (optional)"
        '
        'cboUoM2
        '
        Me.cboUoM2.BackColor = System.Drawing.Color.LightYellow
        Me.cboUoM2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUoM2.FormattingEnabled = True
        Me.cboUoM2.Location = New System.Drawing.Point(460, 79)
        Me.cboUoM2.Name = "cboUoM2"
        Me.cboUoM2.Size = New System.Drawing.Size(87, 21)
        Me.cboUoM2.TabIndex = 14
        '
        'cboUoM1
        '
        Me.cboUoM1.BackColor = System.Drawing.Color.LightYellow
        Me.cboUoM1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUoM1.FormattingEnabled = True
        Me.cboUoM1.Location = New System.Drawing.Point(178, 79)
        Me.cboUoM1.Name = "cboUoM1"
        Me.cboUoM1.Size = New System.Drawing.Size(87, 21)
        Me.cboUoM1.TabIndex = 5
        '
        'txtPrice
        '
        Me.txtPrice.BackColor = System.Drawing.Color.LightYellow
        Me.txtPrice.Location = New System.Drawing.Point(304, 79)
        Me.txtPrice.MaxLength = 7
        Me.txtPrice.Name = "txtPrice"
        Me.txtPrice.Size = New System.Drawing.Size(86, 20)
        Me.txtPrice.TabIndex = 6
        '
        'txtDescription
        '
        Me.txtDescription.BackColor = System.Drawing.Color.LightYellow
        Me.txtDescription.Location = New System.Drawing.Point(16, 121)
        Me.txtDescription.MaxLength = 100
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(434, 37)
        Me.txtDescription.TabIndex = 7
        '
        'txtCatNo
        '
        Me.txtCatNo.BackColor = System.Drawing.Color.LightYellow
        Me.txtCatNo.Location = New System.Drawing.Point(237, 281)
        Me.txtCatNo.Name = "txtCatNo"
        Me.txtCatNo.Size = New System.Drawing.Size(213, 20)
        Me.txtCatNo.TabIndex = 11
        '
        'txtQty
        '
        Me.txtQty.BackColor = System.Drawing.Color.LightYellow
        Me.txtQty.Location = New System.Drawing.Point(64, 79)
        Me.txtQty.MaxLength = 7
        Me.txtQty.Name = "txtQty"
        Me.txtQty.Size = New System.Drawing.Size(74, 20)
        Me.txtQty.TabIndex = 4
        '
        'lblUoM2
        '
        Me.lblUoM2.AutoSize = True
        Me.lblUoM2.Location = New System.Drawing.Point(398, 82)
        Me.lblUoM2.Name = "lblUoM2"
        Me.lblUoM2.Size = New System.Drawing.Size(55, 13)
        Me.lblUoM2.TabIndex = 11
        Me.lblUoM2.Text = "Priced per"
        '
        'lblPrice
        '
        Me.lblPrice.AutoSize = True
        Me.lblPrice.Location = New System.Drawing.Point(271, 82)
        Me.lblPrice.Name = "lblPrice"
        Me.lblPrice.Size = New System.Drawing.Size(31, 13)
        Me.lblPrice.TabIndex = 11
        Me.lblPrice.Text = "Price"
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Location = New System.Drawing.Point(13, 104)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(60, 13)
        Me.lblDescription.TabIndex = 11
        Me.lblDescription.Text = "Description"
        '
        'lblCatNo
        '
        Me.lblCatNo.AutoSize = True
        Me.lblCatNo.Location = New System.Drawing.Point(234, 265)
        Me.lblCatNo.Name = "lblCatNo"
        Me.lblCatNo.Size = New System.Drawing.Size(140, 13)
        Me.lblCatNo.TabIndex = 11
        Me.lblCatNo.Text = "Supplier's catalogue number"
        '
        'lblUoM1
        '
        Me.lblUoM1.AutoSize = True
        Me.lblUoM1.Location = New System.Drawing.Point(144, 82)
        Me.lblUoM1.Name = "lblUoM1"
        Me.lblUoM1.Size = New System.Drawing.Size(30, 13)
        Me.lblUoM1.TabIndex = 11
        Me.lblUoM1.Text = "UoM"
        '
        'lblDocDelDateConf
        '
        Me.lblDocDelDateConf.AutoSize = True
        Me.lblDocDelDateConf.Location = New System.Drawing.Point(302, 20)
        Me.lblDocDelDateConf.Name = "lblDocDelDateConf"
        Me.lblDocDelDateConf.Size = New System.Drawing.Size(71, 13)
        Me.lblDocDelDateConf.TabIndex = 3
        Me.lblDocDelDateConf.Text = "Delivery Date"
        '
        'lblQty
        '
        Me.lblQty.AutoSize = True
        Me.lblQty.Location = New System.Drawing.Point(13, 82)
        Me.lblQty.Name = "lblQty"
        Me.lblQty.Size = New System.Drawing.Size(46, 13)
        Me.lblQty.TabIndex = 11
        Me.lblQty.Text = "Quantity"
        '
        'cboItems
        '
        Me.cboItems.BackColor = System.Drawing.Color.LightYellow
        Me.cboItems.FormattingEnabled = True
        Me.cboItems.Location = New System.Drawing.Point(16, 54)
        Me.cboItems.Name = "cboItems"
        Me.cboItems.Size = New System.Drawing.Size(282, 21)
        Me.cboItems.TabIndex = 2
        '
        'lblSelectItem
        '
        Me.lblSelectItem.AutoSize = True
        Me.lblSelectItem.Location = New System.Drawing.Point(13, 38)
        Me.lblSelectItem.Name = "lblSelectItem"
        Me.lblSelectItem.Size = New System.Drawing.Size(212, 13)
        Me.lblSelectItem.TabIndex = 9
        Me.lblSelectItem.Text = "Select an item, or click the search button ..."
        '
        'btnDeleteItem
        '
        Me.btnDeleteItem.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDeleteItem.ForeColor = System.Drawing.Color.Red
        Me.btnDeleteItem.Location = New System.Drawing.Point(178, 312)
        Me.btnDeleteItem.Name = "btnDeleteItem"
        Me.btnDeleteItem.Size = New System.Drawing.Size(75, 23)
        Me.btnDeleteItem.TabIndex = 21
        Me.btnDeleteItem.Text = "Delete"
        Me.btnDeleteItem.UseVisualStyleBackColor = True
        '
        'btnEditItem
        '
        Me.btnEditItem.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEditItem.ForeColor = System.Drawing.Color.Blue
        Me.btnEditItem.Location = New System.Drawing.Point(97, 312)
        Me.btnEditItem.Name = "btnEditItem"
        Me.btnEditItem.Size = New System.Drawing.Size(75, 23)
        Me.btnEditItem.TabIndex = 20
        Me.btnEditItem.Text = "Edit"
        Me.btnEditItem.UseVisualStyleBackColor = True
        '
        'btnAddItem
        '
        Me.btnAddItem.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddItem.ForeColor = System.Drawing.Color.Green
        Me.btnAddItem.Location = New System.Drawing.Point(16, 312)
        Me.btnAddItem.Name = "btnAddItem"
        Me.btnAddItem.Size = New System.Drawing.Size(75, 23)
        Me.btnAddItem.TabIndex = 19
        Me.btnAddItem.Text = "Add"
        Me.btnAddItem.UseVisualStyleBackColor = True
        '
        'btnSearch
        '
        Me.btnSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSearch.Location = New System.Drawing.Point(304, 52)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(69, 23)
        Me.btnSearch.TabIndex = 3
        Me.btnSearch.Text = "Search"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'txtRunTot
        '
        Me.txtRunTot.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRunTot.Location = New System.Drawing.Point(460, 54)
        Me.txtRunTot.Name = "txtRunTot"
        Me.txtRunTot.Size = New System.Drawing.Size(100, 20)
        Me.txtRunTot.TabIndex = 13
        Me.txtRunTot.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblRunTot
        '
        Me.lblRunTot.AutoSize = True
        Me.lblRunTot.Location = New System.Drawing.Point(380, 55)
        Me.lblRunTot.Name = "lblRunTot"
        Me.lblRunTot.Size = New System.Drawing.Size(74, 13)
        Me.lblRunTot.TabIndex = 1
        Me.lblRunTot.Text = "Running Total"
        '
        'chkGenOnly
        '
        Me.chkGenOnly.AutoSize = True
        Me.chkGenOnly.Location = New System.Drawing.Point(144, 19)
        Me.chkGenOnly.Name = "chkGenOnly"
        Me.chkGenOnly.Size = New System.Drawing.Size(115, 17)
        Me.chkGenOnly.TabIndex = 1
        Me.chkGenOnly.Text = "Generic Items Only"
        Me.chkGenOnly.UseVisualStyleBackColor = True
        '
        'chkDefItem
        '
        Me.chkDefItem.AutoSize = True
        Me.chkDefItem.Location = New System.Drawing.Point(16, 19)
        Me.chkDefItem.Name = "chkDefItem"
        Me.chkDefItem.Size = New System.Drawing.Size(122, 17)
        Me.chkDefItem.TabIndex = 0
        Me.chkDefItem.Text = "New/Unknown Item"
        Me.chkDefItem.UseVisualStyleBackColor = True
        '
        'gbWizComplete
        '
        Me.gbWizComplete.Controls.Add(Me.lblAdvice2)
        Me.gbWizComplete.Controls.Add(Me.lblFinish)
        Me.gbWizComplete.Controls.Add(Me.gbWizWhatNext)
        Me.gbWizComplete.Controls.Add(Me.lblAdvice1)
        Me.gbWizComplete.Location = New System.Drawing.Point(1178, 12)
        Me.gbWizComplete.Name = "gbWizComplete"
        Me.gbWizComplete.Size = New System.Drawing.Size(570, 350)
        Me.gbWizComplete.TabIndex = 6
        Me.gbWizComplete.TabStop = False
        Me.gbWizComplete.Text = "Complete the Requisition"
        '
        'lblAdvice2
        '
        Me.lblAdvice2.Location = New System.Drawing.Point(12, 20)
        Me.lblAdvice2.Name = "lblAdvice2"
        Me.lblAdvice2.Size = New System.Drawing.Size(313, 39)
        Me.lblAdvice2.TabIndex = 0
        Me.lblAdvice2.Text = "Your transfer request is now in Excel and will be sent to P-2/P-Ex automatically " & _
    "when you press ‘Finish’"
        '
        'lblFinish
        '
        Me.lblFinish.AutoSize = True
        Me.lblFinish.Location = New System.Drawing.Point(399, 300)
        Me.lblFinish.Name = "lblFinish"
        Me.lblFinish.Size = New System.Drawing.Size(95, 13)
        Me.lblFinish.TabIndex = 32
        Me.lblFinish.Text = "Now Click ""Finish"""
        '
        'gbWizWhatNext
        '
        Me.gbWizWhatNext.Controls.Add(Me.chkCheckStk)
        Me.gbWizWhatNext.Controls.Add(Me.chkLgeFormat)
        Me.gbWizWhatNext.Controls.Add(Me.chkShowPrintOptions)
        Me.gbWizWhatNext.Controls.Add(Me.chkRouteToBuyer)
        Me.gbWizWhatNext.Location = New System.Drawing.Point(6, 242)
        Me.gbWizWhatNext.Name = "gbWizWhatNext"
        Me.gbWizWhatNext.Size = New System.Drawing.Size(371, 84)
        Me.gbWizWhatNext.TabIndex = 2
        Me.gbWizWhatNext.TabStop = False
        Me.gbWizWhatNext.Text = "What happens next"
        '
        'chkCheckStk
        '
        Me.chkCheckStk.AutoSize = True
        Me.chkCheckStk.Location = New System.Drawing.Point(26, 54)
        Me.chkCheckStk.Name = "chkCheckStk"
        Me.chkCheckStk.Size = New System.Drawing.Size(88, 17)
        Me.chkCheckStk.TabIndex = 2
        Me.chkCheckStk.Text = "Check Stock"
        Me.chkCheckStk.UseVisualStyleBackColor = True
        '
        'chkLgeFormat
        '
        Me.chkLgeFormat.AutoSize = True
        Me.chkLgeFormat.Location = New System.Drawing.Point(26, 27)
        Me.chkLgeFormat.Name = "chkLgeFormat"
        Me.chkLgeFormat.Size = New System.Drawing.Size(108, 17)
        Me.chkLgeFormat.TabIndex = 0
        Me.chkLgeFormat.Text = "Large-format print"
        Me.chkLgeFormat.UseVisualStyleBackColor = True
        '
        'chkShowPrintOptions
        '
        Me.chkShowPrintOptions.AutoSize = True
        Me.chkShowPrintOptions.Location = New System.Drawing.Point(148, 54)
        Me.chkShowPrintOptions.Name = "chkShowPrintOptions"
        Me.chkShowPrintOptions.Size = New System.Drawing.Size(116, 17)
        Me.chkShowPrintOptions.TabIndex = 3
        Me.chkShowPrintOptions.Text = "Show Print Options"
        Me.chkShowPrintOptions.UseVisualStyleBackColor = True
        '
        'chkRouteToBuyer
        '
        Me.chkRouteToBuyer.AutoSize = True
        Me.chkRouteToBuyer.Location = New System.Drawing.Point(148, 27)
        Me.chkRouteToBuyer.Name = "chkRouteToBuyer"
        Me.chkRouteToBuyer.Size = New System.Drawing.Size(206, 17)
        Me.chkRouteToBuyer.TabIndex = 1
        Me.chkRouteToBuyer.Text = "Close file and route to buyer for pricing"
        Me.chkRouteToBuyer.UseVisualStyleBackColor = True
        '
        'lblAdvice1
        '
        Me.lblAdvice1.Location = New System.Drawing.Point(12, 20)
        Me.lblAdvice1.Name = "lblAdvice1"
        Me.lblAdvice1.Size = New System.Drawing.Size(419, 181)
        Me.lblAdvice1.TabIndex = 1
        Me.lblAdvice1.Text = resources.GetString("lblAdvice1.Text")
        '
        'cboTasks
        '
        Me.cboTasks.FormattingEnabled = True
        Me.cboTasks.Location = New System.Drawing.Point(16, 19)
        Me.cboTasks.Name = "cboTasks"
        Me.cboTasks.Size = New System.Drawing.Size(434, 21)
        Me.cboTasks.TabIndex = 0
        '
        'chkRef1
        '
        Me.chkRef1.AutoSize = True
        Me.chkRef1.Location = New System.Drawing.Point(600, 736)
        Me.chkRef1.Name = "chkRef1"
        Me.chkRef1.Size = New System.Drawing.Size(49, 17)
        Me.chkRef1.TabIndex = 30
        Me.chkRef1.Text = "Ref1"
        Me.chkRef1.UseVisualStyleBackColor = True
        '
        'chkRef2
        '
        Me.chkRef2.AutoSize = True
        Me.chkRef2.Location = New System.Drawing.Point(600, 760)
        Me.chkRef2.Name = "chkRef2"
        Me.chkRef2.Size = New System.Drawing.Size(49, 17)
        Me.chkRef2.TabIndex = 30
        Me.chkRef2.Text = "Ref2"
        Me.chkRef2.UseVisualStyleBackColor = True
        '
        'chkRef3
        '
        Me.chkRef3.AutoSize = True
        Me.chkRef3.Location = New System.Drawing.Point(600, 783)
        Me.chkRef3.Name = "chkRef3"
        Me.chkRef3.Size = New System.Drawing.Size(49, 17)
        Me.chkRef3.TabIndex = 30
        Me.chkRef3.Text = "Ref3"
        Me.chkRef3.UseVisualStyleBackColor = True
        '
        'chkRef4
        '
        Me.chkRef4.AutoSize = True
        Me.chkRef4.Location = New System.Drawing.Point(600, 806)
        Me.chkRef4.Name = "chkRef4"
        Me.chkRef4.Size = New System.Drawing.Size(49, 17)
        Me.chkRef4.TabIndex = 30
        Me.chkRef4.Text = "Ref4"
        Me.chkRef4.UseVisualStyleBackColor = True
        '
        'chkRef5
        '
        Me.chkRef5.AutoSize = True
        Me.chkRef5.Location = New System.Drawing.Point(600, 829)
        Me.chkRef5.Name = "chkRef5"
        Me.chkRef5.Size = New System.Drawing.Size(49, 17)
        Me.chkRef5.TabIndex = 30
        Me.chkRef5.Text = "Ref5"
        Me.chkRef5.UseVisualStyleBackColor = True
        '
        'chkRef6
        '
        Me.chkRef6.AutoSize = True
        Me.chkRef6.Location = New System.Drawing.Point(600, 852)
        Me.chkRef6.Name = "chkRef6"
        Me.chkRef6.Size = New System.Drawing.Size(49, 17)
        Me.chkRef6.TabIndex = 30
        Me.chkRef6.Text = "Ref6"
        Me.chkRef6.UseVisualStyleBackColor = True
        '
        'gbWizTransfer
        '
        Me.gbWizTransfer.Controls.Add(Me.lblNext5)
        Me.gbWizTransfer.Controls.Add(Me.cmdDeleteItem2)
        Me.gbWizTransfer.Controls.Add(Me.cmdAddItem2)
        Me.gbWizTransfer.Controls.Add(Me.lstTransferGroups2)
        Me.gbWizTransfer.Controls.Add(Me.lstTransferItems)
        Me.gbWizTransfer.Controls.Add(Me.lstTransferGroups1)
        Me.gbWizTransfer.Controls.Add(Me.txtQtyTF)
        Me.gbWizTransfer.Controls.Add(Me.lblUoMTF)
        Me.gbWizTransfer.Controls.Add(Me.lblQtyTF)
        Me.gbWizTransfer.Controls.Add(Me.txtFindItem)
        Me.gbWizTransfer.Controls.Add(Me.lblFindItem)
        Me.gbWizTransfer.Location = New System.Drawing.Point(1178, 370)
        Me.gbWizTransfer.Name = "gbWizTransfer"
        Me.gbWizTransfer.Size = New System.Drawing.Size(570, 350)
        Me.gbWizTransfer.TabIndex = 7
        Me.gbWizTransfer.TabStop = False
        Me.gbWizTransfer.Text = "Select items to transfer"
        '
        'lblNext5
        '
        Me.lblNext5.AutoSize = True
        Me.lblNext5.Location = New System.Drawing.Point(178, 317)
        Me.lblNext5.Name = "lblNext5"
        Me.lblNext5.Size = New System.Drawing.Size(223, 13)
        Me.lblNext5.TabIndex = 32
        Me.lblNext5.Text = "When you've added all your items, click 'Next'"
        '
        'cmdDeleteItem2
        '
        Me.cmdDeleteItem2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDeleteItem2.ForeColor = System.Drawing.Color.Red
        Me.cmdDeleteItem2.Location = New System.Drawing.Point(97, 312)
        Me.cmdDeleteItem2.Name = "cmdDeleteItem2"
        Me.cmdDeleteItem2.Size = New System.Drawing.Size(75, 23)
        Me.cmdDeleteItem2.TabIndex = 6
        Me.cmdDeleteItem2.Text = "Delete"
        Me.cmdDeleteItem2.UseVisualStyleBackColor = True
        '
        'cmdAddItem2
        '
        Me.cmdAddItem2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAddItem2.ForeColor = System.Drawing.Color.Green
        Me.cmdAddItem2.Location = New System.Drawing.Point(16, 312)
        Me.cmdAddItem2.Name = "cmdAddItem2"
        Me.cmdAddItem2.Size = New System.Drawing.Size(75, 23)
        Me.cmdAddItem2.TabIndex = 5
        Me.cmdAddItem2.Text = "Add"
        Me.cmdAddItem2.UseVisualStyleBackColor = True
        '
        'lstTransferGroups2
        '
        Me.lstTransferGroups2.FormattingEnabled = True
        Me.lstTransferGroups2.Location = New System.Drawing.Point(141, 43)
        Me.lstTransferGroups2.Name = "lstTransferGroups2"
        Me.lstTransferGroups2.Size = New System.Drawing.Size(120, 225)
        Me.lstTransferGroups2.TabIndex = 2
        '
        'lstTransferItems
        '
        Me.lstTransferItems.BackColor = System.Drawing.Color.LemonChiffon
        Me.lstTransferItems.FormattingEnabled = True
        Me.lstTransferItems.Location = New System.Drawing.Point(267, 40)
        Me.lstTransferItems.Name = "lstTransferItems"
        Me.lstTransferItems.Size = New System.Drawing.Size(227, 225)
        Me.lstTransferItems.TabIndex = 3
        '
        'lstTransferGroups1
        '
        Me.lstTransferGroups1.FormattingEnabled = True
        Me.lstTransferGroups1.Location = New System.Drawing.Point(15, 43)
        Me.lstTransferGroups1.Name = "lstTransferGroups1"
        Me.lstTransferGroups1.Size = New System.Drawing.Size(120, 225)
        Me.lstTransferGroups1.TabIndex = 1
        '
        'txtQtyTF
        '
        Me.txtQtyTF.Location = New System.Drawing.Point(69, 284)
        Me.txtQtyTF.Name = "txtQtyTF"
        Me.txtQtyTF.Size = New System.Drawing.Size(100, 20)
        Me.txtQtyTF.TabIndex = 4
        Me.txtQtyTF.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblUoMTF
        '
        Me.lblUoMTF.AutoSize = True
        Me.lblUoMTF.Location = New System.Drawing.Point(175, 287)
        Me.lblUoMTF.Name = "lblUoMTF"
        Me.lblUoMTF.Size = New System.Drawing.Size(35, 13)
        Me.lblUoMTF.TabIndex = 3
        Me.lblUoMTF.Text = "UoMs"
        '
        'lblQtyTF
        '
        Me.lblQtyTF.AutoSize = True
        Me.lblQtyTF.Location = New System.Drawing.Point(12, 289)
        Me.lblQtyTF.Name = "lblQtyTF"
        Me.lblQtyTF.Size = New System.Drawing.Size(51, 13)
        Me.lblQtyTF.TabIndex = 3
        Me.lblQtyTF.Text = "Enter Qty"
        '
        'txtFindItem
        '
        Me.txtFindItem.Location = New System.Drawing.Point(113, 15)
        Me.txtFindItem.Name = "txtFindItem"
        Me.txtFindItem.Size = New System.Drawing.Size(100, 20)
        Me.txtFindItem.TabIndex = 0
        Me.txtFindItem.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblFindItem
        '
        Me.lblFindItem.AutoSize = True
        Me.lblFindItem.Location = New System.Drawing.Point(12, 20)
        Me.lblFindItem.Name = "lblFindItem"
        Me.lblFindItem.Size = New System.Drawing.Size(95, 13)
        Me.lblFindItem.TabIndex = 3
        Me.lblFindItem.Text = "Search description"
        '
        'gbWizTasks
        '
        Me.gbWizTasks.Controls.Add(Me.chkTaskComments)
        Me.gbWizTasks.Controls.Add(Me.cboTasks)
        Me.gbWizTasks.Location = New System.Drawing.Point(1178, 726)
        Me.gbWizTasks.Name = "gbWizTasks"
        Me.gbWizTasks.Size = New System.Drawing.Size(570, 240)
        Me.gbWizTasks.TabIndex = 8
        Me.gbWizTasks.TabStop = False
        Me.gbWizTasks.Text = "Select items for a task"
        '
        'chkTaskComments
        '
        Me.chkTaskComments.AutoSize = True
        Me.chkTaskComments.Location = New System.Drawing.Point(16, 48)
        Me.chkTaskComments.Name = "chkTaskComments"
        Me.chkTaskComments.Size = New System.Drawing.Size(182, 17)
        Me.chkTaskComments.TabIndex = 1
        Me.chkTaskComments.Text = "Add task name to item comments"
        Me.chkTaskComments.UseVisualStyleBackColor = True
        '
        'frmWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(1684, 1028)
        Me.Controls.Add(Me.gbWizTasks)
        Me.Controls.Add(Me.gbWizTransfer)
        Me.Controls.Add(Me.chkRef6)
        Me.Controls.Add(Me.chkRef5)
        Me.Controls.Add(Me.chkRef4)
        Me.Controls.Add(Me.chkRef3)
        Me.Controls.Add(Me.chkRef2)
        Me.Controls.Add(Me.chkRef1)
        Me.Controls.Add(Me.gbWizInfo)
        Me.Controls.Add(Me.gbWizType)
        Me.Controls.Add(Me.lblNext1)
        Me.Controls.Add(Me.gbWizEssentials)
        Me.Controls.Add(Me.gbWizSupplier)
        Me.Controls.Add(Me.gbWizItems)
        Me.Controls.Add(Me.gbWizComments)
        Me.Controls.Add(Me.gbWizComplete)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmWizard"
        Me.Text = ""
        Me.WebHelpURL = ""
        Me.Controls.SetChildIndex(Me.gbWizComplete, 0)
        Me.Controls.SetChildIndex(Me.gbWizComments, 0)
        Me.Controls.SetChildIndex(Me.gbWizItems, 0)
        Me.Controls.SetChildIndex(Me.gbWizSupplier, 0)
        Me.Controls.SetChildIndex(Me.gbWizEssentials, 0)
        Me.Controls.SetChildIndex(Me.lblNext1, 0)
        Me.Controls.SetChildIndex(Me.gbWizType, 0)
        Me.Controls.SetChildIndex(Me.gbWizInfo, 0)
        Me.Controls.SetChildIndex(Me.chkRef1, 0)
        Me.Controls.SetChildIndex(Me.chkRef2, 0)
        Me.Controls.SetChildIndex(Me.chkRef3, 0)
        Me.Controls.SetChildIndex(Me.chkRef4, 0)
        Me.Controls.SetChildIndex(Me.chkRef5, 0)
        Me.Controls.SetChildIndex(Me.chkRef6, 0)
        Me.Controls.SetChildIndex(Me.gbWizTransfer, 0)
        Me.Controls.SetChildIndex(Me.gbWizTasks, 0)
        Me.gbWizInfo.ResumeLayout(False)
        Me.gbWizInfo.PerformLayout()
        Me.gbWizType.ResumeLayout(False)
        Me.gbWizType.PerformLayout()
        Me.gbWizEssentials.ResumeLayout(False)
        Me.gbWizEssentials.PerformLayout()
        Me.gbWizComments.ResumeLayout(False)
        Me.gbWizComments.PerformLayout()
        Me.gbWizSupplier.ResumeLayout(False)
        Me.gbWizSupplier.PerformLayout()
        Me.gbWizSupplierSub.ResumeLayout(False)
        Me.gbWizSupplierSub.PerformLayout()
        Me.gbWizItems.ResumeLayout(False)
        Me.gbWizItems.PerformLayout()
        Me.gbWizComplete.ResumeLayout(False)
        Me.gbWizComplete.PerformLayout()
        Me.gbWizWhatNext.ResumeLayout(False)
        Me.gbWizWhatNext.PerformLayout()
        Me.gbWizTransfer.ResumeLayout(False)
        Me.gbWizTransfer.PerformLayout()
        Me.gbWizTasks.ResumeLayout(False)
        Me.gbWizTasks.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
