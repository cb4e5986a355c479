Imports Excel = Microsoft.Office.Interop.Excel
Imports FenbeNix.Common
Imports FenbeNix.Common.clsProactisPopulate
Imports FenbeNix.Common.clsCommonForms
Imports FenbeNix.Net
Imports FenbeNix.Net.ssRegistryServices
Imports FenbeNix.Net.ssControls
Imports FenbeNix.Net.ssDatesAndTimes

Partial Public Class frmWizard
    Inherits FenbeNix.Net.frmMasterWizardForm

    'TAKEING CARE OF ACTIONS WHEN 'NEXT' BUTTON IS PRESSED
    Private Sub Me_TakeActionNowNext() Handles Me.TakeActionNowNext


        ' Handles Next for the current wizard step. It validates the page, stores choices under
        ' mstrMyRegistryKey in HKCU, and moves gintWizStep on, while a failed check exits without
        ' moving.
        Dim lngMyCount As Integer
        Dim lintAction As Integer

        Dim blnUnlocked As Boolean

        Dim strTorP As String

        Dim pobjExcel As Excel.Application

        ' This is the host Excel application, and it is released at the end.
        pobjExcel = Globals.ThisAddIn.Application

        With Me

            Select Case gintWizStep

                Case mgcInfo

                    If .rbPriced.Checked = False And .rbUnpriced.Checked = False And .rbTransfer.Checked = False Then
                        MessageBox.Show("You must select a request type.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    If gdl.DreamVersion = 0 Then
                        txt2Acc.Visible = False
                        lbl2Acc.Visible = False
                    End If

                    If clsProactisLookups.AmIaBuyer(gdl, gdl.UserName) Then
                        .chkRouteToBuyer.Checked = False
                        .chkRouteToBuyer.Enabled = False
                        ' blnUnlocked is True only for buyers. It later decides whether the
                        ' delivery-changed flag in C4 is reset.
                        blnUnlocked = True
                    End If

                    mblnLoading = True
                    ' mblnLoading is True only around this assignment. A missing key defaults to
                    ' ticked only when gdl.DreamVersion is 0.
                    .chkGenOnly.Checked = ssReadKeyInHKCU(mstrMyRegistryKey, "Generic Items Only", gdl.DreamVersion = 0, False)
                    mblnLoading = False

                    ' These are shown only for exactly "Y". Any other value hides them.
                    .txtCatNo.Visible = gcRWS.CatalogueNoMandatory = "Y"
                    .lblCatNo.Visible = gcRWS.CatalogueNoMandatory = "Y"

                    .lblUoM2.Visible = gcRWS.AllowPriceUom = "Y"
                    .cboUoM2.Visible = gcRWS.AllowPriceUom = "Y"

                    'IF THE RWS DEFAULT ACCOUNT IS BLANK, DITCH THE OPTION TO PUT IT ON THE REQUISITION.

                    If gcRWS.DefaultAccount = "" Then
                        .chkDefSupp.Checked = False
                        .chkDefSupp.Enabled = False
                    End If

                    'IF THE RWS DEFAULT ITEM IS BLANK, DITCH THE OPTION TO PUT IT ON THE REQUISITION.

                    If gcRWS.DefaultItem = "" Then
                        .chkDefItem.Checked = False
                        .chkDefItem.Enabled = False
                    End If

                    '29-07-22
                    If .rbTransfer.Checked Then
                        ' Transfers and requisitions keep separate template-or-prototype choices,
                        ' and both default to "T".
                        strTorP = ssReadKeyInHKCU(mstrMyRegistryKey, "TorP TF", "T", False)
                    Else
                        strTorP = ssReadKeyInHKCU(mstrMyRegistryKey, "TorP RQ", "T", False)
                    End If

                    ' Any stored value other than "T" or "P" leaves both radio buttons and
                    ' mstrTorP as they were.
                    Select Case strTorP
                        Case "T"
                            .rbTemplates.Checked = True
                            mstrTorP = "T"
                        Case "P"
                            .rbPrototypes.Checked = True
                            mstrTorP = "P"
                    End Select


                    ' The ledger and department combos are filled only on the first pass through
                    ' this step. Later passes keep the current selections.
                    If mblnFirstLoad(mgcInfo) = True Then
                        'POPULATE THE LEDGER COMBO WITH PROTOTYPES
                        PopulateLedgerCombo(gdl, .cboLedgers, FenbeNix.Common.sseLedgerComboFillMethod.sseRequisitionLedgers, True, False, "P", "", False, Nothing, Nothing, False, "", False)

                        'USER CHOSE TO ENTER A NEW REQUISITION...
                        'POPULATE THE DEPARTMENT COMBO.
                        PopulateDepartmentCombo(gdl, .cboDepts, True, clsFenbeNixCommonGlobals.gcSS.LongDepartment, False, False, Nothing, "", False)

                        mblnFirstLoad(mgcInfo) = False

                        If mstrFormMode = "New" Then

                            ' Order matters here. The RWS ledger is applied first, and a
                            ' remembered ledger, if present, replaces it.
                            If gcRWS.Ledger <> "" Then
                                SetComboValueFromColumn(.cboLedgers, 1, gcRWS.Ledger, False)
                            End If

                            'IF THE USER HAS TICKED THE REMEMBER BOX
                            If ssReadKeyInHKCU(mstrMyRegistryKey, "Ledger", "", False) <> "" Then
                                SetComboValueFromColumn(.cboLedgers, 1, ssReadKeyInHKCU(mstrMyRegistryKey, "Ledger", "", False), False)
                            End If

                            'IF THE USER HAS TICKED THE REMEMBER BOX
                            If ssReadKeyInHKCU(mstrMyRegistryKey, "Department", "", False) <> "" Then
                                SetComboValueFromColumn(.cboDepts, 1, ssReadKeyInHKCU(mstrMyRegistryKey, "Department", "", False), False)
                            End If

                        Else
                            'RE-POPULATE THE CONTROLS FOR AN EXISTING TEMPLATE.  MUST
                            'BE DONE EVERY TIME AS LEDGER SELECTION IS NOT SAVED IN CDOC.

                            SetComboValueFromColumn(.cboLedgers, 1, cDoc.Ledger, False)

                            SetComboValueFromColumn(.cboDepts, 1, cDoc.Department, False)

                        End If

                    End If

                    ' 29-07-22
                    If mstrFormMode = "New" Then

                        'SET UP THE WORKSHEETS AND THE FONT
                        If .rbTransfer.Checked Then
                            ' The sheet name follows the request type.
                            AddSheetWithName("Stores Requisition")
                        Else
                            AddSheetWithName("Purchase Requisition")
                        End If

                        SetStandardFont("A")

                        'FORMAT THE SHEET BY LOCKING AND UNLOCKING CELLS
                        PreFormatSheet()

                        If .rbTransfer.Checked = False Then

                            If blnUnlocked = True Then

                                'WRITE A FLAG INTO THE SHEET TO SAY THAT THE DEL ADD IS OK - i.e. - default is ok
                                UnLockWorksheet()

                                ' C4 is written only between UnLockWorksheet and LockWorksheet, so
                                ' the sheet is locked again afterwards. The "FALSE"
                                ' delivery-changed flag is written only for buyers.
                                pobjExcel.Cells(4, 3) = "FALSE"                      'SET DEL CHANGED FLAG TO FALSE.
                                pobjExcel.Cells(4, 3).Font.ColorIndex = 34

                                LockWorksheet()

                            End If

                        End If

                        ' A Nothing result only warns and the wizard continues. mdtBackStop is the
                        ' upper bound for the delivery date checked on the supplier step.
                        mdtBackStop = clsProactisLookups.GetLastPeriodEnd(gdl)

                        If mdtBackStop = Nothing Then
                            MessageBox.Show("There is a problem getting the latest delivery date you can use." & vbCrLf & "Please contact support.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If

                        ' End 29-07-22

                        'ADD THE REQUISITION HEADER TO THE WORKSHEET.
                        WriteHeaderToExcel()

                        If .rbTemplates.Checked = True Then
                            strTorP = "T"
                        Else
                            strTorP = "P"
                        End If

                        If .rbTransfer.Checked Then

                            .lblLedgers.Visible = False
                            .cboLedgers.Visible = False

                            .lblMainLoc.Visible = True
                            .lblLocFrom.Visible = True
                            .lblLocTo.Visible = True
                            .cboMainLoc.Visible = True
                            .cboLocFrom.Visible = True
                            .cboLocTo.Visible = True

                            'POPULATE THE CONTROLS FOR A TRANSFER.
                            PopulateLocationCombo(gdl, .cboMainLoc, False, False, Nothing, False, False)

                            ' This runs after the main location combo has been filled.
                            SetStockLocations()

                            ' The comments page is not offered for transfers.
                            .chkShowReferences.Checked = False
                            .chkShowReferences.Enabled = False

                        Else

                            .lblLedgers.Visible = True
                            .cboLedgers.Visible = True

                            .lblMainLoc.Visible = False
                            .lblLocFrom.Visible = False
                            .lblLocTo.Visible = False
                            .cboMainLoc.Visible = False
                            .cboLocFrom.Visible = False
                            .cboLocTo.Visible = False

                            ' This is the remembered item-groups option, which defaults to
                            ' unticked.
                            .chkOneItemGroup.Checked = ssReadKeyInHKCU(mstrMyRegistryKey, "Item Groups", False, False)

                            If gcRWS.UseTasks = "Y" Then
                                PopulateTaskCombo(gdl, .cboTasks)
                            End If

                            '28.11.06 Note comment checkbox can only be used once
                            .chkShowReferences.Checked = ssReadKeyInHKCU(mstrMyRegistryKey, "Show Comments", True, False)
                            .chkShowReferences.Enabled = True

                        End If

                        'STORE THE REQUEST TYPE IN A VARIABLE.
                        If .rbPriced.Checked Then lintAction = 1
                        If .rbUnpriced.Checked Then lintAction = 2
                        If .rbTransfer.Checked Then lintAction = 3
                        ssWriteKeyInHKCU(mstrMyRegistryKey, "Action", lintAction)


                        'REMEMBER ANY SELECTIONS MADE ON THIS FORM
                        If .chkQuickStart.Enabled = True Then
                            ssWriteKeyInHKCU(mstrMyRegistryKey, "Quick Start", .chkQuickStart.Checked)
                        End If
                        If chkStraightToItems.Enabled Then
                            ssWriteKeyInHKCU(mstrMyRegistryKey, "Straight To Items", .chkStraightToItems.Checked)
                        End If

                        'IF IT IS A NEW DOCUMENT, GO TO THE FIRST PAGE
                        .gbWizEssentials.Top = 12

                        gintWizStep = mgcEssentials

                    Else
                        'IF IT IS AN EXISTING DOCUMENT.
                        'IF IT IS AN EXISTING DOCUMENT THEN OPEN THE COMMENTS SECTION.

                        'DISABLE THE HEADER BUTTON.
                        .cmdOLEheader.Enabled = False
                        Me.cmdOLEheader.Enabled = False

                        'DISABLE THE SUPPLIER GROUP BOX
                        .gbWizSupplier.Visible = False

                        ' Copying with references goes to the comments page first, while amending
                        ' goes straight to items.
                        If mblnCopyingWithRefs = True Then
                            'ASSUMING WE'RE COPYING A DOCUMENT AND WE'RE NOT BEING ASKED FOR THE COMMENTS THEN GO
                            'STRAIGHT TO THE ITEMS GROUPBOX AND DISABLE THE COMMENTS BUTTON.
                            'IF WE'RE COPYING AND THE IS SELECTED THEN POPULATE THE COMMENT CONTROLS
                            SetUpReferences()
                            .gbWizComments.Top = 12
                            gintWizStep = mgcComments

                        Else
                            'ELSE WE'RE AMENDING - FORBID THE USER FROM CHANGING THE COMMENTS
                            'MARK THE COMMENT AS COMPLETE AND GO STRAIGHT THE ITEMS.
                            .gbWizItems.Top = 12
                            gintWizStep = mgcItems
                            ' The supplier step, which fills the item list for New, is skipped here.
                            SetUpItems()

                        End If

                        'FILL IN THE COMMENT IF THIS IS AN EXISTING DOCUMENT.
                        If mstrFormMode <> "New" Then
                            ' The comments box is filled only when it is editable.
                            If .txtComments.Enabled Then
                                .txtComments.Text = cDoc.ExtComments
                            End If
                        End If

                        'start 29-07-22
                        'NAVIGATE TO THE END OF ANY DOCUMENT THAT'S BEING AMENDED.
                        lngMyCount = gintHeaderRow

                        ' Column A is scanned from row 8 down to the first cell whose displayed
                        ' text is empty. The rows must be filled without gaps, because any blank
                        ' cell ends the scan early.
                        Do Until pobjExcel.Cells(lngMyCount, mgcLineNo).Text = ""
                            'LOOKS FOR THE FIRST CELL WITH NO TEXT IN IT...IN AN EXISTING ORDER.
                            lngMyCount = lngMyCount + 1
                        Loop

                        'USE RUNNING HISTORY TO SET UP NO OF ITEMS ALREADY WRITTEN INTO SHEET.
                        gintItemCount = lngMyCount - gcFirstItemLine

                        ' With rows 8 to 12 filled, the scan stops at 13. That gives gintItemCount
                        ' = 13 - 9 = 4 and mintRow = 13, so row 8 is not counted as an item.
                        mintRow = lngMyCount

                        ' The running total is read back from K4 (row 4, column 11) of the active
                        ' sheet, so that cell must hold the total the sheet was saved with.
                        mdblRunningTotal = pobjExcel.Cells(4, 11).Value

                        ' For example, 12.5 shows as "£12.50".
                        .txtRunTot.Text = Format(mdblRunningTotal, "£0.00")
                        ' End

                        If blnUnlocked = True Then

                            UnLockWorksheet()

                            ' This is the same flag reset as for a new document, again only for
                            ' buyers. Here the font colour of C4 is left as it is.
                            pobjExcel.Cells(4, 3) = "FALSE"                      'SET DEL CHANGED FLAG TO FALSE.
                            LockWorksheet()

                        End If

                    End If

                    If .chkQuickStart.Checked Then
                        ' Quick start and straight-to-items jump past the essentials checks
                        ' (ledger, locations, template, department) and their registry writes, so
                        ' whatever the controls already hold is used. This also happens for
                        ' existing documents, and the step set above is then overwritten by the
                        ' code after the label.
                        GoTo EssentialsChosen
                    ElseIf .chkStraightToItems.Checked Then
                        GoTo EssentialsChosen
                    End If

                Case mgcEssentials

                    'IF THE DOCUMENT IS FOR A TRANSFER THEN CHECK THE LOCATIONS AREN'T BLANK
                    If .rbTransfer.Checked Then
                        ' Index 0 is treated as the blank entry, so both 0 and -1 (nothing
                        ' selected) are rejected. The other combos below follow the same rule.
                        If .cboLocFrom.SelectedIndex <= 0 Then
                            MessageBox.Show("You must select a location to transfer from.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                        End If

                        If .cboLocTo.SelectedIndex <= 0 Then
                            MessageBox.Show("You must select a location to transfer to.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                        End If

                    Else

                        'CHECK THE LEDGER ISN'T BLANK
                        If .cboLedgers.SelectedIndex <= 0 Then
                            MessageBox.Show("You must select a ledger.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                        End If

                    End If

                    'CHECK THE TEMPLATE ISN'T BLANK
                    If Me.cboTemplates.SelectedIndex <= 0 Then
                        MessageBox.Show("You must select a template.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    'CHECK THE DEPARTMENT ISN'T BLANK OR INVALID
                    If Me.cboDepts.SelectedIndex <= 0 Then
                        MessageBox.Show("You must select a department.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    '29-07-22

                    If .rbTransfer.Checked Then
                        ' These are saved only after every check above passes, so an invalid page
                        ' leaves the previous choices stored.
                        If .rbTemplates.Checked Then
                            ssWriteKeyInHKCU(mstrMyRegistryKey, "TorP TF", "T")
                        Else
                            ssWriteKeyInHKCU(mstrMyRegistryKey, "TorP TF", "P")
                        End If
                    Else
                        If .rbTemplates.Checked Then
                            ssWriteKeyInHKCU(mstrMyRegistryKey, "TorP RQ", "T")
                        Else
                            ssWriteKeyInHKCU(mstrMyRegistryKey, "TorP RQ", "P")
                        End If
                    End If
                    '29-07-22

                    'REMEMBER TEMPLATE AND COMMENTS SELECTIONS MADE ON THIS FORM.
                    If .rbTransfer.Checked Then
                        ' Transfers remember locations and a transfer template. Requisitions
                        ' remember the ledger, the comments option, and a priced or unpriced
                        ' template kept separately.
                        ssWriteKeyInHKCU(mstrMyRegistryKey, "Main Location", .cboMainLoc.SelectedValue)
                        ssWriteKeyInHKCU(mstrMyRegistryKey, "From Location", .cboLocFrom.SelectedValue)
                        ssWriteKeyInHKCU(mstrMyRegistryKey, "To Location", .cboLocTo.SelectedValue)
                        ssWriteKeyInHKCU(mstrMyRegistryKey, "Transfer Template", .cboTemplates.SelectedValue)
                    Else

                        ssWriteKeyInHKCU(mstrMyRegistryKey, "Show Comments", .chkShowReferences.Checked)
                        ssWriteKeyInHKCU(mstrMyRegistryKey, "Ledger", .cboLedgers.SelectedValue)
                        If .rbPriced.Checked Then
                            ssWriteKeyInHKCU(mstrMyRegistryKey, "Priced Template", .cboTemplates.SelectedValue)
                        Else
                            ssWriteKeyInHKCU(mstrMyRegistryKey, "UnPriced Template", .cboTemplates.SelectedValue)
                        End If

                    End If

                    ssWriteKeyInHKCU(mstrMyRegistryKey, "Department", .cboDepts.SelectedValue)

' This label is reached both by falling through from the checks above and by the jump from the
' info step.
EssentialsChosen:
                    .gbWizEssentials.Visible = False

                    '29-07-22
                    ' Ledger and template selected need header on sheet for product codes
                    ' Not pre fetch
                    'FILL IN THE HEADER INFO FOR THE SPREADSHEET.
                    WriteHeaderToExcel()
                    ' End 29-07-22

                    .chkSuppItems.Visible = gcRWS.UseItemOptions = "Y"
                    .lblStatus.Visible = gcRWS.UseItemOptions = "Y"
                    .cboItemStatus.Visible = gcRWS.UseItemOptions = "Y"
                    .chkOneItemGroup.Visible = gcRWS.UseItemOptions = "Y"
                    .lblItemGroups.Visible = gcRWS.UseItemOptions = "Y"
                    .cboItemGroups.Visible = gcRWS.UseItemOptions = "Y"

                    If .chkShowReferences.Checked = True Then
                        'IF ITS TICKED, INITIALISE THE REFERENCE DETAILS CONTROLS AND MAKE ITS
                        SetUpReferences()
                        .gbWizComments.Top = 12
                        .gbWizComments.Left = 12
                        gintWizStep = mgcComments

                    Else
                        If .rbTransfer.Checked Then   '07-06-23

                            ' mblnPopping is True only while the transfer group list is filled and
                            ' cleared.
                            mblnPopping = True
                            PopulateItemGroups(lstTransferGroups1, 1, "ST", -99)
                            SelectAllOrNoneInListBox(lstTransferGroups1, False)
                            mblnPopping = False

                            .gbWizTransfer.Top = 12
                            gintWizStep = mgcTransfer

                        Else


                            '02.03.07 - CODE ADDED TO SKIP SUPPLIER PAGE IF SELECTED ITEM IS A QUICKORDER.
                            ' 07-06-23
                            If (.chkTask.Checked = True) Or (.rbUnpriced.Checked = True) Then


                                .gbWizSupplierSub.Visible = False
                                .chkSuppItems.Checked = False
                                .chkSuppItems.Enabled = False

                                .chkDefSupp.Checked = False
                                .chkDefSupp.Enabled = False

                                .chkEnterAddress.Checked = False
                                .chkEnterAddress.Enabled = False

                                .gbWizSupplier.Top = 12
                                gintWizStep = mgcSupplier

                            Else


                                ' 07-06-23 end

                                'POPULATE THE SUPPLIERS

                                If .lstSupplier.SelectedItems.Count = 0 Then
                                    .lstSupplier.Enabled = True

                                    .chkOneItemGroup.Enabled = True
                                    .chkSuppItems.Enabled = True

                                    If gcRWS.DefaultAccount <> "" Then
                                        .chkDefSupp.Enabled = True
                                    End If

                                    .txtFindAC.Enabled = True

                                    'POPULATE THE AC LIST BOX
                                    .lstSupplier.DataSource = mdtSuppliers
                                    .lstSupplier.ValueMember = "CODE"
                                    .lstSupplier.DisplayMember = "DESCRIPTION"

                                End If

                                'SET UP THE WIZARD TO HIGHLIGHT THE NEXT BOX, also when a supplier
                                'is still chosen from an earlier visit.
                                .gbWizSupplier.Top = 12
                                gintWizStep = mgcSupplier

                            End If

                            ' The handlers are called directly with Nothing for sender and
                            ' arguments, so that dependent controls follow the current ticks.
                            chkSuppItems_CheckedChanged(Nothing, Nothing)
                            'SUPPLIER ITEM PAGE ALSO APPEARS IF ITEM GROUP CHECKED (SAME CONTROL SETUP)
                            chkOneItemGroup_CheckedChanged(Nothing, Nothing)

                            'IF THE USER BYPASSES THIS SCREEN HOW TO SUPPOSED TO KNOW WHAT DEL AND INV
                            'ADDRESS TO USE.
                            'IF CHECK STRAIGHT TO ITEMS HAS BEEN TICKED THEN SELECT DEL AND INV ADDRESS
                            'VALUES AND GO STRAIGHT INTO ITEM INPUT.

                            'ADD THE DELIVERY AND INVOICE ADDRESSES THAT WERE ADDED TO THE HEADER OF
                            ' THIS DOCUMENT IN THIS CODE AND ON THIS FORM.

                            'IF THE DEL ADD AND INVOICE ADDRESS HAVEN'T BEEN PREVIOUSLY
                            'ADDED THEN ADD THEM.
                            'CHECK THE ADDRESSES ARE FORMATTED AS EXPECTED.

                            If mblnFirstLoad(mgcEssentials) = True Then

                                ' A return of 0 means no addresses were loaded, and the step
                                ' stops.
                                If PopulateProactisDeliveryAddressCombo(gdl, .cboDelAdd, 0, "", True, False, False, False, False, "", "", 3) = 0 Then
                                    MessageBox.Show("Can't find any valid delivery addresses!", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    Exit Sub
                                End If

                                ' The remembered address is applied only after the combo has been
                                ' filled.
                                If ssReadKeyInHKCU(mstrMyRegistryKey, "Del Add", "", False) <> "" Then
                                    SetComboValueFromColumn(.cboDelAdd, 1, ssReadKeyInHKCU(mstrMyRegistryKey, "Del Add", "", False), False)
                                End If

                                'POPULATE THE INVOICE ADDRESS COMBO NOW.
                                If PopulateProactisInvoiceAddressCombo(gdl, .cboInvAdd, 0, "", True, False, False, False, False, "", "", 3) = 0 Then
                                    MessageBox.Show("Can't find any valid invoice addresses!", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    Exit Sub
                                End If

                                If ssReadKeyInHKCU(mstrMyRegistryKey, "Inv Add", "", False) <> "" Then
                                    SetComboValueFromColumn(.cboInvAdd, 1, ssReadKeyInHKCU(mstrMyRegistryKey, "Inv Add", "", False), False)
                                End If

                                'SET UP THE DATE NOW
                                If gcRWS.DefLeadTime = 0 Then
                                    .dtpDocDelDate.Value = ssTomorrow()
                                Else
                                    ' Lead time counts days from today, so 3 on a Monday gives
                                    ' Thursday. A lead time of 0 uses ssTomorrow instead.
                                    .dtpDocDelDate.Value = DateAdd(DateInterval.Day, gcRWS.DefLeadTime, Date.Today)
                                End If

                                mblnFirstLoad(mgcEssentials) = False

                            End If

                        End If


                    End If

                    ' Straight to items carries on into the comment checks and saving in the same
                    ' click. If those checks fail, the click stops after the essentials page has
                    ' already been hidden and the step already moved.
                    ' A transfer goes on to its own step instead.
                    If .chkStraightToItems.Checked And Not .rbTransfer.Checked Then GoTo CommentsStep

                Case mgcComments

CommentsStep:
                    ' Up to 250 characters pass, while 251 or more stop the step.
                    If Len(.txtComments.Text) > 250 Then
                        MessageBox.Show("Comments can only be 250 characters long.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    ' This failure is reported only on the status bar, not in a message box.
                    If ValidateReferenceFields() = False Then
                        pobjExcel.StatusBar = "Can't validate reference fields for this template."
                        Exit Sub
                    End If

                    'REMEMBER THE REFERENCE VALUES IF AN OPTION IS TICKED.
                    If .chkRem1.Checked Then
                        ' Each Remember box covers both TextN and ComboN. When it is unticked, an
                        ' empty string is written so nothing is restored next time.
                        ssWriteKeyInHKCU(mstrMyRegistryKey, "Text1", .txtRef1.Text)
                    Else
                        ssWriteKeyInHKCU(mstrMyRegistryKey, "Text1", "")
                    End If
                    If .chkRem2.Checked Then
                        ssWriteKeyInHKCU(mstrMyRegistryKey, "Text2", .txtRef2.Text)
                    Else
                        ssWriteKeyInHKCU(mstrMyRegistryKey, "Text2", "")
                    End If
                    If .chkRem3.Checked Then
                        ssWriteKeyInHKCU(mstrMyRegistryKey, "Text3", .txtRef3.Text)
                    Else
                        ssWriteKeyInHKCU(mstrMyRegistryKey, "Text3", "")
                    End If
                    If .chkRem4.Checked Then
                        ssWriteKeyInHKCU(mstrMyRegistryKey, "Text4", .txtRef4.Text)
                    Else
                        ssWriteKeyInHKCU(mstrMyRegistryKey, "Text4", "")
                    End If
                    If .chkRem5.Checked Then
                        ssWriteKeyInHKCU(mstrMyRegistryKey, "Text5", .txtRef5.Text)
                    Else
                        ssWriteKeyInHKCU(mstrMyRegistryKey, "Text5", "")
                    End If
                    If .chkRem6.Checked Then
                        ssWriteKeyInHKCU(mstrMyRegistryKey, "Text6", .txtRef6.Text)
                    Else
                        ssWriteKeyInHKCU(mstrMyRegistryKey, "Text6", "")
                    End If
                    If .chkRem1.Checked Then
                        ssWriteKeyInHKCU(mstrMyRegistryKey, "Combo1", .cboRef1.Text)
                    Else
                        ssWriteKeyInHKCU(mstrMyRegistryKey, "Combo1", "")
                    End If
                    If .chkRem2.Checked Then
                        ssWriteKeyInHKCU(mstrMyRegistryKey, "Combo2", .cboRef2.Text)
                    Else
                        ssWriteKeyInHKCU(mstrMyRegistryKey, "Combo2", "")
                    End If
                    If .chkRem3.Checked Then
                        ssWriteKeyInHKCU(mstrMyRegistryKey, "Combo3", .cboRef3.Text)
                    Else
                        ssWriteKeyInHKCU(mstrMyRegistryKey, "Combo3", "")
                    End If
                    If .chkRem4.Checked Then
                        ssWriteKeyInHKCU(mstrMyRegistryKey, "Combo4", .cboRef4.Text)
                    Else
                        ssWriteKeyInHKCU(mstrMyRegistryKey, "Combo4", "")
                    End If
                    If .chkRem5.Checked Then
                        ssWriteKeyInHKCU(mstrMyRegistryKey, "Combo5", .cboRef5.Text)
                    Else
                        ssWriteKeyInHKCU(mstrMyRegistryKey, "Combo5", "")
                    End If
                    If .chkRem6.Checked Then
                        ssWriteKeyInHKCU(mstrMyRegistryKey, "Combo6", .cboRef6.Text)
                    Else
                        ssWriteKeyInHKCU(mstrMyRegistryKey, "Combo6", "")
                    End If
                    If .chkRemComm.Checked Then
                        ssWriteKeyInHKCU(mstrMyRegistryKey, "Comments", .txtComments.Text)
                    Else
                        ssWriteKeyInHKCU(mstrMyRegistryKey, "Comments", "")
                    End If

                    ' The ticks themselves are stored too, so they come back on the next
                    ' requisition.
                    ssWriteKeyInHKCU(mstrMyRegistryKey, "Remember1", .chkRem1.Checked)
                    ssWriteKeyInHKCU(mstrMyRegistryKey, "Remember2", .chkRem2.Checked)
                    ssWriteKeyInHKCU(mstrMyRegistryKey, "Remember3", .chkRem3.Checked)
                    ssWriteKeyInHKCU(mstrMyRegistryKey, "Remember4", .chkRem4.Checked)
                    ssWriteKeyInHKCU(mstrMyRegistryKey, "Remember5", .chkRem5.Checked)
                    ssWriteKeyInHKCU(mstrMyRegistryKey, "Remember6", .chkRem6.Checked)

                    ssWriteKeyInHKCU(mstrMyRegistryKey, "Remember Comments", .chkRemComm.Checked)

                    ' The status bar is reset only once every check on this page has passed.
                    pobjExcel.StatusBar = "Ready"

                    'FILL IN THE HEADER INFO FOR THE SPREADSHEET.
                    WriteHeaderToExcel()

                    .gbWizComments.Visible = False

                    If mblnCopyingWithRefs = True Then
                        'IF WE'RE COPYING THEN GO STRAIGHT TO THE ITEMS SECTION IF WE HAVE
                        'COPIED AND SET UP THE COMMENTS.
                        .gbWizItems.Top = 12
                        gintWizStep = mgcItems

                    Else

                        'ELSE WE'RE EITHER CREATING A NEW DOCUMENT OR AMMENDING AN EXISTING
                        'DOCUMENT.
                        'GO TO THE SUPPLIER GROUPBOX IF NOT.
                        .gbWizSupplier.Top = 12
                        gintWizStep = mgcSupplier

                        '02.03.07 - CHECK IF ITEM IS A QUICKORDER AND SKIP SUPPLIER PAGE IF SO.
                        If (.chkTask.Checked = True) Or (.rbUnpriced.Checked = True) Then 'Quick Order code has been removed
                            ' This is the same skip rule as on the essentials step: task or
                            ' unpriced means no supplier options.
                            .gbWizSupplierSub.Visible = False

                            .chkSuppItems.Checked = False
                            .chkSuppItems.Enabled = False

                            .chkDefSupp.Checked = False
                            .chkDefSupp.Enabled = False

                            .chkEnterAddress.Checked = False
                            .chkEnterAddress.Enabled = False
                        Else

                            'POPULATE THE SUPPLIERS IF THE BOX ISN'T ALREADY FILLED
                            If .lstSupplier.SelectedItems.Count = 0 Then
                                .lstSupplier.Enabled = True

                                .chkOneItemGroup.Enabled = True
                                .chkSuppItems.Enabled = True

                                If gcRWS.DefaultAccount <> "" Then
                                    .chkDefSupp.Enabled = True
                                End If

                                .txtFindAC.Enabled = True

                                'POPULATE THE LIST BOX
                                .lstSupplier.DataSource = mdtSuppliers
                                .lstSupplier.ValueMember = "CODE"
                                .lstSupplier.DisplayMember = "DESCRIPTION"

                            End If

                            'IF THIS IS AN EXISTING DOCUMENT THEN SELECT THE SUPPLIER ALREADY SET.
                            If mstrFormMode <> "New" Then
                                ' An existing document preselects its saved supplier.
                                SelectParticularValueInListBox(.lstSupplier, cDoc.Account, "CODE")
                            End If

                        End If

                        'SUPPLIER ITEM PAGE ALSO APPEARS IF ITEM GROUP CHECKED (SAME CONTROL SETUP)
                        chkSuppItems_CheckedChanged(Nothing, Nothing)
                        chkOneItemGroup_CheckedChanged(Nothing, Nothing)


                        'IF THE USER BYPASSES THIS SCREEN HOW TO WE KNOW WHAT DEL AND INV ADDRESS
                        'TO USE.
                        'IF CHECK STRAIGHT TO ITEMS HAS BEEN TICKED THEN SELECT DEL AND INV ADDRESS
                        'VALUES AND GO STRAIGHT INTO ITEM INPUT.

                        'ADD THE DELIVERY AND INVOICE ADDRESSES THAT WERE ADDED TO THE HEADER OF
                        ' THIS DOCUMENT IN THIS CODE AND ON THIS FORM.

                        'IF THE DEL ADD AND INVOICE ADDRESS HAVEN'T BEEN PREVIOUSLY
                        'ADDED THEN ADD THEM.
                        'CHECK THE ADDRESSES ARE FORMATTED AS EXPECTED.

                        If mblnFirstLoad(mgcSupplier) = True Then

                            If PopulateProactisDeliveryAddressCombo(gdl, .cboDelAdd, 0, "", True, False, False, False, False, "", "", 3) = 0 Then
                                MessageBox.Show("Can't find any valid delivery addresses!", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Exit Sub
                            End If

                            If ssReadKeyInHKCU(mstrMyRegistryKey, "Del Add", "", False) <> "" Then
                                SetComboValueFromColumn(.cboDelAdd, 1, ssReadKeyInHKCU(mstrMyRegistryKey, "Del Add", "", False), False)
                            End If

                            'POPULATE THE INVOICE ADDRESS COMBO NOW.
                            If PopulateProactisInvoiceAddressCombo(gdl, .cboInvAdd, 0, "", True, False, False, False, False, "", "", 3) = 0 Then
                                MessageBox.Show("Can't find any valid invoice addresses!", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Exit Sub
                            End If

                            If ssReadKeyInHKCU(mstrMyRegistryKey, "Inv Add", "", False) <> "" Then
                                SetComboValueFromColumn(.cboInvAdd, 1, ssReadKeyInHKCU(mstrMyRegistryKey, "Inv Add", "", False), False)
                            End If

                            'SET UP THE DATE NOW
                            If gdl.TestMode = True Then .dtpDocDelDate.Value = strDelyDateLong : GoTo Skip

                            ' In test mode the date comes from strDelyDateLong and the lead-time
                            ' default is skipped. The first-load flag is still cleared at Skip.
                            If gcRWS.DefLeadTime = 0 Then
                                .dtpDocDelDate.Value = ssTomorrow()
                            Else
                                .dtpDocDelDate.Value = DateAdd(DateInterval.Day, gcRWS.DefLeadTime, Date.Today)
                            End If

Skip:
                            mblnFirstLoad(mgcSupplier) = False

                        End If

                        ' For an existing document, the saved addresses replace the remembered
                        ' ones on every pass, not only the first.
                        If mstrFormMode <> "New" Then
                            SetComboValueFromColumn(.cboDelAdd, 1, cDoc.DelAddressID, False)
                            SetComboValueFromColumn(.cboInvAdd, 1, cDoc.InvAddressID, False)
                        End If

                        If .chkTask.Checked = False Then .txtFindAC.Focus()

                    End If

                ' Transfers skip the delivery date and supplier checks but still need both
                ' addresses and the item checks below.
                Case mgcSupplier

                    ' Can order stock for Printing - includes all suppliers
                    If .rbTransfer.Checked Then

                    Else

                        ' Test mode skips both delivery-date range checks.
                        If gdl.TestMode = False Then

                            'DATE CANT BE TOO FAR INTO FUTURE
                            'different text depending on which program in code

                            If .dtpDocDelDate.Value > mdtBackStop Then

                                If gdl.DreamVersion > 0 Then
                                    MessageBox.Show("Your overall (document) delivery date is too far into the future. There is no Dream period covering this date." & vbCrLf & "Please ask your Dream administrator to add some more financial periods.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Else
                                    MessageBox.Show("Your overall (document) delivery date is too far into the future. There is no P-2/P-Ex period covering this date." & vbCrLf & "Please ask your P-2/P-Ex administrator to add some more periods.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                                End If

                                Exit Sub

                            End If

                            If gdl.TestMode = False Then

                                ' The picker is compared with today's date, so any time on today
                                ' passes.
                                If .dtpDocDelDate.Value < Date.Today Then

                                    MessageBox.Show("Your delivery date cannot be in the past!" & vbCrLf & "Please make the delivery date today or later.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    Exit Sub

                                End If

                            End If

                        End If

                        ' The confirmation date is copied only after the date checks pass.
                        .dtpDocDelDateConf.Value = .dtpDocDelDate.Value

                        'CHECK SOMETHING HAS BEEN ADDED TO THE ACCOUNT LISTBOX.
                        If .rbPriced.Checked Then
                            ' A supplier is required only for priced requisitions without a
                            ' manually entered address.
                            If .chkEnterAddress.Checked = False Then
                                If GetListBoxCount(.lstSupplier) = 0 Then
                                    MessageBox.Show("You must select a supplier.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If

                    'CHECK THE DELIVERY AND INVOICE ADDRESS BOXES ARE BOTH POPULATED.
                    If Me.cboDelAdd.SelectedIndex <= 0 Then
                        MessageBox.Show("You must select a delivery address.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Me.cboDelAdd.Focus()
                        Exit Sub
                    End If

                    If Me.cboInvAdd.SelectedIndex <= 0 Then
                        MessageBox.Show("You must select an invoice address.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Me.cboInvAdd.Focus()
                        Exit Sub
                    End If

                    'CHECK THE ITEM STATUS BOX HAS A VALUE IN IT - IF AN ITEM IS REQUIRED.
                    If (Me.chkSuppItems.Checked = True And Me.cboItemStatus.SelectedIndex <= 0) Then
                        MessageBox.Show("You must select a status for supplier items.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Me.cboItemStatus.Focus()
                        Exit Sub
                    End If

                    If Me.chkOneItemGroup.Checked = True And Me.cboItemGroups.SelectedIndex <= 0 Then
                        MessageBox.Show("You must select an item group.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Me.cboItemGroups.Focus()
                        Exit Sub
                    End If

                    pobjExcel.StatusBar = "Populating item list. Please wait..."

                    ' The item list is built before the choices are stored and the header is
                    ' written.
                    SetUpItems()

                    'FORMAT THE WORKSHEET AFTER DELIVERY AND INVOICE ADDRESSES HAVE BEEN ADDED AS
                    'DIFFERENT SET OF CELLS WILL NEED TO BE UNLOCKED WHEN DEALING WITH PROACTIS
                    'ADDRESSES.

                    'REMEMBER THE PROACTIS DELIVERY AND INVOICE ADDRESSES.
                    ssWriteKeyInHKCU(mstrMyRegistryKey, "Del Add", .cboDelAdd.SelectedValue)
                    ssWriteKeyInHKCU(mstrMyRegistryKey, "Inv Add", .cboInvAdd.SelectedValue)

                    ssWriteKeyInHKCU(mstrMyRegistryKey, "Supp Items", .chkSuppItems.Checked)

                    'REMEMBER THE ITEM GROUPS FEATURE ACTIONS
                    ssWriteKeyInHKCU(mstrMyRegistryKey, "Item Groups", .chkOneItemGroup.Checked)

                    ' The item group is stored only when ticked, so otherwise the previously
                    ' stored group stays.
                    If .chkOneItemGroup.Checked = True Then
                        ssWriteKeyInHKCU(mstrMyRegistryKey, "Item Group", .cboItemGroups.SelectedValue)
                    End If

                    'ADDRESS SELECTION FOR DEFAULT SUPPLIER.
                    'IF WE'RE TICKED TO HAVE A DEFAULT SUPPLIER THEN LOAD THE VALUE HERE.

                    If .chkDefSupp.Checked = True Then

                        'POPULATE THE mcDefaultAddress CLASS MODULE.
                        mcDefAdd = New clsAddress
                        ' When both boxes are ticked, the manually entered address below replaces
                        ' this default-account address.
                        mcDefAdd.DatabaseLogon = gdl

                        mcDefAdd.PopulateFromAccount(gdl.CompanyCode, gcRWS.Ledger, gcRWS.DefaultAccount, gdl.DreamVersion > 0, "")

                    End If

                    'IF CHANGES ARE TO BE MADE TO THE DEFAULT SUPPLIER
                    'CREATE AN ADDRESS CLASS MODULE PLOP AN ADDRESS IN IT AND APPEND THE NEW
                    'VALUES OVER THE TOP OF THAT ADDRESS USING THE ADDRESS FORM.

                    If .chkEnterAddress.Checked = True Then

                        'POPULATE THE mcDefaultAddress CLASS MODULE.
                        mcDefAdd = ShowCommonAddressForm(gdl, "", "", "", "A", False, Nothing, "")

                    End If

                    'FILL IN THE HEADER INFO FOR THE SPREADSHEET.
                    WriteHeaderToExcel()

                    .gbWizSupplier.Visible = False

                    If .chkTask.Checked = True Then
                        .gbWizTasks.Top = 12

                    Else
                        If .rbTransfer.Checked Then
                            .gbWizTransfer.Top = 12
                        Else
                            .gbWizItems.Top = 12    ' QUICKORDER
                        End If
                    End If

                    ' A task goes to its own page; its Next is handled with the items page's, which
                    ' tells task entry apart by chkTask.
                    gintWizStep = If(.chkTask.Checked, mgcTask, mgcItems)

                Case mgcItems, mgcTask


                    .lblAdvice1.Visible = True
                    .lblAdvice2.Visible = False

                    .gbWizWhatNext.Visible = True

                    'CHECK SOMETHING HAS BEEN ADDED TO THE ITEM DETAILS PAGE.

                    If .chkTask.Checked = True Then

                        If .cboTasks.SelectedIndex <= 0 Then
                            MessageBox.Show("You must select a task!", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                        End If

                        AddItemsFromTask()
                        .gbWizTasks.Visible = False
                        .gbWizComplete.Top = 12

                    Else

                        ' An empty requisition cannot move on to completion.
                        If gintItemCount = 0 Then
                            MessageBox.Show("You must add at least one item to this requisition!", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                        End If

                        'FILL IN THE HEADER INFO FOR THE SPREADSHEET.
                        WriteHeaderToExcel()

                        If .rbPriced.Checked = True Then
                            .txtPrice.Visible = True
                        Else
                            .txtPrice.Visible = False
                        End If

                        .gbWizItems.Visible = False

                        .gbWizComplete.Top = 12

                    End If

                    gintWizStep = mgcComplete
                    ' "Generic Items Only" is stored only when the items step completes.
                    ssWriteKeyInHKCU(mstrMyRegistryKey, "Generic Items Only", .chkGenOnly.Checked)

                Case mgcTransfer

                    If gintItemCount = 0 Then
                        MessageBox.Show("You must add at least one item to this requisition!", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    .gbWizTransfer.Visible = False
                    .gbWizComplete.Top = 12

                    .lblAdvice1.Visible = False
                    .lblAdvice2.Visible = True

                    .gbWizWhatNext.Visible = False

                    ' Transfer completion shows lblAdvice2 and hides the what-next box, unlike the
                    ' requisition path.
                    gintWizStep = mgcTransferComplete

                ' Nothing further happens on the final pages beyond the refresh below.
                Case mgcComplete, mgcTransferComplete

                Case Else

            End Select


        End With

        pobjExcel = Nothing

        ' This runs only when no check above exited, so a failed check leaves the page as the user
        ' sees it.
        SetVisibility()
        SetMicroHelp()

    End Sub

End Class
