' Finishes, cancels and prepares the requisition wizard, which runs over the active Excel sheet.
' Cancelling first checks whether any of the four requisition kinds is present, and after
' confirmation discards the requisition sheet or its workbook. Finishing writes the wizard options
' to the sheet, then takes one of three paths: it formats and adds a transfer, it saves and routes
' the requisition to a buyer, or it saves and optionally adds it. Template, reference and item
' setup fill the form's controls from database tables, system settings and values remembered under
' the user's registry key. Shared flags (gblnFinished, gblnAddingDocNow, mblnPopping, mblnLoading,
' mblnRefsPopped) mark progress between calls, and SetUpReferences relies on mcPT being set before
' its first call.
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports FenbeNix.Common
Imports FenbeNix.Common.clsMiscellaneous
Imports FenbeNix.Common.clsProactisPopulate
Imports FenbeNix.Common.clsWarnings
Imports FenbeNix.Net
Imports FenbeNix.Net.ssControls
Imports FenbeNix.Net.ssRegistryServices


Partial Public Class frmWizard
    Inherits frmMasterWizardForm

#Region "Wizard Interface"
    ''' <summary>
    ''' Takes one of three exits. With no requisition of any of the four kinds present it closes at
    ''' once. If the wizard has not finished it asks for confirmation, discarding the requisition on
    ''' Yes and keeping the wizard open on No. Otherwise it skips the prompt, resets the step and
    ''' closes.
    ''' </summary>
    Private Sub CloseRoutine()
        'User wants out! If anything has been written to the Proactis sheet then save our progress
        'with the data on it, otherwise delete the sheet and close the workbook.

        If IsPurchaseReqPresent() = False Then
            ' The form closes without a prompt only when all four presence checks are False; any
            ' single requisition kind being present falls through to the prompt logic.
            If IsStockReqPresent() = False Then
                If IsTaskReqPresent() = False Then
                    If IsStoresReqPresent() = False Then
                        Me.Close()
                        Exit Sub
                    End If
                End If
            End If
        End If

        ' gblnFinished is set True by the completing branches of FinishRoutine, so closing after a
        ' finished requisition skips the prompt and leaves the saved sheet alone.
        If gblnFinished = False Then

            With Globals.ThisAddIn.Application

                'User wants out! Remove any items they have been adding!
                Select Case MessageBox.Show("Are you sure you want to cancel this requisition?" + vbNewLine + _
                                            "All requisition data will be lost!", gdl.AppAndVersion(2), _
                                            MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    Case DialogResult.Yes
                        ' Alerts are switched off so Excel's own confirmation dialogs don't appear
                        ' during the sheet delete or workbook close; every path that passes here
                        ' turns them back on.
                        .DisplayAlerts = False
                        Select Case .ActiveSheet.name
                            Case Is = "Purchase Requisition", "Stock Requisition", "Task Items Requisition", "Stores Requisition"
                                ' Excel will not delete the only sheet in a workbook, so a
                                ' single-sheet workbook is closed without saving instead.
                                If .Worksheets.Count = 1 Then
                                    .ActiveWorkbook.Close(saveChanges:=False)
                                Else
                                    .ActiveSheet.Delete()
                                End If
                            ' Any other active sheet is left untouched and the form closes
                            ' straight away, with alerts back on.
                            Case Else
                                .DisplayAlerts = True
                                Me.Close()
                                Exit Sub
                        End Select
                        .DisplayAlerts = True
                    Case DialogResult.No
                        ' No calls off the close in progress, so the wizard stays open.
                        Me.DialogResult = DialogResult.None
                        Exit Sub
                End Select
                ' Only the Yes answer reaches this line, because the No branch has already exited.
                .StatusBar = "Ready"

            End With

        End If

        ' Reset only once the close goes ahead: No above keeps the wizard on its step.
        gintWizStep = mgcInfo
        Me.Close()

    End Sub

    ''' <summary>
    ''' Returns False when the user cancels at a prompt or when routing to a buyer has no email
    ''' address, and True on every other path. The options are written to the sheet first, then
    ''' exactly one of three branches runs: transfer, route to buyer, or plain requisition.
    ''' </summary>
    Private Function FinishRoutine() As Boolean

        'This routine is called from 2 candidate populate classes.
        'They both handle their own pre-population of items if required, checking code if
        'required etc....

        'Then this routine is called to create a suitable Proactis document and then populate
        'it with the new data.

        Dim blnSuccessful As Boolean = False

        'This prevents the changed document events from firing, so data doesn't get messed up!
        gblnAddingDocNow = False
        'This ensures the selection change event won't fire (as routine clearer SHOULD ALWAYS be set to false)!
        gblnFinished = False

        'Append choices to worksheet
        WriteOptionsToExcel()

        ' The transfer branch asks no question. It always formats the item rows, then adds the
        ' transfer and saves.
        If rbTransfer.Checked Then

            'Transfers are handled differently, because of the Multi-Site flag!
            'If the item ticket is multi site, then the transfer HAS to be to another site as
            'prices are going to be wrong otherwise!

            UnLockWorksheet()

            With Globals.ThisAddIn.Application
                ' The last used cell gives the bottom item row. For example, if the last cell is
                ' on row 14 and gcFirstItemLine is 10, rows 10 to 14 get height 25 and the range
                ' A10:G14 is boxed.
                .ActiveCell.SpecialCells(Excel.XlCellType.xlCellTypeLastCell).Select()
                Dim lngLastRow As Long = CLng(.Selection.Row)
                Dim intEachRecord As Integer

                For intEachRecord = gcFirstItemLine To lngLastRow
                    .Rows(intEachRecord).RowHeight = 25
                Next

                .Range(.Cells(gcFirstItemLine, 1), .Cells(lngLastRow, 7)).Select()
                grCells = CType(.Selection, Excel.Range)
                ' The third argument is True only when the sheet holds a single item row, which
                ' happens when the last row equals the first item line.
                BoxEachCell(grCells, False, lngLastRow = gcFirstItemLine)

                ' Row heights and boxing are applied between the unlock and this lock, so the
                ' sheet is left locked once formatting is done.
                Call LockWorksheet()

                .StatusBar = "Ready"
                gblnFinished = True

                ' gblnFinished is set before the print setup and the add. A later CloseRoutine
                ' call therefore skips its cancel prompt.
                Call SetPrintSetup(True)
            End With

            ' In both add paths, gblnAddingDocNow is raised only just before the add call; the
            ' save-only paths leave it False, as it was set at the top.
            gblnAddingDocNow = True
            AddTransferToProactis()
            ' The transfer save passes False for all four options and ignores the large-format,
            ' check-stock and print-option checkboxes that the other branches use.
            SaveSpreadsheet(Me.txtRequisitioner.Text, False, False, False, False)

        Else

            ' The route-to-buyer path never writes the registry options or the last personal
            ' reference; those writes happen only in the Else branch below.
            If chkRouteToBuyer.Checked Then

                Select Case MessageBox.Show("This will complete your requisition in the current Excel workbook." + _
                                            vbNewLine + vbNewLine + _
                                            "It will then be routed to the purchasing department." + vbNewLine + vbNewLine + _
                                            "Select 'OK' to continue or 'Cancel' to leave this wizard open.", _
                                            gdl.AppAndVersion(2), MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
                    Case DialogResult.Cancel
                        Return blnSuccessful
                    Case DialogResult.OK
                        'Continue with export
                        Globals.ThisAddIn.Application.StatusBar = "Ready"
                        gblnFinished = True
                        ' Edit mode skips PostFormatSheet in all three non-transfer saves, so a
                        ' re-opened requisition keeps its existing layout.
                        If mstrFormMode <> "Edit" Then
                            'always add transfer page if standard type item ticket!
                            PostFormatSheet(rbPriced.Checked)
                        End If
                        Globals.Ribbons.ribMain.btnSave.Enabled = True
                        SaveSpreadsheet(Me.txtRequisitioner.Text, chkLgeFormat.Checked, chkCheckStk.Checked, chkShowPrintOptions.Checked, gblnAmending)

                        ' The address check runs after the save. Returning False here therefore
                        ' still leaves the workbook saved and gblnFinished True; only RouteToBuyer
                        ' is skipped.
                        If gcRWS.PurchEmail = "" Then
                            MessageBox.Show("Cannot email requisitions to buyers as no email address is set!" + _
                                            "Please print this requisition then ask your system administrator to update the system settings.", _
                                            gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Return blnSuccessful
                        End If

                        RouteToBuyer()
                End Select

            Else

                ' A three-way prompt. Cancel keeps the wizard open, No saves the requisition in
                ' Excel only, and Yes adds it and then saves it.
                Select Case MessageBox.Show("This will complete your requisition in the current Excel workbook." + _
                                            vbNewLine + vbNewLine + _
                                            "Do you want to add it to P-2/P-Ex now as well?" + vbNewLine + vbNewLine + _
                                            vbTab + "Select 'Yes' to add it to P-2/P-Ex;" + vbNewLine + _
                                            vbTab + "Select 'No' to leave it in Excel to add later;" + vbNewLine + _
                                            vbTab + "Select 'Cancel' to leave this wizard open.", _
                                            gdl.AppAndVersion(2), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                    Case DialogResult.Cancel
                        Return blnSuccessful
                    Case DialogResult.No
                        Globals.ThisAddIn.Application.StatusBar = "Ready"
                        gblnFinished = True
                        If mstrFormMode <> "Edit" Then PostFormatSheet(rbPriced.Checked)
                        Globals.Ribbons.ribMain.btnSave.Enabled = True
                        SaveSpreadsheet(Me.txtRequisitioner.Text, chkLgeFormat.Checked, chkCheckStk.Checked, chkShowPrintOptions.Checked, gblnAmending)
                    ' Yes differs from No in two ways: it sets gblnAddingDocNow and calls the add
                    ' before saving, and it does not enable the ribbon save button.
                    Case DialogResult.Yes
                        Globals.ThisAddIn.Application.StatusBar = "Ready"
                        gblnFinished = True
                        If mstrFormMode <> "Edit" Then PostFormatSheet(rbPriced.Checked)
                        gblnAddingDocNow = True
                        AddRequisitionToProactis()
                        SaveSpreadsheet(Me.txtRequisitioner.Text, chkLgeFormat.Checked, chkCheckStk.Checked, chkShowPrintOptions.Checked, gblnAmending)
                End Select

                ' Only the No and Yes answers reach this point, because Cancel has already
                ' returned. The last personal reference becomes gintMyReqNo after any add.
                ssWriteKeyInHKCU(mstrMyRegistryKey, "Large Format Print", chkLgeFormat.Checked.ToString)
                ' These values are written back so the next run can restore the large-format and
                ' check-stock choices from the same registry key.
                ssWriteKeyInHKCU(mstrMyRegistryKey, "Check Stock", chkCheckStk.Checked.ToString)
                gcRWUO.LastPersonalRequisitionRef = gintMyReqNo
                gcRWUO.SaveLastRef()

            End If
        End If

        ' Reached by the transfer branch, by a completed route to buyer, and by the No or Yes
        ' answers.
        blnSuccessful = True
        Return blnSuccessful

    End Function

    ''' <summary>
    ''' Fills cboTemplates with the templates the user may use, then selects a default. Transfers
    ''' use the "ST"/"TF" codes with the priced flag False. Requisitions use "PU"/"RQ" with the
    ''' current priced choice. mblnPopping is True only while the combo is being filled.
    ''' </summary>
    Private Sub PopulatePrototypes(ByVal strType As String)

        Dim intResult As Integer
        Dim blnPriced As Boolean = rbPriced.Checked

        'populate prototype combo with all prototypes of type I that the user has permission to view
        ' All prototypes and input method = STANDARD

        If rbTransfer.Checked Then

            'User is requesting a transfer from one multisite to another multisite.
            'The items will always come from the current multisite!
            mblnPopping = True
            intResult = PopulateUserPrototypesCombo(gdl, cboTemplates, "ST", "TF", strType, False, Nothing, "", "", "", False, True, False, False)
            mblnPopping = False

            ' A result of zero means no template rows came back, so the user is warned and no
            ' selection is made.
            If intResult = 0 Then
                MessageBox.Show("You don't have access to any P-2/P-Ex Transfer templates. " + _
                                "Cannot Continue.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                ' Index 0 is selected first and the remembered transfer template is applied over
                ' it; "-1" is the default when nothing is stored.
                cboTemplates.SelectedIndex = 0
                SetComboValueFromColumn(cboTemplates, 0, ssReadKeyInHKCU(mstrMyRegistryKey, "Transfer Template", "-1", False), False)
            End If

        Else

            mblnPopping = True
            intResult = PopulateUserPrototypesCombo(gdl, cboTemplates, "PU", "RQ", strType, False, Nothing, "", "", "", False, True, _
                                                    blnPriced, False)
            mblnPopping = False

            If intResult = 0 Then
                MessageBox.Show("You don't have access to any P-2/P-Ex Requisition templates. " + _
                                "Cannot Continue.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                cboTemplates.SelectedIndex = 0

                If blnPriced Then
                    ' A positive system-wide template number takes priority over the user's
                    ' remembered choice. For example, a TemplateNoP of 0 falls back to the
                    ' registry value "Priced Template".
                    If gcRWS.TemplateNoP > 0 Then
                        SetComboValueFromColumn(cboTemplates, 0, gcRWS.TemplateNoP, False)
                    Else
                        SetComboValueFromColumn(cboTemplates, 0, ssReadKeyInHKCU(mstrMyRegistryKey, "Priced Template", _
                                                                        "-1", False), False)
                    End If
                Else
                    ' The same rule applies to unpriced templates: a positive TemplateNoU wins,
                    ' otherwise "UnPriced Template" from the registry is used.
                    If gcRWS.TemplateNoU > 0 Then
                        SetComboValueFromColumn(cboTemplates, 0, gcRWS.TemplateNoU, False)
                    Else
                        SetComboValueFromColumn(cboTemplates, 0, ssReadKeyInHKCU(mstrMyRegistryKey, "UnPriced Template", _
                                                                    "-1", False), False)
                    End If
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Reads the reference field layout from the database once per form instance, guarded by
    ''' mblnRefsPopped. On every call it reloads remembered values, then either fills the references
    ''' from the existing document or puts the requisitioner's name into the configured slot for a
    ''' new one.
    ''' </summary>
    Private Sub SetUpReferences()

        If Not mblnRefsPopped Then
            PopulateReferences(mcPT.PrototypeNo, mcPT.DocumentLabel)
            mblnRefsPopped = True
        End If

        'Load default references
        chkRem1.Checked = ssReadKeyInHKCU(mstrMyRegistryKey, "Remember1", "False", False)
        ' Each remember checkbox is set from the string stored in the registry, with "False" as
        ' the default when nothing has been saved.
        chkRem2.Checked = ssReadKeyInHKCU(mstrMyRegistryKey, "Remember2", "False", False)
        chkRem3.Checked = ssReadKeyInHKCU(mstrMyRegistryKey, "Remember3", "False", False)
        chkRem4.Checked = ssReadKeyInHKCU(mstrMyRegistryKey, "Remember4", "False", False)
        chkRem5.Checked = ssReadKeyInHKCU(mstrMyRegistryKey, "Remember5", "False", False)
        chkRem6.Checked = ssReadKeyInHKCU(mstrMyRegistryKey, "Remember6", "False", False)
        chkRemComm.Checked = ssReadKeyInHKCU(mstrMyRegistryKey, "Remember Comments", "False", False)

        ' Only enabled controls receive remembered text. PopulateReferences disables both controls
        ' of a slot whose access flag is "N" or "D", so those slots are skipped.
        If txtRef1.Enabled = True Then
            If chkRem1.Checked Then txtRef1.Text = ssReadKeyInHKCU(mstrMyRegistryKey, "Text1", "", False)
        End If

        If txtRef2.Enabled = True Then
            If chkRem2.Checked Then txtRef2.Text = ssReadKeyInHKCU(mstrMyRegistryKey, "Text2", "", False)
        End If

        If txtRef3.Enabled = True Then
            If chkRem3.Checked Then txtRef3.Text = ssReadKeyInHKCU(mstrMyRegistryKey, "Text3", "", False)
        End If

        If txtRef4.Enabled = True Then
            If chkRem4.Checked Then txtRef4.Text = ssReadKeyInHKCU(mstrMyRegistryKey, "Text4", "", False)
        End If

        If txtRef5.Enabled = True Then
            If chkRem5.Checked Then txtRef5.Text = ssReadKeyInHKCU(mstrMyRegistryKey, "Text5", "", False)
        End If

        If txtRef6.Enabled = True Then
            If chkRem6.Checked Then txtRef6.Text = ssReadKeyInHKCU(mstrMyRegistryKey, "Text6", "", False)
        End If

        If chkRemComm.Checked Then txtComments.Text = ssReadKeyInHKCU(mstrMyRegistryKey, "Comments", "", False)

        ' A slot's combo box and text box read separate keys (Combo1 and Text1, and so on), so
        ' both may be filled even though only one is normally visible.
        If cboRef1.Enabled = True Then
            If chkRem1.Checked Then cboRef1.Text = ssReadKeyInHKCU(mstrMyRegistryKey, "Combo1", "", False)
        End If

        If cboRef2.Enabled = True Then
            If chkRem2.Checked Then cboRef2.Text = ssReadKeyInHKCU(mstrMyRegistryKey, "Combo2", "", False)
        End If

        If cboRef3.Enabled = True Then
            If chkRem3.Checked Then cboRef3.Text = ssReadKeyInHKCU(mstrMyRegistryKey, "Combo3", "", False)
        End If

        If cboRef4.Enabled = True Then
            If chkRem4.Checked Then cboRef4.Text = ssReadKeyInHKCU(mstrMyRegistryKey, "Combo4", "", False)
        End If

        If cboRef5.Enabled = True Then
            If chkRem5.Checked Then cboRef5.Text = ssReadKeyInHKCU(mstrMyRegistryKey, "Combo5", "", False)
        End If

        If cboRef6.Enabled = True Then
            If chkRem6.Checked Then cboRef6.Text = ssReadKeyInHKCU(mstrMyRegistryKey, "Combo6", "", False)
        End If

        ' For any mode other than New, the document's own reference values overwrite anything
        ' restored from the registry above. The combo box is preferred when enabled, then the text
        ' box, and a slot with both disabled is left unchanged.
        If mstrFormMode <> "New" Then

            'we are re-populating a requisition.  Write reference nos from same
            'place as original requisition.  (The other contents of the references will
            'be written as part of the population but the reference numbers are kept within the
            'Excel sheet.

            If cboRef1.Enabled = True Then
                SetComboText(cboRef1, cDoc.Reference1, False, False, False, False, "")
            Else
                If txtRef1.Enabled = True Then
                    txtRef1.Text = cDoc.Reference1
                Else
                    'FreeformRef1 contains heading
                End If
            End If

            If cboRef2.Enabled = True Then
                SetComboText(cboRef2, cDoc.Reference2, False, False, False, False, "")
            Else
                If txtRef2.Enabled = True Then
                    txtRef2.Text = cDoc.Reference2
                Else
                    'FreeformRef2 contains heading
                End If
            End If

            If cboRef3.Enabled = True Then
                SetComboText(cboRef3, cDoc.Reference3, False, False, False, False, "")
            Else
                If txtRef3.Enabled = True Then
                    txtRef3.Text = cDoc.Reference3
                Else
                    'FreeformRef3 contains heading
                End If
            End If

            If cboRef4.Enabled = True Then
                SetComboText(cboRef4, cDoc.Reference4, False, False, False, False, "")
            Else
                If txtRef4.Enabled = True Then
                    txtRef4.Text = cDoc.Reference4
                Else
                    'FreeformRef4 contains heading
                End If
            End If

            If cboRef5.Enabled = True Then
                SetComboText(cboRef5, cDoc.Reference5, False, False, False, False, "")
            Else
                If txtRef5.Enabled = True Then
                    txtRef5.Text = cDoc.Reference5
                Else
                    'FreeformRef5 contains heading
                End If
            End If

            If cboRef6.Enabled = True Then
                SetComboText(cboRef6, cDoc.Reference6, False, False, False, False, "")
            Else
                If txtRef6.Enabled = True Then
                    txtRef6.Text = cDoc.Reference6
                Else
                    'FreeformRef6 contains heading
                End If
            End If

        Else

            'new requisition - reports get references from profile

            If IsNumeric(gcRWS.RefForRequisitioner) Then
                ' RefForRequisitioner selects which slot, 1 to 6, receives the requisitioner name;
                ' for example "3" fills both cboRef3 and txtRef3, whichever is visible. Any other
                ' number sets nothing, and non-numeric text skips the Select entirely.
                Select Case Convert.ToInt16(gcRWS.RefForRequisitioner)
                    Case 1
                        cboRef1.Text = gcRWUO.MyRequisitionerName
                        txtRef1.Text = gcRWUO.MyRequisitionerName

                    Case 2
                        cboRef2.Text = gcRWUO.MyRequisitionerName
                        txtRef2.Text = gcRWUO.MyRequisitionerName

                    Case 3
                        cboRef3.Text = gcRWUO.MyRequisitionerName
                        txtRef3.Text = gcRWUO.MyRequisitionerName

                    Case 4
                        cboRef4.Text = gcRWUO.MyRequisitionerName
                        txtRef4.Text = gcRWUO.MyRequisitionerName

                    Case 5
                        cboRef5.Text = gcRWUO.MyRequisitionerName
                        txtRef5.Text = gcRWUO.MyRequisitionerName

                    Case 6
                        cboRef6.Text = gcRWUO.MyRequisitionerName
                        txtRef6.Text = gcRWUO.MyRequisitionerName

                End Select
            End If

        End If

    End Sub

    ''' <summary>
    ''' Sets up each of the six reference slots from database lookups over one shared connection.
    ''' The first query gets the display type and heading, a second query gets list values for "LB"
    ''' fields, and a third gets the access flag for the prototype. Together these decide whether a
    ''' slot shows a combo box, a text box or nothing, and whether it is marked mandatory.
    ''' </summary>
    Private Sub PopulateReferences(ByVal intProto As Integer, ByVal strLabel As String)

        'Check datatype of text fields 1-6 and set whether they appear as textboxes
        'or comboboxes (or hidden!).
        Dim strText1 As String
        Dim strText2 As String

        Dim cnLookup As SqlConnection

        cnLookup = New SqlConnection
        cnLookup.ConnectionString = gdl.ConnectString
        cnLookup.Open()

        For intRef As Short = 1 To 6

            Dim chkRef As CheckBox
            Dim chkRem As CheckBox
            Dim cboRef As ComboBox
            Dim txtRef As TextBox
            Dim lblRef As Label
            Dim sCmd2 As SqlCommand
            Dim sDA2 As SqlDataAdapter
            Dim sDS2 As DataSet
            Dim sRW2 As DataRow

            ' The loop runs only from 1 to 6, so Case Else always maps slot 6.
            Select Case intRef
                Case Is = 1
                    chkRef = chkRef1
                    chkRem = chkRem1
                    cboRef = cboRef1
                    txtRef = txtRef1
                    lblRef = lblRef1
                Case Is = 2
                    chkRef = chkRef2
                    chkRem = chkRem2
                    cboRef = cboRef2
                    txtRef = txtRef2
                    lblRef = lblRef2
                Case Is = 3
                    chkRef = chkRef3
                    chkRem = chkRem3
                    cboRef = cboRef3
                    txtRef = txtRef3
                    lblRef = lblRef3
                Case Is = 4
                    chkRef = chkRef4
                    chkRem = chkRem4
                    cboRef = cboRef4
                    txtRef = txtRef4
                    lblRef = lblRef4
                Case Is = 5
                    chkRef = chkRef5
                    chkRem = chkRem5
                    cboRef = cboRef5
                    txtRef = txtRef5
                    lblRef = lblRef5
                Case Else
                    chkRef = chkRef6
                    chkRem = chkRem6
                    cboRef = cboRef6
                    txtRef = txtRef6
                    lblRef = lblRef6
            End Select

            ' Each slot's checkbox is cleared first and set True again only when the access flag
            ' is "M".
            chkRef.Checked = False

            strText1 = "SELECT DISPLAY_TYPE," + vbNewLine
            ' When the heading is NULL, ISNULL supplies "REFERENCE n" as the label, for example
            ' "REFERENCE 2" for slot 2.
            strText1 = strText1 + " ISNULL(HEADING, 'REFERENCE " + intRef.ToString + "')" + vbNewLine
            strText1 = strText1 + " FROM DSDBA.TEXT_FIELDS" + vbNewLine
            strText1 = strText1 + " WHERE DOCUMENT_LABEL = @DocumentLabel" + vbNewLine
            strText1 = strText1 + " AND FIELD_NAME = 'REFERENCE_" + intRef.ToString + "'"

            Dim sCmd As New SqlCommand(strText1, cnLookup)
            sCmd.Parameters.AddWithValue("@DocumentLabel", If(strLabel, ""))
            Dim sDA As New SqlDataAdapter
            Dim sDS As New DataSet("dsLookup1")

            sDA.SelectCommand = sCmd
            sDA.Fill(sDS, "Lookup1")

            Dim sRW As DataRow
            Dim strDataType As String

            ' With no text field row, both controls stay visible, the label becomes "Reference n"
            ' and strDataType is empty, so the access step below treats the slot as a text box.
            If sDS.Tables(0).Rows.Count = 0 Then

                'using free form reference, text box will be enabled in any event
                strDataType = ""
                cboRef.Visible = True
                txtRef.Visible = True
                lblRef.Text = "Reference " + intRef.ToString

            Else

                sRW = sDS.Tables(0).Rows(0)

                strDataType = CType(sRW(0), String)

                Select Case strDataType
                    ' For "LB" fields, the list is filled from the lookup table for the same
                    ' document label and field, sorted by value; the items are cleared first so
                    ' repeated calls don't duplicate them.
                    Case "LB"
                        cboRef.Visible = True
                        txtRef.Visible = False
                        lblRef.Text = CType(sRW(1), String)

                        strText2 = "SELECT VALUE FROM DSDBA.TEXT_FIELD_LOOKUPS" + vbNewLine
                        strText2 = strText2 + " WHERE DOCUMENT_LABEL = @DocumentLabel" + vbNewLine
                        strText2 = strText2 + " AND FIELD_NAME = 'REFERENCE_" + intRef.ToString + "'" + vbNewLine
                        strText2 = strText2 + " ORDER BY VALUE" + vbNewLine

                        sCmd2 = New SqlCommand(strText2, cnLookup)
                        sCmd2.Parameters.AddWithValue("@DocumentLabel", If(strLabel, ""))
                        sDA2 = New SqlDataAdapter
                        sDS2 = New DataSet("dsLookup2")
                        sDA2.SelectCommand = sCmd2
                        sDA2.Fill(sDS2, "Lookup2")

                        cboRef.Items.Clear()
                        For intRow As Integer = 0 To sDS2.Tables(0).Rows.Count - 1
                            sRW2 = sDS2.Tables(0).Rows(intRow)
                            cboRef.Items.Add(sRW2(0))
                        Next

                    ' For "CB" fields, the combo box offers only "No" and "Yes".
                    Case "CB"
                        cboRef.Visible = True
                        txtRef.Visible = False
                        lblRef.Text = CType(sRW(1), String)

                        cboRef.Items.Clear()
                        cboRef.Items.Add("No")
                        cboRef.Items.Add("Yes")

                    Case Else
                        'any REFNO variable format can be used.
                        cboRef.Visible = False
                        txtRef.Visible = True
                        lblRef.Text = CType(sRW(1), String)
                End Select

            End If

            ' The access query is keyed on the prototype number and the STANDARD input method, and
            ' it reads only the first row returned.
            strText2 = "SELECT ACCESS_ALLOWED FROM DSDBA.UDI" + vbNewLine
            strText2 = strText2 + " WHERE FIELD_NAME = 'REFERENCE_" + intRef.ToString + "'" + vbNewLine
            strText2 = strText2 + " AND PROTOTYPE_NO = " + intProto.ToString + vbNewLine
            strText2 = strText2 + " AND INPUT_METHOD = 'STANDARD'" + vbNewLine

            sCmd2 = New SqlCommand(strText2, cnLookup)
            sDA2 = New SqlDataAdapter
            sDS2 = New DataSet("dsLookup2")

            sDA2.SelectCommand = sCmd2
            sDA2.Fill(sDS2, "Lookup2")

            ' With no access row, the slot is shown according to its type, with its label and
            ' remember checkbox. Its back colour is not changed.
            If sDS2.Tables(0).Rows.Count = 0 Then
                If strDataType = "LB" Then
                    cboRef.Visible = True
                ElseIf strDataType = "CB" Then
                    cboRef.Visible = True
                Else
                    txtRef.Visible = True
                End If
                lblRef.Visible = True
                chkRem.Visible = True
            Else
                sRW2 = sDS2.Tables(0).Rows(0)

                ' "N" and "D" are handled the same way except for the label suffix: both controls
                ' are disabled and all four slot controls are hidden, which SetUpReferences relies
                ' on when it skips disabled controls.
                If sRW2(0) = "N" Then

                    'This is a problem that can start to occur late on during the individual test.
                    'It was not evident on the 2009 spreadsheets for some reason. 
                    'The ACCESS_ALLOWED flag can come back as "N"!
                    'Even though we are actually hiding the field with the cbo/txt boxes with the
                    'Wizard_Load routine.
                    'However for all fields, I have been hiding the CHECKBOXES added from the 2008
                    'standard.

                    cboRef.Enabled = False
                    txtRef.Enabled = False
                    lblRef.Text = lblRef.Text + " (hidden)"
                    cboRef.Visible = False
                    txtRef.Visible = False
                    lblRef.Visible = False
                    chkRem.Visible = False

                ElseIf sRW2(0) = "D" Then

                    cboRef.Enabled = False
                    txtRef.Enabled = False
                    lblRef.Text = lblRef.Text + " (disabled)"
                    cboRef.Visible = False
                    txtRef.Visible = False
                    lblRef.Visible = False
                    chkRem.Visible = False

                ElseIf sRW2(0) = "M" Then

                    Select Case strDataType
                        Case "LB"
                            cboRef.Visible = True
                            cboRef.BackColor = Drawing.Color.LemonChiffon
                        Case "CB"
                            cboRef.Visible = True
                            cboRef.BackColor = Drawing.Color.LemonChiffon
                        Case Else
                            txtRef.Visible = True
                            txtRef.BackColor = Drawing.Color.LemonChiffon
                    End Select
                    chkRef.Checked = True

                Else

                    ' Any other flag value shows the control with the normal window background and
                    ' makes the label visible.
                    Select Case strDataType
                        Case "LB"
                            cboRef.Visible = True
                            cboRef.BackColor = Drawing.Color.FromKnownColor(KnownColor.Window)
                        Case "CB"
                            cboRef.Visible = True
                            cboRef.BackColor = Drawing.Color.FromKnownColor(KnownColor.Window)
                        Case Else
                            txtRef.Visible = True
                            txtRef.BackColor = Drawing.Color.FromKnownColor(KnownColor.Window)
                    End Select
                    lblRef.Visible = True

                End If

            End If

            ' Only the references are dropped here; the shared connection stays open until every
            ' slot has been processed.
            sDA = Nothing
            sDS = Nothing
            sDA2 = Nothing
            sDS2 = Nothing


        Next
        cnLookup.Close()
    End Sub

    ''' <summary>
    ''' Fills the item combo with items, either unrestricted or filtered by item group, supplier and
    ''' status. mblnLoading guards against re-entry, and it is reset on both the normal exit and the
    ''' missing-group exit.
    ''' </summary>
    Private Sub SetUpItems()

        'Populates the item combo with any items. Either those already allocated to the sheet or those
        'ones from Proactis.

        If mblnLoading Then Exit Sub

        mblnLoading = True

        ' The default-item option passes group -1 with every other filter off or empty.
        If chkDefItem.Checked Then

            'Restricting the search even more!
            PopulateItems(-1, False, False, "", "", "", "", False, False)

        Else

            Dim blnSupplierSpecific As Boolean
            Dim blnItemGroupOnly As Boolean
            Dim strMySupplier As String
            Dim strMyItemStatus As String
            Dim IntMyItemGroup As Integer

            ' Supplier filter: priced with an entered address uses "UNKNOWN", priced otherwise
            ' uses the selected supplier, and unpriced passes an empty string.
            If rbPriced.Checked Then
                If chkEnterAddress.Checked Then
                    strMySupplier = "UNKNOWN"
                Else
                    strMySupplier = CStr(lstSupplier.SelectedValue)
                End If
            Else
                strMySupplier = ""
            End If

            blnSupplierSpecific = chkSuppItems.Checked


            blnItemGroupOnly = chkOneItemGroup.Checked
            strMyItemStatus = cboItemStatus.Text
            IntMyItemGroup = -1
            If blnItemGroupOnly Then
                ' Index 0 counts as no group chosen. For example, ticking one group while the
                ' combo is still on its first entry shows the message and loads nothing.
                If cboItemGroups.SelectedIndex > 0 Then
                    IntMyItemGroup = CInt(cboItemGroups.SelectedValue)
                Else
                    MessageBox.Show("You must select an item group if you've ticked 'One group of items only'!", _
                                    gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    mblnLoading = False
                    Exit Sub
                End If
            End If
            ' The item group stays -1 unless a single group was chosen, and the test-mode setting
            ' is passed through.
            PopulateItems(IntMyItemGroup, mblnGenOnly, blnSupplierSpecific, _
                          strMySupplier, strMyItemStatus, "", "", False, gdl.TestMode)

        End If

        mblnLoading = False

        ' After loading, focus moves to the item combo and its text is selected so the user can
        ' type straight over it.
        cboItems.Focus()
        SelectComboBoxContents(cboItems)

    End Sub
#End Region

End Class
