Module modShowForms

#Region "Wizard forms"

  ' Specific wizard (intended for stores incoming/outgoing)
  Public Function ShowWizardForm(ByVal strFormMode As String, ByVal strDocumentNo As String) As Boolean

    ' Purpose : Sets up the generic wizard form with values appropriate to stores

    Dim strComment As String = ""       ' Accumulate form's comment string
    Dim frm As New frmWizard            ' Generic wizard form
    Dim sizForm As New Size             ' Size for wizard form

    sizForm.Width = 620
    sizForm.Height = 480
    With frm
      .FormCaption = clsGlobals.gstrAppTitle
      ' Form's comment varies in display according to form mode
      Select Case strFormMode
        Case "New"
          strComment = "Create a new requisition."
        Case "Edit"
          strComment = "Edit requisition " & strDocumentNo
        Case "Copy"
          strComment = "Make a copy of requisition " & strDocumentNo
        Case "AddItem"
          strComment = "Add a new item to the requisition on screen."
        Case Else
      End Select
      ' For a mode other than the four listed, Case Else leaves the comment as "".
      .FormComment = strComment
      ' Other controls
      .MelvizaLogoVisible = clsGlobals.gdl.MelvizaLogoVisible
      .TopBitsVisible = False                   ' Hides controls which only appear when a certain option
      .CommentsButtonAlwaysHidden = True        '   is set (see control help)
      ' Visibility of buttons (*MUST* set FinishButtonEnabled to False before
      '   hiding this button - see control help)
      .BackButtonVisible = True
      .BackButtonEnabled = True
      .NextButtonVisible = True
      .NextButtonEnabled = True
      .FinishButtonVisible = True
      .FinishButtonEnabled = True
      ' Supply enough information for wizard form to be able to set up itself
      .FormMode = strFormMode
      .DocumentNo = strDocumentNo
      ' The size is applied before ShowDialog, so CenterScreen centres the 620 x 480 window.
      .Size = sizForm
      .StartPosition = FormStartPosition.CenterScreen
      ' ShowDialog is modal, so AllDone is read only after the user closes the wizard. That value
      ' is what the caller gets back.
      .ShowDialog()
      ShowWizardForm = .AllDone
    End With

  End Function

#End Region

#Region "Other forms"

  ' Stores goods receipt
  Public Sub ShowGR(ByVal strDocumentType As String)

    ' Purpose : Shows the Supplier Receipts and Returns form and selects a document for
    ' the given type

    Dim strComment As String
    Dim frm As New frmStoresGR      ' Form to show

    With frm
      strComment = "Receive goods form a supplier against a PO, or return goods from a particular goods receipt."
      strComment &= " Select source document, enter quantities in the yellow cells and press 'Save'."
      .FormCaption = "Supplier Receipts and Returns"
      .FormComment = strComment
      .FenbeNixLogoVisible = True
      .CommentsButtonAlwaysHidden = True
      .TopBitsVisible = True
      .OKButtonVisible = True
      .OKButtonText = "&Save"
      .DocumentType = strDocumentType
      ' Show is modeless, so this returns at once and the caller gets no result. The form stays
      ' open after frm goes out of scope.
      .Show()
    End With

  End Sub

  ' Setup users form
  Public Sub ShowMaintainUsers()

    ' Purpose : Creates an instance of frmMaintainUsers which allows the editing of
    '            user's details.

    Dim strComment As String
    Dim frm As New frmMaintainUsers
    With frm
      strComment = "Add users who will use only this program by completing the boxes below and pressing 'Add'."
      strComment &= " Change a user's group by double-clicking the user logon column. The 'Full Name'"
      strComment &= " and 'Email' columns are editable in the grid."
      strComment &= " Tick 'Clear' or 'Delete' to clear or delete logon on save."
      .FormCaption = "Maintain Users"
      .FormComment = strComment
      .FenbeNixLogoVisible = True                    ' Other controls
      .CommentsButtonAlwaysHidden = True
      .TopBitsVisible = True
      .ActionButtonVisible = True
      .ActionButtonText = "&Save"
      ' Modeless like the goods receipt form, so any save happens inside the form after this
      ' returns.
      .Show()
    End With

  End Sub

  ' General program settings 
  Public Sub ShowMaintainSettings()

    ' Purpose : Creates an instance of frmMaintainSettings which allows the editing of
    '            program settings.

    Dim strComment As String
    Dim frm As New frmMaintainSettings
    With frm
      strComment = "Maintain settings used by the requisition wizard."
      strComment &= " Changes will apply immediately for you and at the next logon for other users."
      .FormCaption = "Maintain Wizard Settings"
      .FormComment = strComment
      .FenbeNixLogoVisible = True
      .TopBitsVisible = True
      .CommentsButtonAlwaysHidden = True
      .OKButtonVisible = True
      .OKButtonText = "&OK"
      ' Modeless, so the caller cannot tell whether settings were changed.
      .Show()
    End With

  End Sub

  ' OLE Fix form
  Public Sub ShowOLEFix()

    ' Purpose : Creates an instance of frmOLEFix which allows the fixing of requisition/
    '            purchase order attachments. 
    Dim frm As New frmOLEFix            ' Form to show

    Dim strComment As String = "Search for Requisition/Purchase Order pairs and fix the Word documents embedded in the PO so that they are the"
    strComment &= " same as those in the Requisition. Select a type and reference information (or click 'All') and select dates then press 'Find'."

    With frm
      ' Standard stuff
      .FormCaption = "Fix Requisition Attachments"
      .FormComment = strComment       ' Form's comment string
      .FenbeNixLogoVisible = True        ' Other controls
      .TopBitsVisible = True
      .CommentButtonVisible = False
      .ActionButtonVisible = True
      .ActionButtonText = "Fix"
      ' Modeless, so any fixing is done by the form after this sub has returned.
      .Show()       ' Display
    End With

  End Sub

