' Stand-in for the maker's framework (FenbeNix.Common): the logon component's own plain logon dialog.
Namespace FenbeNix.Common

    ''' <summary>Server, database, user name, password and kind of user, with the caller's comment; OK / Cancel.</summary>
    Friend Class frmLogon
        Inherits Form

        Friend lblComment As New Label With {.Left = 12, .Top = 10, .Width = 356, .Height = 44}
        Friend txtServer As New TextBox
        Friend txtDatabase As New TextBox
        Friend txtUserName As New TextBox
        Friend txtPassword As New TextBox With {.UseSystemPasswordChar = True}
        Friend chkExistingUser As New CheckBox With {.Text = "Existing user", .Left = 110, .Top = 172, .Width = 258}

        Public Sub New()
            Dim btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Left = 200, .Top = 204, .Width = 80}
            Dim btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Left = 288, .Top = 204, .Width = 80}
            Dim intTop As Integer = 60
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            StartPosition = FormStartPosition.CenterScreen
            ClientSize = New Size(380, 240)
            Controls.Add(lblComment)
            For Each itm In {("Server:", txtServer), ("Database:", txtDatabase), ("User name:", txtUserName), ("Password:", txtPassword)}
                Controls.Add(New Label With {.Text = itm.Item1, .Left = 12, .Top = intTop + 3, .Width = 90})
                itm.Item2.SetBounds(110, intTop, 258, 22)
                Controls.Add(itm.Item2)
                intTop += 28
            Next
            Controls.Add(chkExistingUser)
            Controls.Add(btnOK)
            Controls.Add(btnCancel)
            AcceptButton = btnOK
            CancelButton = btnCancel
        End Sub

    End Class

End Namespace
