<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStoresGR
    Inherits FenbeNix.Net.frmMasterWorkForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStoresGR))
        Me.gbSelection = New System.Windows.Forms.GroupBox()
        Me.cboPO = New System.Windows.Forms.ComboBox()
        Me.btnShow = New System.Windows.Forms.Button()
        Me.txtGRN = New System.Windows.Forms.TextBox()
        Me.cboSupplier = New System.Windows.Forms.ComboBox()
        Me.lblSelectSupplier = New System.Windows.Forms.Label()
        Me.lblSelectParentDoc = New System.Windows.Forms.Label()
        Me.rbSR = New System.Windows.Forms.RadioButton()
        Me.rbGR = New System.Windows.Forms.RadioButton()
        Me.dgvData = New System.Windows.Forms.DataGridView()
        Me.colItemID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRIS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDescription = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colQtyOrd = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colQtyDel = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colQty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.gbSelection.SuspendLayout()
        CType(Me.dgvData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gbSelection
        '
        Me.gbSelection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbSelection.Controls.Add(Me.cboPO)
        Me.gbSelection.Controls.Add(Me.btnShow)
        Me.gbSelection.Controls.Add(Me.txtGRN)
        Me.gbSelection.Controls.Add(Me.cboSupplier)
        Me.gbSelection.Controls.Add(Me.lblSelectSupplier)
        Me.gbSelection.Controls.Add(Me.lblSelectParentDoc)
        Me.gbSelection.Controls.Add(Me.rbSR)
        Me.gbSelection.Controls.Add(Me.rbGR)
        Me.gbSelection.Location = New System.Drawing.Point(12, 50)
        Me.gbSelection.Name = "gbSelection"
        Me.gbSelection.Size = New System.Drawing.Size(615, 78)
        Me.gbSelection.TabIndex = 0
        Me.gbSelection.TabStop = False
        Me.gbSelection.Text = "Select options"
        '
        'cboPO
        '
        Me.cboPO.FormattingEnabled = True
        Me.cboPO.Location = New System.Drawing.Point(320, 45)
        Me.cboPO.Name = "cboPO"
        Me.cboPO.Size = New System.Drawing.Size(188, 21)
        Me.cboPO.TabIndex = 3
        '
        'btnShow
        '
        Me.btnShow.Location = New System.Drawing.Point(525, 43)
        Me.btnShow.Name = "btnShow"
        Me.btnShow.Size = New System.Drawing.Size(75, 23)
        Me.btnShow.TabIndex = 4
        Me.btnShow.Text = "Show"
        Me.btnShow.UseVisualStyleBackColor = True
        '
        'txtGRN
        '
        Me.txtGRN.Location = New System.Drawing.Point(320, 45)
        Me.txtGRN.Name = "txtGRN"
        Me.txtGRN.Size = New System.Drawing.Size(188, 20)
        Me.txtGRN.TabIndex = 3
        '
        'cboSupplier
        '
        Me.cboSupplier.FormattingEnabled = True
        Me.cboSupplier.Location = New System.Drawing.Point(320, 19)
        Me.cboSupplier.Name = "cboSupplier"
        Me.cboSupplier.Size = New System.Drawing.Size(280, 21)
        Me.cboSupplier.TabIndex = 2
        '
        'lblSelectSupplier
        '
        Me.lblSelectSupplier.AutoSize = True
        Me.lblSelectSupplier.Location = New System.Drawing.Point(186, 22)
        Me.lblSelectSupplier.Name = "lblSelectSupplier"
        Me.lblSelectSupplier.Size = New System.Drawing.Size(76, 13)
        Me.lblSelectSupplier.TabIndex = 1
        Me.lblSelectSupplier.Text = "Select supplier"
        '
        'lblSelectParentDoc
        '
        Me.lblSelectParentDoc.AutoSize = True
        Me.lblSelectParentDoc.Location = New System.Drawing.Point(186, 48)
        Me.lblSelectParentDoc.Name = "lblSelectParentDoc"
        Me.lblSelectParentDoc.Size = New System.Drawing.Size(111, 13)
        Me.lblSelectParentDoc.TabIndex = 1
        Me.lblSelectParentDoc.Text = "Select purchase order"
        '
        'rbSR
        '
        Me.rbSR.AutoSize = True
        Me.rbSR.Location = New System.Drawing.Point(12, 46)
        Me.rbSR.Name = "rbSR"
        Me.rbSR.Size = New System.Drawing.Size(149, 17)
        Me.rbSR.TabIndex = 1
        Me.rbSR.TabStop = True
        Me.rbSR.Text = "Return goods to a supplier"
        Me.rbSR.UseVisualStyleBackColor = True
        '
        'rbGR
        '
        Me.rbGR.AutoSize = True
        Me.rbGR.Location = New System.Drawing.Point(12, 20)
        Me.rbGR.Name = "rbGR"
        Me.rbGR.Size = New System.Drawing.Size(168, 17)
        Me.rbGR.TabIndex = 0
        Me.rbGR.TabStop = True
        Me.rbGR.Text = "Receive goods from a supplier"
        Me.rbGR.UseVisualStyleBackColor = True
        '
        'dgvData
        '
        Me.dgvData.AllowUserToAddRows = False
        Me.dgvData.AllowUserToDeleteRows = False
        Me.dgvData.AllowUserToResizeRows = False
        Me.dgvData.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvData.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colItemID, Me.colRIS, Me.colDescription, Me.colQtyOrd, Me.colQtyDel, Me.colQty})
        Me.dgvData.Location = New System.Drawing.Point(12, 134)
        Me.dgvData.Name = "dgvData"
        Me.dgvData.RowHeadersWidth = 12
        Me.dgvData.Size = New System.Drawing.Size(615, 256)
        Me.dgvData.TabIndex = 1
        '
        'colItemID
        '
        Me.colItemID.HeaderText = "Item ID"
        Me.colItemID.Name = "colItemID"
        Me.colItemID.ReadOnly = True
        '
        'colRIS
        '
        Me.colRIS.HeaderText = "RIS"
        Me.colRIS.Name = "colRIS"
        Me.colRIS.ReadOnly = True
        Me.colRIS.Visible = False
        '
        'colDescription
        '
        Me.colDescription.HeaderText = "Description"
        Me.colDescription.Name = "colDescription"
        Me.colDescription.ReadOnly = True
        '
        'colQtyOrd
        '
        Me.colQtyOrd.HeaderText = "Ord Qty"
        Me.colQtyOrd.Name = "colQtyOrd"
        Me.colQtyOrd.ReadOnly = True
        '
        'colQtyDel
        '
        Me.colQtyDel.HeaderText = "Del Qty"
        Me.colQtyDel.Name = "colQtyDel"
        Me.colQtyDel.ReadOnly = True
        '
        'colQty
        '
        Me.colQty.HeaderText = "Quantity"
        Me.colQty.Name = "colQty"
        '
        'frmStoresGR
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(639, 450)
        Me.Controls.Add(Me.dgvData)
        Me.Controls.Add(Me.gbSelection)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(655, 489)
        Me.Name = "frmStoresGR"
        Me.Text = "frmGR"
        Me.WebHelpURL = ""
        Me.Controls.SetChildIndex(Me.gbSelection, 0)
        Me.Controls.SetChildIndex(Me.dgvData, 0)
        Me.gbSelection.ResumeLayout(False)
        Me.gbSelection.PerformLayout()
        CType(Me.dgvData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gbSelection As System.Windows.Forms.GroupBox
    Friend WithEvents lblSelectParentDoc As System.Windows.Forms.Label
    Friend WithEvents rbSR As System.Windows.Forms.RadioButton
    Friend WithEvents rbGR As System.Windows.Forms.RadioButton
    Friend WithEvents lblSelectSupplier As System.Windows.Forms.Label
    Friend WithEvents txtGRN As System.Windows.Forms.TextBox
    Friend WithEvents cboSupplier As System.Windows.Forms.ComboBox
    Friend WithEvents btnShow As System.Windows.Forms.Button
    Friend WithEvents cboPO As System.Windows.Forms.ComboBox
    Friend WithEvents dgvData As System.Windows.Forms.DataGridView
    Friend WithEvents colItemID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colRIS As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDescription As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colQtyOrd As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colQtyDel As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colQty As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