#End Region

#Region "Dialogs"

  ' OLE List
  Public Function ShowOLEList(ByVal strDocumentNo As String, ByVal strRefNo As String) As String()

    ' Purpose : Displays a listview of OLE documents to upload. Ticking boxes populates
    '            the SelectedDocuments property of
    '             the form with filenames

    Dim strComment As String    ' Form's comment string
    Dim frm As New frmOLEList   ' Form to show

    ' Set up form and show dialog
    strComment = "The documents below have been saved to your PC, to be attached to " & strDocumentNo & "."
    strComment &= " Tick those you wish to upload now. Tick 'Delete' to remove any" & " of the others."
    With frm
      ' Standard stuff
      .FormCaption = "OLE Documents for " & strDocumentNo
      .FormComment = strComment
      .FenbeNixLogoVisible = True        ' Other controls
      .TopBitsVisible = True
      .CommentButtonVisible = False
      .OKButtonVisible = True
      .OKButtonText = "&Select"
      .DocumentNo = strDocumentNo
      ' CInt throws InvalidCastException if strRefNo is not numeric, and rounds fractional
      ' text such as "2.5" to the even value 2.
      .RefNo = CInt(strRefNo)
      .ShowDialog()
      ' Read after the dialog closes. This holds only the filenames ticked in the list.
      ShowOLEList = .SelectedDocuments
    End With

  End Function

  ' Select requisition
  Public Function ShowSelectReq(ByVal strFormMode As String) As String

    ' Purpose : Displays a dialog

    Dim frm As New frmSelectReq
    With frm
      ' Standard stuff
      .FormCaption = "Select Requisition"
      .FormComment = ""
      .FenbeNixLogoVisible = True        ' Other controls
      .TopBitsVisible = False
      .CommentsButtonAlwaysHidden = True
      .OKButtonVisible = True
      .OKButtonText = "&Select"
      .FormMode = strFormMode
      .ShowDialog()
      ' Return 
      ShowSelectReq = .SelectedDocument
    End With
  End Function

  ' Setup password with caption
  Public Function ShowPasswordForm(ByVal strCaption As String) As String

    ' Purpose : Displays a dialog asking for the setup password

    Dim strPassword As String = ""        ' Returns the password
    Dim frm As New FenbeNix.Common.frmPassword  ' Setup password form
    With frm
      ' frmPassword is configured through its frmMasterDialog view to reach the shared dialog
      ' settings. CType throws InvalidCastException if frmPassword does not derive from that
      ' class.
      With CType(frm, FenbeNix.Net.frmMasterDialog)
        .FormCaption = strCaption
        .FormComment = ""
        .CommentsButtonAlwaysHidden = True
        .OKButtonVisible = True
        .OKButtonText = "&OK"
        .AcceptButtonIsOK()
      End With
      .StartPosition = FormStartPosition.CenterScreen
      .ShowDialog()
      ' Read after the dialog closes. The value stays "" only if the form leaves Password empty.
      strPassword = .Password
    End With

    ShowPasswordForm = strPassword

  End Function

#End Region

#Region "About"

  Public Sub ShowOptionsForm()

    ' Purpose : Show form for the user to modify their personal options (for this
    ' program)
    Dim strComment As String

    strComment = "Set your personal options for " & clsGlobals.gstrAppTitle & " which don't appear on the ribbon."
    ' The form is created inline and never stored. It exists only for the life of this modal
    ' dialog.
    With New frmUserOptions
      .FormCaption = clsGlobals.gdl.AppAndVersion(2)
      .FormComment = strComment
      .MelvizaLogoVisible = clsGlobals.gdl.MelvizaLogoVisible
      .TopBitsVisible = True
      .CommentsButtonAlwaysHidden = True
      .OKButtonVisible = True
      .StartPosition = FormStartPosition.CenterScreen
      .ShowDialog()
    End With


  End Sub

  Public Sub ShowAboutForm()

    ' Purpose: Lays out frmAbout
    Dim frm As New FenbeNix.Common.frmAbout

    With frm
      .FormCaption = "About " & clsGlobals.gstrAppTitle
      .FormAppName = clsGlobals.gstrAppTitle & " " & GetAppVersion(3)
      .FormAppBuild = "Build " & My.Application.Info.Version.Revision
      .MelvizaLogoVisible = True
      .StartPosition = FormStartPosition.CenterScreen
      .ShowDialog()
    End With

  End Sub

#End Region

End Module

<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "16.10.0.0"),  _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
Partial Friend NotInheritable Class MySettings
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    ''' <summary>
    ''' Synchronized wraps the single shared instance so that settings can be read and written from
    ''' more than one thread.
    ''' </summary>
    Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
    
    ''' <summary>
    ''' Every caller shares this one instance, so a change made through it is seen everywhere in the
    ''' add-in.
    ''' </summary>
    Public Shared ReadOnly Property [Default]() As MySettings
        Get
            Return defaultInstance
        End Get
    End Property
End Class
