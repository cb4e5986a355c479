<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMaintainUsers
    Inherits FenbeNix.Net.frmMasterWorkForm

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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMaintainUsers))
        Me.dgvUsers = New System.Windows.Forms.DataGridView
        Me.colUsername = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colUserGroup = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colFullName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colEmailAddress = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colLoggedOnAt = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colClear = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.colDelete = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.gbUser = New System.Windows.Forms.GroupBox
        Me.btnCancelAdd = New System.Windows.Forms.Button
        Me.txtEmailAddress = New System.Windows.Forms.TextBox
        Me.lblEmailAddress = New System.Windows.Forms.Label
        Me.txtFullName = New System.Windows.Forms.TextBox
        Me.lblFullName = New System.Windows.Forms.Label
        Me.cboUserGroup = New System.Windows.Forms.ComboBox
        Me.btnAdd = New System.Windows.Forms.Button
        Me.txtUserName = New System.Windows.Forms.TextBox
        Me.lblUserGroup = New System.Windows.Forms.Label
        Me.lblUserName = New System.Windows.Forms.Label
        CType(Me.dgvUsers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbUser.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvUsers
        '
        Me.dgvUsers.AllowUserToAddRows = False
        Me.dgvUsers.AllowUserToDeleteRows = False
        Me.dgvUsers.AllowUserToResizeRows = False
        Me.dgvUsers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvUsers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvUsers.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colUsername, Me.colUserGroup, Me.colFullName, Me.colEmailAddress, Me.colLoggedOnAt, Me.colClear, Me.colDelete})
        Me.dgvUsers.Location = New System.Drawing.Point(12, 145)
        Me.dgvUsers.Name = "dgvUsers"
        Me.dgvUsers.RowHeadersWidth = 12
        Me.dgvUsers.Size = New System.Drawing.Size(678, 300)
        Me.dgvUsers.TabIndex = 1
        '
        'colUsername
        '
        Me.colUsername.HeaderText = "User Logon"
        Me.colUsername.Name = "colUsername"
        Me.colUsername.ReadOnly = True
        '
        'colUserGroup
        '
        Me.colUserGroup.HeaderText = "User Group"
        Me.colUserGroup.Name = "colUserGroup"
        Me.colUserGroup.ReadOnly = True
        '
        'colFullName
        '
        Me.colFullName.HeaderText = "Full Name"
        Me.colFullName.MaxInputLength = 80
        Me.colFullName.Name = "colFullName"
        Me.colFullName.Width = 110
        '
        'colEmailAddress
        '
        Me.colEmailAddress.HeaderText = "Email"
        Me.colEmailAddress.MaxInputLength = 80
        Me.colEmailAddress.Name = "colEmailAddress"
        Me.colEmailAddress.Width = 150
        '
        'colLoggedOnAt
        '
        Me.colLoggedOnAt.HeaderText = "Logged On At"
        Me.colLoggedOnAt.Name = "colLoggedOnAt"
        Me.colLoggedOnAt.ReadOnly = True
        '
        'colClear
        '
        Me.colClear.FalseValue = "0"
        Me.colClear.HeaderText = "Clear?"
        Me.colClear.Name = "colClear"
        Me.colClear.TrueValue = "1"
        Me.colClear.Width = 50
        '
        'colDelete
        '
        Me.colDelete.FalseValue = "0"
        Me.colDelete.HeaderText = "Delete?"
        Me.colDelete.Name = "colDelete"
        Me.colDelete.TrueValue = "1"
        Me.colDelete.Width = 50
        '
        'gbUser
        '
        Me.gbUser.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbUser.Controls.Add(Me.btnCancelAdd)
        Me.gbUser.Controls.Add(Me.txtEmailAddress)
        Me.gbUser.Controls.Add(Me.lblEmailAddress)
        Me.gbUser.Controls.Add(Me.txtFullName)
        Me.gbUser.Controls.Add(Me.lblFullName)
        Me.gbUser.Controls.Add(Me.cboUserGroup)
        Me.gbUser.Controls.Add(Me.btnAdd)
        Me.gbUser.Controls.Add(Me.txtUserName)
        Me.gbUser.Controls.Add(Me.lblUserGroup)
        Me.gbUser.Controls.Add(Me.lblUserName)
        Me.gbUser.Location = New System.Drawing.Point(12, 50)
        Me.gbUser.Name = "gbUser"
        Me.gbUser.Size = New System.Drawing.Size(678, 85)
        Me.gbUser.TabIndex = 0
        Me.gbUser.TabStop = False
        Me.gbUser.Text = "Add User"
        '
        'btnCancelAdd
        '
        Me.btnCancelAdd.Enabled = False
        Me.btnCancelAdd.Location = New System.Drawing.Point(600, 16)
        Me.btnCancelAdd.Name = "btnCancelAdd"
        Me.btnCancelAdd.Size = New System.Drawing.Size(65, 23)
        Me.btnCancelAdd.TabIndex = 4
        Me.btnCancelAdd.Text = "Cancel"
        Me.btnCancelAdd.UseVisualStyleBackColor = True
        '
        'txtEmailAddress
        '
        Me.txtEmailAddress.Location = New System.Drawing.Point(333, 49)
        Me.txtEmailAddress.MaxLength = 80
        Me.txtEmailAddress.Name = "txtEmailAddress"
        Me.txtEmailAddress.Size = New System.Drawing.Size(249, 20)
        Me.txtEmailAddress.TabIndex = 3
        '
        'lblEmailAddress
        '
        Me.lblEmailAddress.AutoSize = True
        Me.lblEmailAddress.Location = New System.Drawing.Point(270, 52)
        Me.lblEmailAddress.Name = "lblEmailAddress"
        Me.lblEmailAddress.Size = New System.Drawing.Size(57, 13)
        Me.lblEmailAddress.TabIndex = 6
        Me.lblEmailAddress.Text = "User Email"
        '
        'txtFullName
        '
        Me.txtFullName.Location = New System.Drawing.Point(333, 20)
        Me.txtFullName.MaxLength = 80
        Me.txtFullName.Name = "txtFullName"
        Me.txtFullName.Size = New System.Drawing.Size(249, 20)
        Me.txtFullName.TabIndex = 2
        '
        'lblFullName
        '
        Me.lblFullName.AutoSize = True
        Me.lblFullName.Location = New System.Drawing.Point(248, 23)
        Me.lblFullName.Name = "lblFullName"
        Me.lblFullName.Size = New System.Drawing.Size(79, 13)
        Me.lblFullName.TabIndex = 4
        Me.lblFullName.Text = "User Full Name"
        '
        'cboUserGroup
        '
        Me.cboUserGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboUserGroup.FormattingEnabled = True
        Me.cboUserGroup.Location = New System.Drawing.Point(89, 49)
        Me.cboUserGroup.Name = "cboUserGroup"
        Me.cboUserGroup.Size = New System.Drawing.Size(150, 21)
        Me.cboUserGroup.TabIndex = 1
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(600, 47)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(66, 23)
        Me.btnAdd.TabIndex = 5
        Me.btnAdd.Text = "Add"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'txtUserName
        '
        Me.txtUserName.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtUserName.Location = New System.Drawing.Point(89, 20)
        Me.txtUserName.MaxLength = 30
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(120, 20)
        Me.txtUserName.TabIndex = 0
        '
        'lblUserGroup
        '
        Me.lblUserGroup.AutoSize = True
        Me.lblUserGroup.Location = New System.Drawing.Point(20, 52)
        Me.lblUserGroup.Name = "lblUserGroup"
        Me.lblUserGroup.Size = New System.Drawing.Size(61, 13)
        Me.lblUserGroup.TabIndex = 0
        Me.lblUserGroup.Text = "User Group"
        '
        'lblUserName
        '
        Me.lblUserName.AutoSize = True
        Me.lblUserName.Location = New System.Drawing.Point(20, 23)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(62, 13)
        Me.lblUserName.TabIndex = 0
        Me.lblUserName.Text = "User Logon"
        '
        'frmMaintainUsers
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(702, 506)
        Me.Controls.Add(Me.dgvUsers)
        Me.Controls.Add(Me.gbUser)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MasterWorkFormSize = FenbeNix.Net.sseMasterWorkFormSize.clngSizeLarge
        Me.MinimumSize = New System.Drawing.Size(710, 540)
        Me.Name = "frmMaintainUsers"
        Me.Text = ""
        Me.WebHelpURL = ""
        Me.Controls.SetChildIndex(Me.gbUser, 0)
        Me.Controls.SetChildIndex(Me.dgvUsers, 0)
        CType(Me.dgvUsers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbUser.ResumeLayout(False)
        Me.gbUser.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvUsers As System.Windows.Forms.DataGridView
    Friend WithEvents gbUser As System.Windows.Forms.GroupBox
    Friend WithEvents cboUserGroup As System.Windows.Forms.ComboBox
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents lblUserGroup As System.Windows.Forms.Label
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents txtEmailAddress As System.Windows.Forms.TextBox
    Friend WithEvents lblEmailAddress As System.Windows.Forms.Label
    Friend WithEvents txtFullName As System.Windows.Forms.TextBox
    Friend WithEvents lblFullName As System.Windows.Forms.Label
    Friend WithEvents colUsername As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colUserGroup As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colFullName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colEmailAddress As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLoggedOnAt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colClear As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colDelete As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents btnCancelAdd As System.Windows.Forms.Button
End Class
