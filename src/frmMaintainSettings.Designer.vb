<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMaintainSettings
    Inherits FenbeNix.Net.frmMasterDialog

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMaintainSettings))
        Me.tcMain = New System.Windows.Forms.TabControl()
        Me.tpPurchasing = New System.Windows.Forms.TabPage()
        Me.chkUseTransfers = New System.Windows.Forms.CheckBox()
        Me.chkUseTasks = New System.Windows.Forms.CheckBox()
        Me.gbItems = New System.Windows.Forms.GroupBox()
        Me.rbItemsB = New System.Windows.Forms.RadioButton()
        Me.rbItemsS = New System.Windows.Forms.RadioButton()
        Me.rbItemsP = New System.Windows.Forms.RadioButton()
        Me.cboDefaultItem = New System.Windows.Forms.ComboBox()
        Me.lblDefaultItem = New System.Windows.Forms.Label()
        Me.chkPreventUomEvents = New System.Windows.Forms.CheckBox()
        Me.chkAllowPriceUom = New System.Windows.Forms.CheckBox()
        Me.chkAllowAdvancedSearch = New System.Windows.Forms.CheckBox()
        Me.chkUseItemOptions = New System.Windows.Forms.CheckBox()
        Me.chkCatalogueNoMandatory = New System.Windows.Forms.CheckBox()
        Me.txtPurchEmail = New System.Windows.Forms.TextBox()
        Me.lblPurchEmail = New System.Windows.Forms.Label()
        Me.txtDefLeadTime = New System.Windows.Forms.TextBox()
        Me.lblDefLeadTime = New System.Windows.Forms.Label()
        Me.cboRefForUserRef = New System.Windows.Forms.ComboBox()
        Me.lblRefForUserRef = New System.Windows.Forms.Label()
        Me.cboRefForDelyClass = New System.Windows.Forms.ComboBox()
        Me.lblRefForDelyClass = New System.Windows.Forms.Label()
        Me.cboRefForRequisitioner = New System.Windows.Forms.ComboBox()
        Me.lblRefForRequisitioner = New System.Windows.Forms.Label()
        Me.cboTemplateNoU = New System.Windows.Forms.ComboBox()
        Me.lblTemplateNoP2 = New System.Windows.Forms.Label()
        Me.lblTemplateNoU = New System.Windows.Forms.Label()
        Me.cboTemplateNoP2 = New System.Windows.Forms.ComboBox()
        Me.cboTemplateNoP = New System.Windows.Forms.ComboBox()
        Me.lblTemplateNoP = New System.Windows.Forms.Label()
        Me.tpFinancial = New System.Windows.Forms.TabPage()
        Me.txtDeptFilter = New System.Windows.Forms.TextBox()
        Me.lblDeptFilter = New System.Windows.Forms.Label()
        Me.txtFdLimit = New System.Windows.Forms.TextBox()
        Me.lblFdLimit = New System.Windows.Forms.Label()
        Me.gbBudgets = New System.Windows.Forms.GroupBox()
        Me.chkUseBudget = New System.Windows.Forms.CheckBox()
        Me.cboBudgetTrantype = New System.Windows.Forms.ComboBox()
        Me.cboFinanceTrantype = New System.Windows.Forms.ComboBox()
        Me.lblBudgetTrantype = New System.Windows.Forms.Label()
        Me.lblFinanceTrantype = New System.Windows.Forms.Label()
        Me.cboDefaultAccount = New System.Windows.Forms.ComboBox()
        Me.lblDefaultAccount = New System.Windows.Forms.Label()
        Me.cboLedger = New System.Windows.Forms.ComboBox()
        Me.lblLedger = New System.Windows.Forms.Label()
        Me.tcMain.SuspendLayout()
        Me.tpPurchasing.SuspendLayout()
        Me.gbItems.SuspendLayout()
        Me.tpFinancial.SuspendLayout()
        Me.gbBudgets.SuspendLayout()
        Me.SuspendLayout()
        '
        'tcMain
        '
        Me.tcMain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tcMain.Controls.Add(Me.tpPurchasing)
        Me.tcMain.Controls.Add(Me.tpFinancial)
        Me.tcMain.Location = New System.Drawing.Point(12, 50)
        Me.tcMain.Name = "tcMain"
        Me.tcMain.SelectedIndex = 0
        Me.tcMain.Size = New System.Drawing.Size(575, 375)
        Me.tcMain.TabIndex = 0
        '
        'tpPurchasing
        '
        Me.tpPurchasing.Controls.Add(Me.chkUseTransfers)
        Me.tpPurchasing.Controls.Add(Me.chkUseTasks)
        Me.tpPurchasing.Controls.Add(Me.gbItems)
        Me.tpPurchasing.Controls.Add(Me.chkPreventUomEvents)
        Me.tpPurchasing.Controls.Add(Me.chkAllowPriceUom)
        Me.tpPurchasing.Controls.Add(Me.chkAllowAdvancedSearch)
        Me.tpPurchasing.Controls.Add(Me.chkUseItemOptions)
        Me.tpPurchasing.Controls.Add(Me.chkCatalogueNoMandatory)
        Me.tpPurchasing.Controls.Add(Me.txtPurchEmail)
        Me.tpPurchasing.Controls.Add(Me.lblPurchEmail)
        Me.tpPurchasing.Controls.Add(Me.txtDefLeadTime)
        Me.tpPurchasing.Controls.Add(Me.lblDefLeadTime)
        Me.tpPurchasing.Controls.Add(Me.cboRefForUserRef)
        Me.tpPurchasing.Controls.Add(Me.lblRefForUserRef)
        Me.tpPurchasing.Controls.Add(Me.cboRefForDelyClass)
        Me.tpPurchasing.Controls.Add(Me.lblRefForDelyClass)
        Me.tpPurchasing.Controls.Add(Me.cboRefForRequisitioner)
        Me.tpPurchasing.Controls.Add(Me.lblRefForRequisitioner)
        Me.tpPurchasing.Controls.Add(Me.cboTemplateNoU)
        Me.tpPurchasing.Controls.Add(Me.lblTemplateNoP2)
        Me.tpPurchasing.Controls.Add(Me.lblTemplateNoU)
        Me.tpPurchasing.Controls.Add(Me.cboTemplateNoP2)
        Me.tpPurchasing.Controls.Add(Me.cboTemplateNoP)
        Me.tpPurchasing.Controls.Add(Me.lblTemplateNoP)
        Me.tpPurchasing.Location = New System.Drawing.Point(4, 22)
        Me.tpPurchasing.Name = "tpPurchasing"
        Me.tpPurchasing.Padding = New System.Windows.Forms.Padding(3)
        Me.tpPurchasing.Size = New System.Drawing.Size(567, 349)
        Me.tpPurchasing.TabIndex = 0
        Me.tpPurchasing.Text = "Purchasing"
        Me.tpPurchasing.UseVisualStyleBackColor = True
        '
        'chkUseTransfers
        '
        Me.chkUseTransfers.AutoSize = True
        Me.chkUseTransfers.Location = New System.Drawing.Point(434, 101)
        Me.chkUseTransfers.Name = "chkUseTransfers"
        Me.chkUseTransfers.Size = New System.Drawing.Size(88, 17)
        Me.chkUseTransfers.TabIndex = 4
        Me.chkUseTransfers.Text = "Use transfers"
        Me.chkUseTransfers.UseVisualStyleBackColor = True
        '
        'chkUseTasks
        '
        Me.chkUseTasks.AutoSize = True
        Me.chkUseTasks.Location = New System.Drawing.Point(434, 124)
        Me.chkUseTasks.Name = "chkUseTasks"
        Me.chkUseTasks.Size = New System.Drawing.Size(73, 17)
        Me.chkUseTasks.TabIndex = 5
        Me.chkUseTasks.Text = "Use tasks"
        Me.chkUseTasks.UseVisualStyleBackColor = True
        '
        'gbItems
        '
        Me.gbItems.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbItems.Controls.Add(Me.rbItemsB)
        Me.gbItems.Controls.Add(Me.rbItemsS)
        Me.gbItems.Controls.Add(Me.rbItemsP)
        Me.gbItems.Controls.Add(Me.cboDefaultItem)
        Me.gbItems.Controls.Add(Me.lblDefaultItem)
        Me.gbItems.Location = New System.Drawing.Point(15, 92)
        Me.gbItems.Name = "gbItems"
        Me.gbItems.Size = New System.Drawing.Size(405, 100)
        Me.gbItems.TabIndex = 3
        Me.gbItems.TabStop = False
        Me.gbItems.Text = "Set options about which items to retrieve"
        '
        'rbItemsB
        '
        Me.rbItemsB.AutoSize = True
        Me.rbItemsB.Location = New System.Drawing.Point(210, 20)
        Me.rbItemsB.Name = "rbItemsB"
        Me.rbItemsB.Size = New System.Drawing.Size(47, 17)
        Me.rbItemsB.TabIndex = 2
        Me.rbItemsB.TabStop = True
        Me.rbItemsB.Text = "Both"
        Me.rbItemsB.UseVisualStyleBackColor = True
        '
        'rbItemsS
        '
        Me.rbItemsS.AutoSize = True
        Me.rbItemsS.Location = New System.Drawing.Point(120, 20)
        Me.rbItemsS.Name = "rbItemsS"
        Me.rbItemsS.Size = New System.Drawing.Size(80, 17)
        Me.rbItemsS.TabIndex = 1
        Me.rbItemsS.TabStop = True
        Me.rbItemsS.Text = "Stock items"
        Me.rbItemsS.UseVisualStyleBackColor = True
        '
        'rbItemsP
        '
        Me.rbItemsP.AutoSize = True
        Me.rbItemsP.Location = New System.Drawing.Point(12, 20)
        Me.rbItemsP.Name = "rbItemsP"
        Me.rbItemsP.Size = New System.Drawing.Size(101, 17)
        Me.rbItemsP.TabIndex = 0
        Me.rbItemsP.TabStop = True
        Me.rbItemsP.Text = "Non stock items"
        Me.rbItemsP.UseVisualStyleBackColor = True
        '
        'cboDefaultItem
        '
        Me.cboDefaultItem.FormattingEnabled = True
        Me.cboDefaultItem.Location = New System.Drawing.Point(12, 67)
        Me.cboDefaultItem.Name = "cboDefaultItem"
        Me.cboDefaultItem.Size = New System.Drawing.Size(378, 21)
        Me.cboDefaultItem.TabIndex = 3
        '
        'lblDefaultItem
        '
        Me.lblDefaultItem.AutoSize = True
        Me.lblDefaultItem.Location = New System.Drawing.Point(12, 49)
        Me.lblDefaultItem.Name = "lblDefaultItem"
        Me.lblDefaultItem.Size = New System.Drawing.Size(157, 13)
        Me.lblDefaultItem.TabIndex = 0
        Me.lblDefaultItem.Text = "Default item for when unknown:"
        '
        'chkPreventUomEvents
        '
        Me.chkPreventUomEvents.AutoSize = True
        Me.chkPreventUomEvents.Location = New System.Drawing.Point(353, 287)
        Me.chkPreventUomEvents.Name = "chkPreventUomEvents"
        Me.chkPreventUomEvents.Size = New System.Drawing.Size(205, 17)
        Me.chkPreventUomEvents.TabIndex = 15
        Me.chkPreventUomEvents.Text = "Prevent calculation on changing UoM"
        Me.chkPreventUomEvents.UseVisualStyleBackColor = True
        '
        'chkAllowPriceUom
        '
        Me.chkAllowPriceUom.AutoSize = True
        Me.chkAllowPriceUom.Location = New System.Drawing.Point(353, 267)
        Me.chkAllowPriceUom.Name = "chkAllowPriceUom"
        Me.chkAllowPriceUom.Size = New System.Drawing.Size(192, 17)
        Me.chkAllowPriceUom.TabIndex = 14
        Me.chkAllowPriceUom.Text = "Allow use of price-only UoM lookup"
        Me.chkAllowPriceUom.UseVisualStyleBackColor = True
        '
        'chkAllowAdvancedSearch
        '
        Me.chkAllowAdvancedSearch.AutoSize = True
        Me.chkAllowAdvancedSearch.Location = New System.Drawing.Point(353, 247)
        Me.chkAllowAdvancedSearch.Name = "chkAllowAdvancedSearch"
        Me.chkAllowAdvancedSearch.Size = New System.Drawing.Size(169, 17)
        Me.chkAllowAdvancedSearch.TabIndex = 13
        Me.chkAllowAdvancedSearch.Text = "Allow use of advanced search"
        Me.chkAllowAdvancedSearch.UseVisualStyleBackColor = True
        '
        'chkUseItemOptions
        '
        Me.chkUseItemOptions.AutoSize = True
        Me.chkUseItemOptions.Location = New System.Drawing.Point(353, 227)
        Me.chkUseItemOptions.Name = "chkUseItemOptions"
        Me.chkUseItemOptions.Size = New System.Drawing.Size(178, 17)
        Me.chkUseItemOptions.TabIndex = 12
        Me.chkUseItemOptions.Text = "Allow Supplier items/item groups"
        Me.chkUseItemOptions.UseVisualStyleBackColor = True
        '
        'chkCatalogueNoMandatory
        '
        Me.chkCatalogueNoMandatory.AutoSize = True
        Me.chkCatalogueNoMandatory.Location = New System.Drawing.Point(353, 206)
        Me.chkCatalogueNoMandatory.Name = "chkCatalogueNoMandatory"
        Me.chkCatalogueNoMandatory.Size = New System.Drawing.Size(143, 17)
        Me.chkCatalogueNoMandatory.TabIndex = 11
        Me.chkCatalogueNoMandatory.Text = "Catalogue No mandatory"
        Me.chkCatalogueNoMandatory.UseVisualStyleBackColor = True
        '
        'txtPurchEmail
        '
        Me.txtPurchEmail.Location = New System.Drawing.Point(221, 312)
        Me.txtPurchEmail.MaxLength = 80
        Me.txtPurchEmail.Name = "txtPurchEmail"
        Me.txtPurchEmail.Size = New System.Drawing.Size(314, 20)
        Me.txtPurchEmail.TabIndex = 10
        '
        'lblPurchEmail
        '
        Me.lblPurchEmail.AutoSize = True
        Me.lblPurchEmail.Location = New System.Drawing.Point(12, 315)
        Me.lblPurchEmail.Name = "lblPurchEmail"
        Me.lblPurchEmail.Size = New System.Drawing.Size(183, 13)
        Me.lblPurchEmail.TabIndex = 2
        Me.lblPurchEmail.Text = "Purchasing department email address"
        '
        'txtDefLeadTime
        '
        Me.txtDefLeadTime.Location = New System.Drawing.Point(221, 204)
        Me.txtDefLeadTime.MaxLength = 4
        Me.txtDefLeadTime.Name = "txtDefLeadTime"
        Me.txtDefLeadTime.Size = New System.Drawing.Size(100, 20)
        Me.txtDefLeadTime.TabIndex = 6
        '
        'lblDefLeadTime
        '
        Me.lblDefLeadTime.AutoSize = True
        Me.lblDefLeadTime.Location = New System.Drawing.Point(12, 207)
        Me.lblDefLeadTime.Name = "lblDefLeadTime"
        Me.lblDefLeadTime.Size = New System.Drawing.Size(159, 13)
        Me.lblDefLeadTime.TabIndex = 2
        Me.lblDefLeadTime.Text = "Default delivery lead time (days):"
        '
        'cboRefForUserRef
        '
        Me.cboRefForUserRef.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRefForUserRef.FormattingEnabled = True
        Me.cboRefForUserRef.Location = New System.Drawing.Point(221, 285)
        Me.cboRefForUserRef.Name = "cboRefForUserRef"
        Me.cboRefForUserRef.Size = New System.Drawing.Size(100, 21)
        Me.cboRefForUserRef.TabIndex = 9
        '
        'lblRefForUserRef
        '
        Me.lblRefForUserRef.AutoSize = True
        Me.lblRefForUserRef.Location = New System.Drawing.Point(12, 288)
        Me.lblRefForUserRef.Name = "lblRefForUserRef"
        Me.lblRefForUserRef.Size = New System.Drawing.Size(180, 13)
        Me.lblRefForUserRef.TabIndex = 0
        Me.lblRefForUserRef.Text = "Reference Field used for User's Ref:"
        '
        'cboRefForDelyClass
        '
        Me.cboRefForDelyClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRefForDelyClass.FormattingEnabled = True
        Me.cboRefForDelyClass.Location = New System.Drawing.Point(221, 258)
        Me.cboRefForDelyClass.Name = "cboRefForDelyClass"
        Me.cboRefForDelyClass.Size = New System.Drawing.Size(100, 21)
        Me.cboRefForDelyClass.TabIndex = 8
        '
        'lblRefForDelyClass
        '
        Me.lblRefForDelyClass.AutoSize = True
        Me.lblRefForDelyClass.Location = New System.Drawing.Point(12, 261)
        Me.lblRefForDelyClass.Name = "lblRefForDelyClass"
        Me.lblRefForDelyClass.Size = New System.Drawing.Size(194, 13)
        Me.lblRefForDelyClass.TabIndex = 0
        Me.lblRefForDelyClass.Text = "Reference Field used as Delivery Class:"
        '
        'cboRefForRequisitioner
        '
        Me.cboRefForRequisitioner.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRefForRequisitioner.FormattingEnabled = True
        Me.cboRefForRequisitioner.Location = New System.Drawing.Point(221, 231)
        Me.cboRefForRequisitioner.Name = "cboRefForRequisitioner"
        Me.cboRefForRequisitioner.Size = New System.Drawing.Size(100, 21)
        Me.cboRefForRequisitioner.TabIndex = 7
        '
        'lblRefForRequisitioner
        '
        Me.lblRefForRequisitioner.AutoSize = True
        Me.lblRefForRequisitioner.Location = New System.Drawing.Point(12, 234)
        Me.lblRefForRequisitioner.Name = "lblRefForRequisitioner"
        Me.lblRefForRequisitioner.Size = New System.Drawing.Size(193, 13)
        Me.lblRefForRequisitioner.TabIndex = 0
        Me.lblRefForRequisitioner.Text = "Reference Field used as 'Requisitioner':"
        '
        'cboTemplateNoU
        '
        Me.cboTemplateNoU.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTemplateNoU.FormattingEnabled = True
        Me.cboTemplateNoU.Location = New System.Drawing.Point(281, 36)
        Me.cboTemplateNoU.Name = "cboTemplateNoU"
        Me.cboTemplateNoU.Size = New System.Drawing.Size(254, 21)
        Me.cboTemplateNoU.TabIndex = 1
        '
        'lblTemplateNoP2
        '
        Me.lblTemplateNoP2.AutoSize = True
        Me.lblTemplateNoP2.Location = New System.Drawing.Point(12, 66)
        Me.lblTemplateNoP2.Name = "lblTemplateNoP2"
        Me.lblTemplateNoP2.Size = New System.Drawing.Size(236, 13)
        Me.lblTemplateNoP2.TabIndex = 0
        Me.lblTemplateNoP2.Text = "Select a requisition template for fresh food orders"
        '
        'lblTemplateNoU
        '
        Me.lblTemplateNoU.AutoSize = True
        Me.lblTemplateNoU.Location = New System.Drawing.Point(278, 17)
        Me.lblTemplateNoU.Name = "lblTemplateNoU"
        Me.lblTemplateNoU.Size = New System.Drawing.Size(210, 13)
        Me.lblTemplateNoU.TabIndex = 0
        Me.lblTemplateNoU.Text = "...and an unpriced one for task based reqs."
        '
        'cboTemplateNoP2
        '
        Me.cboTemplateNoP2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTemplateNoP2.FormattingEnabled = True
        Me.cboTemplateNoP2.Location = New System.Drawing.Point(281, 63)
        Me.cboTemplateNoP2.Name = "cboTemplateNoP2"
        Me.cboTemplateNoP2.Size = New System.Drawing.Size(254, 21)
        Me.cboTemplateNoP2.TabIndex = 2
        '
        'cboTemplateNoP
        '
        Me.cboTemplateNoP.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTemplateNoP.FormattingEnabled = True
        Me.cboTemplateNoP.Location = New System.Drawing.Point(15, 36)
        Me.cboTemplateNoP.Name = "cboTemplateNoP"
        Me.cboTemplateNoP.Size = New System.Drawing.Size(254, 21)
        Me.cboTemplateNoP.TabIndex = 0
        '
        'lblTemplateNoP
        '
        Me.lblTemplateNoP.AutoSize = True
        Me.lblTemplateNoP.Location = New System.Drawing.Point(12, 20)
        Me.lblTemplateNoP.Name = "lblTemplateNoP"
        Me.lblTemplateNoP.Size = New System.Drawing.Size(180, 13)
        Me.lblTemplateNoP.TabIndex = 0
        Me.lblTemplateNoP.Text = "Select a priced requisition template..."
        '
        'tpFinancial
        '
        Me.tpFinancial.Controls.Add(Me.txtDeptFilter)
        Me.tpFinancial.Controls.Add(Me.lblDeptFilter)
        Me.tpFinancial.Controls.Add(Me.txtFdLimit)
        Me.tpFinancial.Controls.Add(Me.lblFdLimit)
        Me.tpFinancial.Controls.Add(Me.gbBudgets)
        Me.tpFinancial.Controls.Add(Me.cboDefaultAccount)
        Me.tpFinancial.Controls.Add(Me.lblDefaultAccount)
        Me.tpFinancial.Controls.Add(Me.cboLedger)
        Me.tpFinancial.Controls.Add(Me.lblLedger)
        Me.tpFinancial.Location = New System.Drawing.Point(4, 22)
        Me.tpFinancial.Name = "tpFinancial"
        Me.tpFinancial.Padding = New System.Windows.Forms.Padding(3)
        Me.tpFinancial.Size = New System.Drawing.Size(567, 349)
        Me.tpFinancial.TabIndex = 1
        Me.tpFinancial.Text = "Financial"
        Me.tpFinancial.UseVisualStyleBackColor = True
        '
        'txtDeptFilter
        '
        Me.txtDeptFilter.Location = New System.Drawing.Point(266, 134)
        Me.txtDeptFilter.MaxLength = 20
        Me.txtDeptFilter.Name = "txtDeptFilter"
        Me.txtDeptFilter.Size = New System.Drawing.Size(100, 20)
        Me.txtDeptFilter.TabIndex = 3
        '
        'lblDeptFilter
        '
        Me.lblDeptFilter.AutoSize = True
        Me.lblDeptFilter.Location = New System.Drawing.Point(12, 137)
        Me.lblDeptFilter.Name = "lblDeptFilter"
        Me.lblDeptFilter.Size = New System.Drawing.Size(198, 13)
        Me.lblDeptFilter.TabIndex = 7
        Me.lblDeptFilter.Text = "Only allow department codes containing:"
        '
        'txtFdLimit
        '
        Me.txtFdLimit.Location = New System.Drawing.Point(266, 108)
        Me.txtFdLimit.MaxLength = 12
        Me.txtFdLimit.Name = "txtFdLimit"
        Me.txtFdLimit.Size = New System.Drawing.Size(100, 20)
        Me.txtFdLimit.TabIndex = 2
        '
        'lblFdLimit
        '
        Me.lblFdLimit.AutoSize = True
        Me.lblFdLimit.Location = New System.Drawing.Point(12, 111)
        Me.lblFdLimit.Name = "lblFdLimit"
        Me.lblFdLimit.Size = New System.Drawing.Size(248, 13)
        Me.lblFdLimit.TabIndex = 7
        Me.lblFdLimit.Text = "Limit above which FD needs to approve requisition:"
        '
        'gbBudgets
        '
        Me.gbBudgets.Controls.Add(Me.chkUseBudget)
        Me.gbBudgets.Controls.Add(Me.cboBudgetTrantype)
        Me.gbBudgets.Controls.Add(Me.cboFinanceTrantype)
        Me.gbBudgets.Controls.Add(Me.lblBudgetTrantype)
        Me.gbBudgets.Controls.Add(Me.lblFinanceTrantype)
        Me.gbBudgets.Location = New System.Drawing.Point(15, 163)
        Me.gbBudgets.Name = "gbBudgets"
        Me.gbBudgets.Size = New System.Drawing.Size(366, 107)
        Me.gbBudgets.TabIndex = 4
        Me.gbBudgets.TabStop = False
        Me.gbBudgets.Text = "Budget options"
        '
        'chkUseBudget
        '
        Me.chkUseBudget.AutoSize = True
        Me.chkUseBudget.Location = New System.Drawing.Point(12, 20)
        Me.chkUseBudget.Name = "chkUseBudget"
        Me.chkUseBudget.Size = New System.Drawing.Size(86, 17)
        Me.chkUseBudget.TabIndex = 0
        Me.chkUseBudget.Text = "Use budgets"
        Me.chkUseBudget.UseVisualStyleBackColor = True
        '
        'cboBudgetTrantype
        '
        Me.cboBudgetTrantype.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBudgetTrantype.FormattingEnabled = True
        Me.cboBudgetTrantype.Location = New System.Drawing.Point(170, 43)
        Me.cboBudgetTrantype.Name = "cboBudgetTrantype"
        Me.cboBudgetTrantype.Size = New System.Drawing.Size(181, 21)
        Me.cboBudgetTrantype.TabIndex = 1
        '
        'cboFinanceTrantype
        '
        Me.cboFinanceTrantype.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFinanceTrantype.FormattingEnabled = True
        Me.cboFinanceTrantype.Location = New System.Drawing.Point(170, 70)
        Me.cboFinanceTrantype.Name = "cboFinanceTrantype"
        Me.cboFinanceTrantype.Size = New System.Drawing.Size(181, 21)
        Me.cboFinanceTrantype.TabIndex = 2
        '
        'lblBudgetTrantype
        '
        Me.lblBudgetTrantype.AutoSize = True
        Me.lblBudgetTrantype.Location = New System.Drawing.Point(9, 46)
        Me.lblBudgetTrantype.Name = "lblBudgetTrantype"
        Me.lblBudgetTrantype.Size = New System.Drawing.Size(136, 13)
        Me.lblBudgetTrantype.TabIndex = 2
        Me.lblBudgetTrantype.Text = "Select budget transactions:"
        '
        'lblFinanceTrantype
        '
        Me.lblFinanceTrantype.AutoSize = True
        Me.lblFinanceTrantype.Location = New System.Drawing.Point(9, 73)
        Me.lblFinanceTrantype.Name = "lblFinanceTrantype"
        Me.lblFinanceTrantype.Size = New System.Drawing.Size(143, 13)
        Me.lblFinanceTrantype.TabIndex = 4
        Me.lblFinanceTrantype.Text = "Dream financial transactions:"
        '
        'cboDefaultAccount
        '
        Me.cboDefaultAccount.FormattingEnabled = True
        Me.cboDefaultAccount.Location = New System.Drawing.Point(15, 80)
        Me.cboDefaultAccount.Name = "cboDefaultAccount"
        Me.cboDefaultAccount.Size = New System.Drawing.Size(351, 21)
        Me.cboDefaultAccount.TabIndex = 1
        '
        'lblDefaultAccount
        '
        Me.lblDefaultAccount.AutoSize = True
        Me.lblDefaultAccount.Location = New System.Drawing.Point(12, 64)
        Me.lblDefaultAccount.Name = "lblDefaultAccount"
        Me.lblDefaultAccount.Size = New System.Drawing.Size(258, 13)
        Me.lblDefaultAccount.TabIndex = 4
        Me.lblDefaultAccount.Text = "and (optionally) a default account for when unknown:"
        '
        'cboLedger
        '
        Me.cboLedger.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLedger.FormattingEnabled = True
        Me.cboLedger.Location = New System.Drawing.Point(15, 36)
        Me.cboLedger.Name = "cboLedger"
        Me.cboLedger.Size = New System.Drawing.Size(351, 21)
        Me.cboLedger.TabIndex = 0
        '
        'lblLedger
        '
        Me.lblLedger.AutoSize = True
        Me.lblLedger.Location = New System.Drawing.Point(12, 20)
        Me.lblLedger.Name = "lblLedger"
        Me.lblLedger.Size = New System.Drawing.Size(148, 13)
        Me.lblLedger.TabIndex = 2
        Me.lblLedger.Text = "Choose your purchase ledger:"
        '
        'frmMaintainSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(596, 483)
        Me.Controls.Add(Me.tcMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMaintainSettings"
        Me.Text = "frmSettings"
        Me.Controls.SetChildIndex(Me.tcMain, 0)
        Me.tcMain.ResumeLayout(False)
        Me.tpPurchasing.ResumeLayout(False)
        Me.tpPurchasing.PerformLayout()
        Me.gbItems.ResumeLayout(False)
        Me.gbItems.PerformLayout()
        Me.tpFinancial.ResumeLayout(False)
        Me.tpFinancial.PerformLayout()
        Me.gbBudgets.ResumeLayout(False)
        Me.gbBudgets.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tcMain As System.Windows.Forms.TabControl
    Friend WithEvents tpPurchasing As System.Windows.Forms.TabPage
    Friend WithEvents gbItems As System.Windows.Forms.GroupBox
    Friend WithEvents rbItemsB As System.Windows.Forms.RadioButton
    Friend WithEvents rbItemsS As System.Windows.Forms.RadioButton
    Friend WithEvents rbItemsP As System.Windows.Forms.RadioButton
    Friend WithEvents cboDefaultItem As System.Windows.Forms.ComboBox
    Friend WithEvents lblDefaultItem As System.Windows.Forms.Label
    Friend WithEvents chkPreventUomEvents As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllowPriceUom As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllowAdvancedSearch As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseItemOptions As System.Windows.Forms.CheckBox
    Friend WithEvents chkCatalogueNoMandatory As System.Windows.Forms.CheckBox
    Friend WithEvents txtPurchEmail As System.Windows.Forms.TextBox
    Friend WithEvents lblPurchEmail As System.Windows.Forms.Label
    Friend WithEvents txtDefLeadTime As System.Windows.Forms.TextBox
    Friend WithEvents lblDefLeadTime As System.Windows.Forms.Label
    Friend WithEvents cboRefForUserRef As System.Windows.Forms.ComboBox
    Friend WithEvents lblRefForUserRef As System.Windows.Forms.Label
    Friend WithEvents cboRefForDelyClass As System.Windows.Forms.ComboBox
    Friend WithEvents lblRefForDelyClass As System.Windows.Forms.Label
    Friend WithEvents cboRefForRequisitioner As System.Windows.Forms.ComboBox
    Friend WithEvents lblRefForRequisitioner As System.Windows.Forms.Label
    Friend WithEvents cboTemplateNoU As System.Windows.Forms.ComboBox
    Friend WithEvents lblTemplateNoU As System.Windows.Forms.Label
    Friend WithEvents cboTemplateNoP As System.Windows.Forms.ComboBox
    Friend WithEvents lblTemplateNoP As System.Windows.Forms.Label
    Friend WithEvents tpFinancial As System.Windows.Forms.TabPage
    Friend WithEvents txtDeptFilter As System.Windows.Forms.TextBox
    Friend WithEvents lblDeptFilter As System.Windows.Forms.Label
    Friend WithEvents txtFdLimit As System.Windows.Forms.TextBox
    Friend WithEvents lblFdLimit As System.Windows.Forms.Label
    Friend WithEvents gbBudgets As System.Windows.Forms.GroupBox
    Friend WithEvents chkUseBudget As System.Windows.Forms.CheckBox
    Friend WithEvents cboBudgetTrantype As System.Windows.Forms.ComboBox
    Friend WithEvents cboFinanceTrantype As System.Windows.Forms.ComboBox
    Friend WithEvents lblBudgetTrantype As System.Windows.Forms.Label
    Friend WithEvents lblFinanceTrantype As System.Windows.Forms.Label
    Friend WithEvents cboDefaultAccount As System.Windows.Forms.ComboBox
    Friend WithEvents lblDefaultAccount As System.Windows.Forms.Label
    Friend WithEvents cboLedger As System.Windows.Forms.ComboBox
    Friend WithEvents lblLedger As System.Windows.Forms.Label
    Friend WithEvents chkUseTransfers As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseTasks As System.Windows.Forms.CheckBox
    Friend WithEvents lblTemplateNoP2 As System.Windows.Forms.Label
    Friend WithEvents cboTemplateNoP2 As System.Windows.Forms.ComboBox
End Class
