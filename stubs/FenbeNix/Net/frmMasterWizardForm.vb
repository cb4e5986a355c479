' Stand-in for the maker's framework (FenbeNix.Net): the master wizard base form (header, Back / Next / Finish / Cancel buttons).
Namespace FenbeNix.Net

    ''' <summary>
    ''' Back (btnBack) raises TakeActionNowBack, Next (btnNext) raises TakeActionNowNext, Finish (btnFinish) closes with
    ''' DialogResult.OK and Cancel (btnCancel) closes with DialogResult.Cancel.
    ''' </summary>
    Public Class frmMasterWizardForm
        Inherits frmMasterBase

        Public Event TakeActionNowNext()
        Public Event TakeActionNowBack()

        Private ReadOnly btnCancel As Button
        Private ReadOnly btnFinish As Button
        Private ReadOnly btnNext As Button
        Private ReadOnly btnBack As Button
        Private mblnBackVisible As Boolean = True
        Private mblnNextVisible As Boolean = True
        Private mblnFinishVisible As Boolean = True

        Public Sub New()
            btnCancel = AddBarButton("btnCancel", "&Cancel", Sub() CloseWith(DialogResult.Cancel))
            btnFinish = AddBarButton("btnFinish", "&Finish", Sub() CloseWith(DialogResult.OK))
            btnNext = AddBarButton("btnNext", "&Next >", Sub() RaiseEvent TakeActionNowNext())
            btnBack = AddBarButton("btnBack", "< &Back", Sub() RaiseEvent TakeActionNowBack())
        End Sub

        ''' <summary>A wizard is never made smaller than the size it was shown at: its pages are laid out for that size.</summary>
        Protected Overrides Sub OnLoad(e As EventArgs)
            Dim sizShown As Size = Size
            MyBase.OnLoad(e)
            Size = New Size(Math.Max(Width, sizShown.Width), Math.Max(Height, sizShown.Height))
        End Sub

#Region "Button properties"

        Public Property BackButtonVisible As Boolean
            Get
                Return mblnBackVisible
            End Get
            Set(value As Boolean)
                mblnBackVisible = value
                btnBack.Visible = value
            End Set
        End Property

        Public Property BackButtonEnabled As Boolean
            Get
                Return btnBack.Enabled
            End Get
            Set(value As Boolean)
                btnBack.Enabled = value
            End Set
        End Property

        Public Property NextButtonVisible As Boolean
            Get
                Return mblnNextVisible
            End Get
            Set(value As Boolean)
                mblnNextVisible = value
                btnNext.Visible = value
            End Set
        End Property

        Public Property NextButtonEnabled As Boolean
            Get
                Return btnNext.Enabled
            End Get
            Set(value As Boolean)
                btnNext.Enabled = value
            End Set
        End Property

        Public Property FinishButtonVisible As Boolean
            Get
                Return mblnFinishVisible
            End Get
            Set(value As Boolean)
                mblnFinishVisible = value
                btnFinish.Visible = value
            End Set
        End Property

        Public Property FinishButtonEnabled As Boolean
            Get
                Return btnFinish.Enabled
            End Get
            Set(value As Boolean)
                btnFinish.Enabled = value
            End Set
        End Property

#End Region

#Region "Enable / disable"

        Public Sub EnableBackButton()
            btnBack.Enabled = True
        End Sub

        Public Sub DisableBackButton()
            btnBack.Enabled = False
        End Sub

        Public Sub EnableNextButton()
            btnNext.Enabled = True
        End Sub

        Public Sub DisableNextButton()
            btnNext.Enabled = False
        End Sub

        Public Sub EnableFinishButton()
            btnFinish.Enabled = True
        End Sub

        Public Sub DisableFinishButton()
            btnFinish.Enabled = False
        End Sub

#End Region

    End Class

End Namespace
