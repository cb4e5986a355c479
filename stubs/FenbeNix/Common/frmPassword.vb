' Stand-in for the maker's framework (FenbeNix.Common): the set-up password dialog.
Namespace FenbeNix.Common

    ''' <summary>Asks for a password (txtPassword, masked); read Password after ShowDialog.</summary>
    Public Class frmPassword
        Inherits FenbeNix.Net.frmMasterDialog

        Private ReadOnly lblPassword As New Label With {.Name = "lblPassword", .Text = "Password:", .AutoSize = True, .Location = New Point(12, 61)}
        Private ReadOnly txtPassword As New TextBox With {.Name = "txtPassword", .PasswordChar = "*"c, .Location = New Point(90, 58), .Width = 230}

        Public Sub New()
            ClientSize = New Size(340, 130)
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            Controls.Add(lblPassword)
            Controls.Add(txtPassword)
            Controls.SetChildIndex(lblPassword, 0)
            Controls.SetChildIndex(txtPassword, 0)
        End Sub

        Protected Overrides Sub OnShown(e As EventArgs)
            MyBase.OnShown(e)
            txtPassword.Focus()
        End Sub

        ''' <summary>The text typed, "" unless the dialog closed with OK.</summary>
        Public ReadOnly Property Password As String
            Get
                Return If(DialogResult = DialogResult.OK, txtPassword.Text, "")
            End Get
        End Property

    End Class

End Namespace
