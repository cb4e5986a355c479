<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOLEFix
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
        Me.gbRequisitions = New System.Windows.Forms.GroupBox()
        Me.chkUnPriced = New System.Windows.Forms.CheckBox()
        Me.rbPrototypes = New System.Windows.Forms.RadioButton()
        Me.rbTemplates = New System.Windows.Forms.RadioButton()
        Me.cboRefValue = New System.Windows.Forms.ComboBox()
        Me.chkAllReqs = New System.Windows.Forms.CheckBox()
        Me.lblRefValue = New System.Windows.Forms.Label()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.txtRefValue = New System.Windows.Forms.TextBox()
        Me.lblDateTo = New System.Windows.Forms.Label()
        Me.txtDateTo = New System.Windows.Forms.TextBox()
        Me.lblDateFrom = New System.Windows.Forms.Label()
        Me.txtDateFrom = New System.Windows.Forms.TextBox()
        Me.cboTemplates = New System.Windows.Forms.ComboBox()
        Me.lblTemplates = New System.Windows.Forms.Label()
        Me.cboCriteria = New System.Windows.Forms.ComboBox()
        Me.lblCriteria = New System.Windows.Forms.Label()
        Me.lblNote = New System.Windows.Forms.Label()
        Me.lblFix = New System.Windows.Forms.Label()
        Me.lvwDocuments = New System.Windows.Forms.ListView()
        Me.colRequisitionNo = New System.Windows.Forms.ColumnHeader()
        Me.ColAccount = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colPurchaseOrderNo = New System.Windows.Forms.ColumnHeader()
        Me.gbRequisitions.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbRequisitions
        '
        Me.gbRequisitions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbRequisitions.Controls.Add(Me.chkUnPriced)
        Me.gbRequisitions.Controls.Add(Me.rbPrototypes)
        Me.gbRequisitions.Controls.Add(Me.rbTemplates)
        Me.gbRequisitions.Controls.Add(Me.cboRefValue)
        Me.gbRequisitions.Controls.Add(Me.chkAllReqs)
        Me.gbRequisitions.Controls.Add(Me.lblRefValue)
        Me.gbRequisitions.Controls.Add(Me.btnSearch)
        Me.gbRequisitions.Controls.Add(Me.txtRefValue)
        Me.gbRequisitions.Controls.Add(Me.lblDateTo)
        Me.gbRequisitions.Controls.Add(Me.txtDateTo)
        Me.gbRequisitions.Controls.Add(Me.lblDateFrom)
        Me.gbRequisitions.Controls.Add(Me.txtDateFrom)
        Me.gbRequisitions.Controls.Add(Me.cboTemplates)
        Me.gbRequisitions.Controls.Add(Me.lblTemplates)
        Me.gbRequisitions.Controls.Add(Me.cboCriteria)
        Me.gbRequisitions.Controls.Add(Me.lblCriteria)
        Me.gbRequisitions.Location = New System.Drawing.Point(10, 72)
        Me.gbRequisitions.Name = "gbRequisitions"
        Me.gbRequisitions.Size = New System.Drawing.Size(627, 129)
        Me.gbRequisitions.TabIndex = 0
        Me.gbRequisitions.TabStop = False
        Me.gbRequisitions.Text = "Requisitions"
        '
        'chkUnPriced
        '
        Me.chkUnPriced.AutoSize = True
        Me.chkUnPriced.Location = New System.Drawing.Point(167, 21)
        Me.chkUnPriced.Name = "chkUnPriced"
        Me.chkUnPriced.Size = New System.Drawing.Size(124, 17)
        Me.chkUnPriced.TabIndex = 2
        Me.chkUnPriced.Text = "Unpriced requisitions"
        Me.chkUnPriced.UseVisualStyleBackColor = True
        '
        'rbPrototypes
        '
        Me.rbPrototypes.AutoSize = True
        Me.rbPrototypes.Location = New System.Drawing.Point(86, 20)
        Me.rbPrototypes.Name = "rbPrototypes"
        Me.rbPrototypes.Size = New System.Drawing.Size(75, 17)
        Me.rbPrototypes.TabIndex = 1
        Me.rbPrototypes.TabStop = True
        Me.rbPrototypes.Text = "Prototypes"
        Me.rbPrototypes.UseVisualStyleBackColor = True
        '
        'rbTemplates
        '
        Me.rbTemplates.AutoSize = True
        Me.rbTemplates.Location = New System.Drawing.Point(12, 20)
        Me.rbTemplates.Name = "rbTemplates"
        Me.rbTemplates.Size = New System.Drawing.Size(74, 17)
        Me.rbTemplates.TabIndex = 0
        Me.rbTemplates.TabStop = True
        Me.rbTemplates.Text = "Templates"
        Me.rbTemplates.UseVisualStyleBackColor = True
        '
        'cboRefValue
        '
        Me.cboRefValue.FormattingEnabled = True
        Me.cboRefValue.Location = New System.Drawing.Point(303, 99)
        Me.cboRefValue.Name = "cboRefValue"
        Me.cboRefValue.Size = New System.Drawing.Size(133, 21)
        Me.cboRefValue.TabIndex = 8
        '
        'chkAllReqs
        '
        Me.chkAllReqs.AutoSize = True
        Me.chkAllReqs.Location = New System.Drawing.Point(344, 47)
        Me.chkAllReqs.Name = "chkAllReqs"
        Me.chkAllReqs.Size = New System.Drawing.Size(92, 17)
        Me.chkAllReqs.TabIndex = 5
        Me.chkAllReqs.Text = "All requisitions"
        Me.chkAllReqs.UseVisualStyleBackColor = True
        '
        'lblRefValue
        '
        Me.lblRefValue.AutoSize = True
        Me.lblRefValue.Location = New System.Drawing.Point(238, 102)
        Me.lblRefValue.Name = "lblRefValue"
        Me.lblRefValue.Size = New System.Drawing.Size(55, 13)
        Me.lblRefValue.TabIndex = 2
        Me.lblRefValue.Text = "is equal to"
        '
        'btnSearch
        '
        Me.btnSearch.Location = New System.Drawing.Point(539, 96)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(75, 23)
        Me.btnSearch.TabIndex = 9
        Me.btnSearch.Text = "Search"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'txtRefValue
        '
        Me.txtRefValue.Location = New System.Drawing.Point(303, 99)
        Me.txtRefValue.Name = "txtRefValue"
        Me.txtRefValue.Size = New System.Drawing.Size(133, 20)
        Me.txtRefValue.TabIndex = 4
        '
        'lblDateTo
        '
        Me.lblDateTo.AutoSize = True
        Me.lblDateTo.Location = New System.Drawing.Point(212, 48)
        Me.lblDateTo.Name = "lblDateTo"
        Me.lblDateTo.Size = New System.Drawing.Size(20, 13)
        Me.lblDateTo.TabIndex = 2
        Me.lblDateTo.Text = "To"
        '
        'txtDateTo
        '
        Me.txtDateTo.Location = New System.Drawing.Point(238, 45)
        Me.txtDateTo.Name = "txtDateTo"
        Me.txtDateTo.Size = New System.Drawing.Size(100, 20)
        Me.txtDateTo.TabIndex = 4
        '
        'lblDateFrom
        '
        Me.lblDateFrom.AutoSize = True
        Me.lblDateFrom.Location = New System.Drawing.Point(12, 48)
        Me.lblDateFrom.Name = "lblDateFrom"
        Me.lblDateFrom.Size = New System.Drawing.Size(58, 13)
        Me.lblDateFrom.TabIndex = 2
        Me.lblDateFrom.Text = "Dates from"
        '
        'txtDateFrom
        '
        Me.txtDateFrom.Location = New System.Drawing.Point(100, 45)
        Me.txtDateFrom.Name = "txtDateFrom"
        Me.txtDateFrom.Size = New System.Drawing.Size(100, 20)
        Me.txtDateFrom.TabIndex = 3
        '
        'cboTemplates
        '
        Me.cboTemplates.FormattingEnabled = True
        Me.cboTemplates.Location = New System.Drawing.Point(100, 71)
        Me.cboTemplates.Name = "cboTemplates"
        Me.cboTemplates.Size = New System.Drawing.Size(336, 21)
        Me.cboTemplates.TabIndex = 6
        '
        'lblTemplates
        '
        Me.lblTemplates.AutoSize = True
        Me.lblTemplates.Location = New System.Drawing.Point(12, 74)
        Me.lblTemplates.Name = "lblTemplates"
        Me.lblTemplates.Size = New System.Drawing.Size(82, 13)
        Me.lblTemplates.TabIndex = 0
        Me.lblTemplates.Text = "Requisition type"
        '
        'cboCriteria
        '
        Me.cboCriteria.FormattingEnabled = True
        Me.cboCriteria.Location = New System.Drawing.Point(100, 98)
        Me.cboCriteria.Name = "cboCriteria"
        Me.cboCriteria.Size = New System.Drawing.Size(132, 21)
        Me.cboCriteria.TabIndex = 7
        '
        'lblCriteria
        '
        Me.lblCriteria.AutoSize = True
        Me.lblCriteria.Location = New System.Drawing.Point(12, 101)
        Me.lblCriteria.Name = "lblCriteria"
        Me.lblCriteria.Size = New System.Drawing.Size(39, 13)
        Me.lblCriteria.TabIndex = 0
        Me.lblCriteria.Text = "Where"
        '
        'lblNote
        '
        Me.lblNote.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblNote.AutoSize = True
        Me.lblNote.Location = New System.Drawing.Point(12, 602)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.Size = New System.Drawing.Size(311, 13)
        Me.lblNote.TabIndex = 31
        Me.lblNote.Text = "At present, this utility will only fix requisition header attachements."
        '
        'lblFix
        '
        Me.lblFix.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFix.AutoSize = True
        Me.lblFix.Location = New System.Drawing.Point(474, 602)
        Me.lblFix.Name = "lblFix"
        Me.lblFix.Size = New System.Drawing.Size(165, 13)
        Me.lblFix.TabIndex = 31
        Me.lblFix.Text = "Select a requisition and press 'Fix'"
        '
        'lvwDocuments
        '
        Me.lvwDocuments.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwDocuments.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colRequisitionNo, Me.ColAccount, Me.colPurchaseOrderNo})
        Me.lvwDocuments.FullRowSelect = True
        Me.lvwDocuments.HideSelection = False
        Me.lvwDocuments.Location = New System.Drawing.Point(10, 207)
        Me.lvwDocuments.MultiSelect = False
        Me.lvwDocuments.Name = "lvwDocuments"
        Me.lvwDocuments.Size = New System.Drawing.Size(629, 387)
        Me.lvwDocuments.TabIndex = 1
        Me.lvwDocuments.UseCompatibleStateImageBehavior = False
        Me.lvwDocuments.View = System.Windows.Forms.View.Details
        '
        'colRequisitionNo
        '
        Me.colRequisitionNo.Text = "Requisition No"
        Me.colRequisitionNo.Width = 140
        '
        'ColAccount
        '
        Me.ColAccount.Text = "Supplier"
        Me.ColAccount.Width = 320
        '
        'colPurchaseOrderNo
        '
        Me.colPurchaseOrderNo.Text = "Purchase Order No"
        Me.colPurchaseOrderNo.Width = 140
        '
        'frmOLEFix
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(651, 671)
        Me.Controls.Add(Me.lvwDocuments)
        Me.Controls.Add(Me.lblFix)
        Me.Controls.Add(Me.lblNote)
        Me.Controls.Add(Me.gbRequisitions)
        Me.Name = "frmOLEFix"
        Me.Text = "frmOLE"
        Me.Controls.SetChildIndex(Me.gbRequisitions, 0)
        Me.Controls.SetChildIndex(Me.lblNote, 0)
        Me.Controls.SetChildIndex(Me.lblFix, 0)
        Me.Controls.SetChildIndex(Me.lvwDocuments, 0)
        Me.gbRequisitions.ResumeLayout(False)
        Me.gbRequisitions.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gbRequisitions As System.Windows.Forms.GroupBox
    Friend WithEvents chkAllReqs As System.Windows.Forms.CheckBox
    Friend WithEvents txtRefValue As System.Windows.Forms.TextBox
    Friend WithEvents lblRefValue As System.Windows.Forms.Label
    Friend WithEvents cboTemplates As System.Windows.Forms.ComboBox
    Friend WithEvents lblTemplates As System.Windows.Forms.Label
    Friend WithEvents cboCriteria As System.Windows.Forms.ComboBox
    Friend WithEvents lblCriteria As System.Windows.Forms.Label
    Friend WithEvents lblDateFrom As System.Windows.Forms.Label
    Friend WithEvents txtDateFrom As System.Windows.Forms.TextBox
    Friend WithEvents lblDateTo As System.Windows.Forms.Label
    Friend WithEvents txtDateTo As System.Windows.Forms.TextBox
    Friend WithEvents lblNote As System.Windows.Forms.Label
    Friend WithEvents lblFix As System.Windows.Forms.Label
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents lvwDocuments As System.Windows.Forms.ListView
    Friend WithEvents colRequisitionNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColAccount As System.Windows.Forms.ColumnHeader
    Friend WithEvents colPurchaseOrderNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents cboRefValue As System.Windows.Forms.ComboBox
    Friend WithEvents chkUnPriced As System.Windows.Forms.CheckBox
    Friend WithEvents rbPrototypes As System.Windows.Forms.RadioButton
    Friend WithEvents rbTemplates As System.Windows.Forms.RadioButton
End Class
