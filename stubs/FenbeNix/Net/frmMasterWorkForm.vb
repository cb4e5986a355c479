' Stand-in for the maker's framework (FenbeNix.Net): the master work form base (header, OK / Action / Close buttons).
Namespace FenbeNix.Net

    Public Enum sseMasterWorkFormSize
        clngSizeNormal = 0
        clngSizeLarge = 1
    End Enum

    ''' <summary>
    ''' A work form is the dialog chrome with a Close button (btnCancel, "&amp;Close") in place of Cancel and the
    ''' OK button hidden until OKButtonVisible is set; the Action button (btnAction) raises TakeActionNow.
    ''' </summary>
    Public Class frmMasterWorkForm
        Inherits frmMasterDialog

        Public Sub New()
            btnCancel.Text = "&Close"
            OKButtonVisible = False
        End Sub

        ''' <summary>Size preset chosen in the designer (the designer's own sizes stand).</summary>
        Public Property MasterWorkFormSize As sseMasterWorkFormSize = sseMasterWorkFormSize.clngSizeNormal

    End Class

End Namespace
