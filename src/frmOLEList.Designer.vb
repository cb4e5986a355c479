<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOLEList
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
        Me.chkDelete = New System.Windows.Forms.CheckBox
        Me.lstWordfiles = New System.Windows.Forms.CheckedListBox
        Me.SuspendLayout()
        '
        'chkDelete
        '
        Me.chkDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkDelete.AutoSize = True
        Me.chkDelete.Location = New System.Drawing.Point(268, 393)
        Me.chkDelete.Name = "chkDelete"
        Me.chkDelete.Size = New System.Drawing.Size(134, 17)
        Me.chkDelete.TabIndex = 1
        Me.chkDelete.Text = "Delete items not ticked"
        Me.chkDelete.UseVisualStyleBackColor = True
        '
        'lstWordfiles
        '
        Me.lstWordfiles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstWordfiles.Location = New System.Drawing.Point(12, 50)
        Me.lstWordfiles.Name = "lstWordfiles"
        Me.lstWordfiles.Size = New System.Drawing.Size(387, 334)
        Me.lstWordfiles.TabIndex = 0
        Me.lstWordfiles.ThreeDCheckBoxes = True
        '
        'frmOLEList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(411, 465)
        Me.Controls.Add(Me.lstWordfiles)
        Me.Controls.Add(Me.chkDelete)
        Me.Name = "frmOLEList"
        Me.Text = "frmOLE"
        Me.Controls.SetChildIndex(Me.chkDelete, 0)
        Me.Controls.SetChildIndex(Me.lstWordfiles, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkDelete As System.Windows.Forms.CheckBox
    Friend WithEvents lstWordfiles As System.Windows.Forms.CheckedListBox
End Class
