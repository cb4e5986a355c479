' Stand-in for the maker's framework (FenbeNix.Net): the master dialog base form (header, OK / Cancel / Action buttons).
Namespace FenbeNix.Net

    ''' <summary>
    ''' OK (btnOK) closes with DialogResult.OK, so FormClosing handlers validate on OK and may set e.Cancel;
    ''' Cancel (btnCancel) closes with DialogResult.Cancel; Action (btnAction, hidden by default) raises TakeActionNow.
    ''' </summary>
    Public Class frmMasterDialog
        Inherits frmMasterBase

        ''' <summary>Raised when the Action button is pressed.</summary>
        Public Event TakeActionNow()

        Friend ReadOnly btnCancel As Button
        Private ReadOnly btnOK As Button
        Private ReadOnly btnAction As Button
        Private mblnOKButtonVisible As Boolean = True
        Private mblnActionButtonVisible As Boolean

        Public Sub New()
            btnCancel = AddBarButton("btnCancel", "&Cancel", Sub() CloseWith(DialogResult.Cancel))
            btnOK = AddBarButton("btnOK", "&OK", Sub() CloseWith(DialogResult.OK))
            btnAction = AddBarButton("btnAction", "&Action", Sub() RaiseEvent TakeActionNow())
            btnAction.Visible = False
            CancelButton = btnCancel
        End Sub

        Public Property OKButtonVisible As Boolean
            Get
                Return mblnOKButtonVisible
            End Get
            Set(value As Boolean)
                mblnOKButtonVisible = value
                btnOK.Visible = value
            End Set
        End Property

        Public Property OKButtonText As String
            Get
                Return btnOK.Text
            End Get
            Set(value As String)
                btnOK.Text = value
            End Set
        End Property

        Public Property ActionButtonVisible As Boolean
            Get
                Return mblnActionButtonVisible
            End Get
            Set(value As Boolean)
                mblnActionButtonVisible = value
                btnAction.Visible = value
            End Set
        End Property

        Public Property ActionButtonText As String
            Get
                Return btnAction.Text
            End Get
            Set(value As String)
                btnAction.Text = value
            End Set
        End Property

        ''' <summary>Makes Enter press OK.</summary>
        Public Sub AcceptButtonIsOK()
            AcceptButton = btnOK
        End Sub

        Public Sub EnableOKButton()
            btnOK.Enabled = True
        End Sub

        Public Sub DisableOKButton()
            btnOK.Enabled = False
        End Sub

        Public Sub EnableActionButton()
            btnAction.Enabled = True
        End Sub

        Public Sub DisableActionButton()
            btnAction.Enabled = False
        End Sub

    End Class

End Namespace
