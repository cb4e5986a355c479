<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectReq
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
        Me.gbCriteria = New System.Windows.Forms.GroupBox()
        Me.cboRefValue = New System.Windows.Forms.ComboBox()
        Me.chkUnPriced = New System.Windows.Forms.CheckBox()
        Me.rbPrototypes = New System.Windows.Forms.RadioButton()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.rbTemplates = New System.Windows.Forms.RadioButton()
        Me.cboSupplier = New System.Windows.Forms.ComboBox()
        Me.cboTemplates = New System.Windows.Forms.ComboBox()
        Me.lblTemplates = New System.Windows.Forms.Label()
        Me.cboRef = New System.Windows.Forms.ComboBox()
        Me.btnMore = New System.Windows.Forms.Button()
        Me.txtRefValue = New System.Windows.Forms.TextBox()
        Me.txtDatesTo = New System.Windows.Forms.TextBox()
        Me.txtDatesFrom = New System.Windows.Forms.TextBox()
        Me.lblRefValue = New System.Windows.Forms.Label()
        Me.txtReqNo = New System.Windows.Forms.TextBox()
        Me.lblDatesTo = New System.Windows.Forms.Label()
        Me.lblSupplier = New System.Windows.Forms.Label()
        Me.lblDatesFrom = New System.Windows.Forms.Label()
        Me.txtUserReference = New System.Windows.Forms.TextBox()
        Me.lblRef = New System.Windows.Forms.Label()
        Me.lblReqNo = New System.Windows.Forms.Label()
        Me.lblUserReference = New System.Windows.Forms.Label()
        Me.txtRequisitioner = New System.Windows.Forms.TextBox()
        Me.lblRequisitioner = New System.Windows.Forms.Label()
        Me.gbResults = New System.Windows.Forms.GroupBox()
        Me.lvwDocItems = New System.Windows.Forms.ListView()
        Me.lvwDocuments = New System.Windows.Forms.ListView()
        Me.lblDocItems = New System.Windows.Forms.Label()
        Me.lblDocuments = New System.Windows.Forms.Label()
        Me.colHDocNo = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colHDocDate = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colHAccountTitle = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colIItem = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colIQty = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colIUoM = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colIDescription = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.gbCriteria.SuspendLayout()
        Me.gbResults.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbCriteria
        '
        Me.gbCriteria.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbCriteria.Controls.Add(Me.cboRefValue)
        Me.gbCriteria.Controls.Add(Me.chkUnPriced)
        Me.gbCriteria.Controls.Add(Me.rbPrototypes)
        Me.gbCriteria.Controls.Add(Me.btnSearch)
        Me.gbCriteria.Controls.Add(Me.rbTemplates)
        Me.gbCriteria.Controls.Add(Me.cboSupplier)
        Me.gbCriteria.Controls.Add(Me.cboTemplates)
        Me.gbCriteria.Controls.Add(Me.lblTemplates)
        Me.gbCriteria.Controls.Add(Me.cboRef)
        Me.gbCriteria.Controls.Add(Me.btnMore)
        Me.gbCriteria.Controls.Add(Me.txtRefValue)
        Me.gbCriteria.Controls.Add(Me.txtDatesTo)
        Me.gbCriteria.Controls.Add(Me.txtDatesFrom)
        Me.gbCriteria.Controls.Add(Me.lblRefValue)
        Me.gbCriteria.Controls.Add(Me.txtReqNo)
        Me.gbCriteria.Controls.Add(Me.lblDatesTo)
        Me.gbCriteria.Controls.Add(Me.lblSupplier)
        Me.gbCriteria.Controls.Add(Me.lblDatesFrom)
        Me.gbCriteria.Controls.Add(Me.txtUserReference)
        Me.gbCriteria.Controls.Add(Me.lblRef)
        Me.gbCriteria.Controls.Add(Me.lblReqNo)
        Me.gbCriteria.Controls.Add(Me.lblUserReference)
        Me.gbCriteria.Controls.Add(Me.txtRequisitioner)
        Me.gbCriteria.Controls.Add(Me.lblRequisitioner)
        Me.gbCriteria.Location = New System.Drawing.Point(12, 12)
        Me.gbCriteria.Name = "gbCriteria"
        Me.gbCriteria.Size = New System.Drawing.Size(466, 196)
        Me.gbCriteria.TabIndex = 0
        Me.gbCriteria.TabStop = False
        Me.gbCriteria.Text = "Search criteria"
        '
        'cboRefValue
        '
        Me.cboRefValue.FormattingEnabled = True
        Me.cboRefValue.ItemHeight = 13
        Me.cboRefValue.Location = New System.Drawing.Point(198, 168)
        Me.cboRefValue.Name = "cboRefValue"
        Me.cboRefValue.Size = New System.Drawing.Size(153, 21)
        Me.cboRefValue.TabIndex = 12
        '
        'chkUnPriced
        '
        Me.chkUnPriced.AutoSize = True
        Me.chkUnPriced.Location = New System.Drawing.Point(167, 44)
        Me.chkUnPriced.Name = "chkUnPriced"
        Me.chkUnPriced.Size = New System.Drawing.Size(124, 17)
        Me.chkUnPriced.TabIndex = 4
        Me.chkUnPriced.Text = "Unpriced requisitions"
        Me.chkUnPriced.UseVisualStyleBackColor = True
        '
        'rbPrototypes
        '
        Me.rbPrototypes.AutoSize = True
        Me.rbPrototypes.Location = New System.Drawing.Point(86, 43)
        Me.rbPrototypes.Name = "rbPrototypes"
        Me.rbPrototypes.Size = New System.Drawing.Size(75, 17)
        Me.rbPrototypes.TabIndex = 3
        Me.rbPrototypes.TabStop = True
        Me.rbPrototypes.Text = "Prototypes"
        Me.rbPrototypes.UseVisualStyleBackColor = True
        '
        'btnSearch
        '
        Me.btnSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSearch.Location = New System.Drawing.Point(374, 149)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(75, 31)
        Me.btnSearch.TabIndex = 13
        Me.btnSearch.Text = "Search"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'rbTemplates
        '
        Me.rbTemplates.AutoSize = True
        Me.rbTemplates.Location = New System.Drawing.Point(12, 43)
        Me.rbTemplates.Name = "rbTemplates"
        Me.rbTemplates.Size = New System.Drawing.Size(74, 17)
        Me.rbTemplates.TabIndex = 2
        Me.rbTemplates.TabStop = True
        Me.rbTemplates.Text = "Templates"
        Me.rbTemplates.UseVisualStyleBackColor = True
        '
        'cboSupplier
        '
        Me.cboSupplier.FormattingEnabled = True
        Me.cboSupplier.Location = New System.Drawing.Point(86, 93)
        Me.cboSupplier.Name = "cboSupplier"
        Me.cboSupplier.Size = New System.Drawing.Size(363, 21)
        Me.cboSupplier.TabIndex = 7
        '
        'cboTemplates
        '
        Me.cboTemplates.FormattingEnabled = True
        Me.cboTemplates.Location = New System.Drawing.Point(86, 66)
        Me.cboTemplates.Name = "cboTemplates"
        Me.cboTemplates.Size = New System.Drawing.Size(221, 21)
        Me.cboTemplates.TabIndex = 5
        '
        'lblTemplates
        '
        Me.lblTemplates.AutoSize = True
        Me.lblTemplates.Location = New System.Drawing.Point(12, 69)
        Me.lblTemplates.Name = "lblTemplates"
        Me.lblTemplates.Size = New System.Drawing.Size(51, 13)
        Me.lblTemplates.TabIndex = 0
        Me.lblTemplates.Text = "Template"
        '
        'cboRef
        '
        Me.cboRef.FormattingEnabled = True
        Me.cboRef.Location = New System.Drawing.Point(142, 146)
        Me.cboRef.Name = "cboRef"
        Me.cboRef.Size = New System.Drawing.Size(44, 21)
        Me.cboRef.TabIndex = 11
        '
        'btnMore
        '
        Me.btnMore.Location = New System.Drawing.Point(15, 144)
        Me.btnMore.Name = "btnMore"
        Me.btnMore.Size = New System.Drawing.Size(55, 23)
        Me.btnMore.TabIndex = 10
        Me.btnMore.Text = "More..."
        Me.btnMore.UseVisualStyleBackColor = True
        '
        'txtRefValue
        '
        Me.txtRefValue.Location = New System.Drawing.Point(198, 169)
        Me.txtRefValue.Name = "txtRefValue"
        Me.txtRefValue.Size = New System.Drawing.Size(153, 20)
        Me.txtRefValue.TabIndex = 12
        '
        'txtDatesTo
        '
        Me.txtDatesTo.Location = New System.Drawing.Point(251, 120)
        Me.txtDatesTo.Name = "txtDatesTo"
        Me.txtDatesTo.Size = New System.Drawing.Size(100, 20)
        Me.txtDatesTo.TabIndex = 9
        '
        'txtDatesFrom
        '
        Me.txtDatesFrom.Location = New System.Drawing.Point(86, 120)
        Me.txtDatesFrom.Name = "txtDatesFrom"
        Me.txtDatesFrom.Size = New System.Drawing.Size(100, 20)
        Me.txtDatesFrom.TabIndex = 8
        '
        'lblRefValue
        '
        Me.lblRefValue.AutoSize = True
        Me.lblRefValue.Location = New System.Drawing.Point(195, 149)
        Me.lblRefValue.Name = "lblRefValue"
        Me.lblRefValue.Size = New System.Drawing.Size(38, 13)
        Me.lblRefValue.TabIndex = 0
        Me.lblRefValue.Text = "equals"
        '
        'txtReqNo
        '
        Me.txtReqNo.Location = New System.Drawing.Point(376, 66)
        Me.txtReqNo.Name = "txtReqNo"
        Me.txtReqNo.Size = New System.Drawing.Size(73, 20)
        Me.txtReqNo.TabIndex = 6
        '
        'lblDatesTo
        '
        Me.lblDatesTo.AutoSize = True
        Me.lblDatesTo.Location = New System.Drawing.Point(195, 123)
        Me.lblDatesTo.Name = "lblDatesTo"
        Me.lblDatesTo.Size = New System.Drawing.Size(51, 13)
        Me.lblDatesTo.TabIndex = 0
        Me.lblDatesTo.Text = "and/or to"
        '
        'lblSupplier
        '
        Me.lblSupplier.AutoSize = True
        Me.lblSupplier.Location = New System.Drawing.Point(12, 96)
        Me.lblSupplier.Name = "lblSupplier"
        Me.lblSupplier.Size = New System.Drawing.Size(45, 13)
        Me.lblSupplier.TabIndex = 0
        Me.lblSupplier.Text = "Supplier"
        '
        'lblDatesFrom
        '
        Me.lblDatesFrom.AutoSize = True
        Me.lblDatesFrom.Location = New System.Drawing.Point(12, 123)
        Me.lblDatesFrom.Name = "lblDatesFrom"
        Me.lblDatesFrom.Size = New System.Drawing.Size(58, 13)
        Me.lblDatesFrom.TabIndex = 0
        Me.lblDatesFrom.Text = "Dates from"
        '
        'txtUserReference
        '
        Me.txtUserReference.Location = New System.Drawing.Point(310, 17)
        Me.txtUserReference.Name = "txtUserReference"
        Me.txtUserReference.Size = New System.Drawing.Size(139, 20)
        Me.txtUserReference.TabIndex = 1
        '
        'lblRef
        '
        Me.lblRef.AutoSize = True
        Me.lblRef.Location = New System.Drawing.Point(83, 149)
        Me.lblRef.Name = "lblRef"
        Me.lblRef.Size = New System.Drawing.Size(57, 13)
        Me.lblRef.TabIndex = 0
        Me.lblRef.Text = "Reference"
        '
        'lblReqNo
        '
        Me.lblReqNo.AutoSize = True
        Me.lblReqNo.Location = New System.Drawing.Point(328, 69)
        Me.lblReqNo.Name = "lblReqNo"
        Me.lblReqNo.Size = New System.Drawing.Size(42, 13)
        Me.lblReqNo.TabIndex = 0
        Me.lblReqNo.Text = "Req no"
        '
        'lblUserReference
        '
        Me.lblUserReference.AutoSize = True
        Me.lblUserReference.Location = New System.Drawing.Point(230, 20)
        Me.lblUserReference.Name = "lblUserReference"
        Me.lblUserReference.Size = New System.Drawing.Size(77, 13)
        Me.lblUserReference.TabIndex = 0
        Me.lblUserReference.Text = "User reference"
        '
        'txtRequisitioner
        '
        Me.txtRequisitioner.Location = New System.Drawing.Point(86, 17)
        Me.txtRequisitioner.Name = "txtRequisitioner"
        Me.txtRequisitioner.Size = New System.Drawing.Size(135, 20)
        Me.txtRequisitioner.TabIndex = 0
        '
        'lblRequisitioner
        '
        Me.lblRequisitioner.AutoSize = True
        Me.lblRequisitioner.Location = New System.Drawing.Point(12, 20)
        Me.lblRequisitioner.Name = "lblRequisitioner"
        Me.lblRequisitioner.Size = New System.Drawing.Size(68, 13)
        Me.lblRequisitioner.TabIndex = 0
        Me.lblRequisitioner.Text = "Requisitioner"
        '
        'gbResults
        '
        Me.gbResults.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbResults.Controls.Add(Me.lvwDocItems)
        Me.gbResults.Controls.Add(Me.lvwDocuments)
        Me.gbResults.Controls.Add(Me.lblDocItems)
        Me.gbResults.Controls.Add(Me.lblDocuments)
        Me.gbResults.Location = New System.Drawing.Point(12, 214)
        Me.gbResults.Name = "gbResults"
        Me.gbResults.Size = New System.Drawing.Size(466, 439)
        Me.gbResults.TabIndex = 0
        Me.gbResults.TabStop = False
        Me.gbResults.Text = "Search results"
        '
        'lvwDocItems
        '
        Me.lvwDocItems.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwDocItems.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colIItem, Me.colIQty, Me.colIUoM, Me.colIDescription})
        Me.lvwDocItems.FullRowSelect = True
        Me.lvwDocItems.HideSelection = False
        Me.lvwDocItems.Location = New System.Drawing.Point(12, 213)
        Me.lvwDocItems.MultiSelect = False
        Me.lvwDocItems.Name = "lvwDocItems"
        Me.lvwDocItems.Size = New System.Drawing.Size(440, 212)
        Me.lvwDocItems.TabIndex = 1
        Me.lvwDocItems.UseCompatibleStateImageBehavior = False
        Me.lvwDocItems.View = System.Windows.Forms.View.Details
        '
        'lvwDocuments
        '
        Me.lvwDocuments.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvwDocuments.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colHDocNo, Me.colHDocDate, Me.colHAccountTitle})
        Me.lvwDocuments.FullRowSelect = True
        Me.lvwDocuments.HideSelection = False
        Me.lvwDocuments.Location = New System.Drawing.Point(12, 36)
        Me.lvwDocuments.MultiSelect = False
        Me.lvwDocuments.Name = "lvwDocuments"
        Me.lvwDocuments.Size = New System.Drawing.Size(440, 155)
        Me.lvwDocuments.TabIndex = 0
        Me.lvwDocuments.UseCompatibleStateImageBehavior = False
        Me.lvwDocuments.View = System.Windows.Forms.View.Details
        '
        'lblDocItems
        '
        Me.lblDocItems.AutoSize = True
        Me.lblDocItems.Location = New System.Drawing.Point(12, 197)
        Me.lblDocItems.Name = "lblDocItems"
        Me.lblDocItems.Size = New System.Drawing.Size(83, 13)
        Me.lblDocItems.TabIndex = 0
        Me.lblDocItems.Text = "Document items"
        '
        'lblDocuments
        '
        Me.lblDocuments.AutoSize = True
        Me.lblDocuments.Location = New System.Drawing.Point(12, 20)
        Me.lblDocuments.Name = "lblDocuments"
        Me.lblDocuments.Size = New System.Drawing.Size(61, 13)
        Me.lblDocuments.TabIndex = 0
        Me.lblDocuments.Text = "Documents"
        '
        'colHDocNo
        '
        Me.colHDocNo.Text = "Document No"
        Me.colHDocNo.Width = 90
        '
        'colHDocDate
        '
        Me.colHDocDate.Text = "Document Date"
        Me.colHDocDate.Width = 100
        '
        'colHAccountTitle
        '
        Me.colHAccountTitle.Text = "Supplier"
        Me.colHAccountTitle.Width = 220
        '
        'colIItem
        '
        Me.colIItem.Text = "Item ID"
        Me.colIItem.Width = 120
        '
        'colIQty
        '
        Me.colIQty.Text = "Qty"
        Me.colIQty.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.colIQty.Width = 50
        '
        'colIUoM
        '
        Me.colIUoM.Text = "Units"
        Me.colIUoM.Width = 50
        '
        'colIDescription
        '
        Me.colIDescription.Text = "Description"
        Me.colIDescription.Width = 190
        '
        'frmSelectReq
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(490, 710)
        Me.Controls.Add(Me.gbResults)
        Me.Controls.Add(Me.gbCriteria)
        Me.Name = "frmSelectReq"
        Me.Text = "frmSelectReq"
        Me.Controls.SetChildIndex(Me.gbCriteria, 0)
        Me.Controls.SetChildIndex(Me.gbResults, 0)
        Me.gbCriteria.ResumeLayout(False)
        Me.gbCriteria.PerformLayout()
        Me.gbResults.ResumeLayout(False)
        Me.gbResults.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gbCriteria As System.Windows.Forms.GroupBox
    Friend WithEvents cboSupplier As System.Windows.Forms.ComboBox
    Friend WithEvents cboTemplates As System.Windows.Forms.ComboBox
    Friend WithEvents btnMore As System.Windows.Forms.Button
    Friend WithEvents txtDatesTo As System.Windows.Forms.TextBox
    Friend WithEvents txtDatesFrom As System.Windows.Forms.TextBox
    Friend WithEvents txtReqNo As System.Windows.Forms.TextBox
    Friend WithEvents lblDatesTo As System.Windows.Forms.Label
    Friend WithEvents lblSupplier As System.Windows.Forms.Label
    Friend WithEvents lblDatesFrom As System.Windows.Forms.Label
    Friend WithEvents txtUserReference As System.Windows.Forms.TextBox
    Friend WithEvents lblReqNo As System.Windows.Forms.Label
    Friend WithEvents lblTemplates As System.Windows.Forms.Label
    Friend WithEvents lblUserReference As System.Windows.Forms.Label
    Friend WithEvents txtRequisitioner As System.Windows.Forms.TextBox
    Friend WithEvents lblRequisitioner As System.Windows.Forms.Label
    Friend WithEvents gbResults As System.Windows.Forms.GroupBox
    Friend WithEvents cboRef As System.Windows.Forms.ComboBox
    Friend WithEvents txtRefValue As System.Windows.Forms.TextBox
    Friend WithEvents lblRefValue As System.Windows.Forms.Label
    Friend WithEvents lblRef As System.Windows.Forms.Label
    Friend WithEvents lvwDocItems As System.Windows.Forms.ListView
    Friend WithEvents lvwDocuments As System.Windows.Forms.ListView
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents lblDocItems As System.Windows.Forms.Label
    Friend WithEvents lblDocuments As System.Windows.Forms.Label
    Friend WithEvents chkUnPriced As System.Windows.Forms.CheckBox
    Friend WithEvents rbPrototypes As System.Windows.Forms.RadioButton
    Friend WithEvents rbTemplates As System.Windows.Forms.RadioButton
    Friend WithEvents cboRefValue As System.Windows.Forms.ComboBox
    Friend WithEvents colHDocNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents colHDocDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents colHAccountTitle As System.Windows.Forms.ColumnHeader
    Friend WithEvents colIItem As System.Windows.Forms.ColumnHeader
    Friend WithEvents colIQty As System.Windows.Forms.ColumnHeader
    Friend WithEvents colIUoM As System.Windows.Forms.ColumnHeader
    Friend WithEvents colIDescription As System.Windows.Forms.ColumnHeader
End Class
