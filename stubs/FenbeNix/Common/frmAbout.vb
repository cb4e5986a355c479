' Stand-in for the maker's framework (FenbeNix.Common): the About box.
Namespace FenbeNix.Common

    ''' <summary>Shows the application name and build (lblAppName, lblAppBuild); OK closes it.</summary>
    Public Class frmAbout
        Inherits FenbeNix.Net.frmMasterDialog

        Private ReadOnly lblAppName As New Label With {.Name = "lblAppName", .AutoSize = True, .Location = New Point(12, 60)}
        Private ReadOnly lblAppBuild As New Label With {.Name = "lblAppBuild", .AutoSize = True, .Location = New Point(12, 82)}

        Public Sub New()
            ClientSize = New Size(360, 150)
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            lblAppName.Font = New Font(Font.FontFamily, 10, FontStyle.Bold)
            Controls.Add(lblAppName)
            Controls.Add(lblAppBuild)
            Controls.SetChildIndex(lblAppName, 0)
            Controls.SetChildIndex(lblAppBuild, 0)
            CommentsButtonAlwaysHidden = True
            ActionButtonVisible = False
            btnCancel.Visible = False
            AcceptButtonIsOK()
        End Sub

        Public Property FormAppName As String
            Get
                Return lblAppName.Text
            End Get
            Set(value As String)
                lblAppName.Text = value
            End Set
        End Property

        Public Property FormAppBuild As String
            Get
                Return lblAppBuild.Text
            End Get
            Set(value As String)
                lblAppBuild.Text = value
            End Set
        End Property

    End Class

End Namespace
