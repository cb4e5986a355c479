' Writes the wizard's entries into the active Excel worksheet through the add-in's Application
' object. WriteHeaderToExcel fills the header cells that belong to the current wizard step, and
' WriteOptionsToExcel records four option check boxes. AddItemToExcel validates one line item and
' writes it to row mintRow. It then adds the line's value to mdblRunningTotal, advances mintRow
' and clsGlobals.gintItemCount, and clears the entry controls. Every write sits between
' UnLockWorksheet and LockWorksheet, so the sheet is left locked between calls. The transfer radio
' button switches field sets and cell positions throughout.
Partial Public Class frmWizard
    Inherits FenbeNix.Net.frmMasterWizardForm

#Region " Excel Document Handlers "
    ''' <summary>
    ''' Unlocks the sheet, writes only the header cells for clsGlobals.gintWizStep, then relocks.
    ''' Calling it again for the same step overwrites the same cells rather than adding new ones.
    ''' </summary>
    Private Sub WriteHeaderToExcel()
        '''Creates the header info for the document section

        UnLockWorksheet()
        ' Cells on the Application object address the active worksheet, so the wanted sheet must
        ' be active before this runs.
        Dim xlApp As Microsoft.Office.Interop.Excel.Application = Globals.ThisAddIn.Application

        ' Each wizard step writes only its own header cells. The Items, Complete and Transfer steps
        ' write nothing but still unlock and relock the sheet.
        Select Case clsGlobals.gintWizStep
            Case mgcInfo
                xlApp.Cells(1, 4) = "User:"
                ' An existing user is shown as "P:" plus UserName; anyone else is shown as "R:"
                ' plus ReqUserName.
                If Not clsGlobals.gcRWUO.ExistingUser Then xlApp.Cells(1, 5) = "R:" & clsGlobals.gdl.ReqUserName Else xlApp.Cells(1, 5) = "P:" & clsGlobals.gdl.UserName

                ' The requisitioner block is written only for non-transfer documents, and an
                ' existing user also gets their title appended.
                If Not rbTransfer.Checked Then
                    xlApp.Cells(1, 10) = "Requisitioner:"
                    If Not clsGlobals.gcRWUO.ExistingUser Then xlApp.Cells(1, 11) = clsGlobals.gdl.ReqUserName Else xlApp.Cells(1, 11) = clsGlobals.gdl.UserName & ": " & clsGlobals.gdl.UserTitle
                End If

                ' Transfers put the document date at row 4, columns 4–5, left aligned; other
                ' documents put it at row 2, columns 10–11.
                If rbTransfer.Checked Then
                    xlApp.Cells(4, 4) = "Doc Date:"
                    ' The leading apostrophe stores the date as text, so Excel keeps the
                    ' dd/MM/yyyy string as typed instead of converting it to a date value.
                    xlApp.Cells(4, 5).FormulaR1C1 = "'" & Format(Date.Today, "dd/MM/yyyy")
                    xlApp.Cells(4, 5).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                Else
                    xlApp.Cells(2, 10) = "Doc Date:"
                    xlApp.Cells(2, 11).FormulaR1C1 = "'" & Format(Date.Today, "dd/MM/yyyy")
                End If

                ' Column 12 holds the form mode, and the document number goes in row 2 beneath it
                ' only in Edit mode.
                xlApp.Cells(1, 12) = mstrFormMode
                If mstrFormMode = "Edit" Then xlApp.Cells(2, 12) = mstrDocumentNo

            Case mgcEssentials
                xlApp.Cells(2, 4) = "Temp:"
                ' Rows 2–3 of columns 4–5 hold the prototype number and department code; the
                ' apostrophe keeps codes such as leading-zero values as text.
                xlApp.Cells(2, 5) = mcPT.PrototypeNo
                xlApp.Cells(3, 4) = "Dept:"
                xlApp.Cells(3, 5) = "'" & cboDepts.SelectedValue
                ' Transfers also store the main, from and to location codes in column 3, rows 1 to
                ' 3.
                If rbTransfer.Checked Then
                    xlApp.Cells(1, 3) = "'" & cboMainLoc.SelectedValue
                    xlApp.Cells(2, 3) = "'" & cboLocFrom.SelectedValue
                    xlApp.Cells(3, 3) = "'" & cboLocTo.SelectedValue
                End If

            Case mgcComments
                xlApp.Cells(1, 6) = "Ref 1:"
                ' Each of the six references is read from its combo box when that is visible,
                ' otherwise from its text box, and lands in column 7 beside its label.
                If cboRef1.Visible Then xlApp.Cells(1, 7) = cboRef1.Text Else xlApp.Cells(1, 7) = txtRef1.Text
                xlApp.Cells(2, 6) = "Ref 2:"
                If cboRef2.Visible Then xlApp.Cells(2, 7) = cboRef2.Text Else xlApp.Cells(2, 7) = txtRef2.Text
                xlApp.Cells(3, 6) = "Ref 3:"
                If cboRef3.Visible Then xlApp.Cells(3, 7) = cboRef3.Text Else xlApp.Cells(3, 7) = txtRef3.Text
                xlApp.Cells(4, 6) = "Ref 4:"
                If cboRef4.Visible Then xlApp.Cells(4, 7) = cboRef4.Text Else xlApp.Cells(4, 7) = txtRef4.Text
                xlApp.Cells(5, 6) = "Ref 5:"
                If cboRef5.Visible Then xlApp.Cells(5, 7) = cboRef5.Text Else xlApp.Cells(5, 7) = txtRef5.Text
                xlApp.Cells(6, 6) = "Ref 6:"
                If cboRef6.Visible Then xlApp.Cells(6, 7) = cboRef6.Text Else xlApp.Cells(6, 7) = txtRef6.Text
                xlApp.Cells(7, 6) = "Comment:"
                xlApp.Cells(7, 7) = txtComments.Text

            Case mgcSupplier
                ' The account block in column 8 is written only for priced documents.
                If rbPriced.Checked Then
                    xlApp.Cells(1, 8) = "Account:"
                    If chkEnterAddress.Checked Then
                        ' With a manually entered address the account is recorded as the ledger
                        ' plus ": UNKNOWN", and the description comes from mcDefAdd.
                        xlApp.Cells(2, 8) = cboLedgers.SelectedValue & ": UNKNOWN"
                        xlApp.Cells(3, 8) = mcDefAdd.Description
                    Else
                        xlApp.Cells(2, 8) = cboLedgers.SelectedValue & ": " & lstSupplier.SelectedValue
                        ' SelectedItems(0) needs at least one supplier selected; with none
                        ' selected the indexer raises an exception.
                        xlApp.Cells(3, 8) = lstSupplier.GetItemText(lstSupplier.SelectedItems(0))
                    End If
                End If
                ' Either check box causes the address name and address lines from mcDefAdd to be
                ' written.
                If chkDefSupp.Checked Or chkEnterAddress.Checked Then
                    xlApp.Cells(4, 8) = mcDefAdd.AddressName

                    ' Non-blank address parts are packed upward into column 9 from row 1, skipping
                    ' blanks. For example, only Address1, PostTown and Postcode give rows 1, 2 and
                    ' 3.
                    Dim intRow As Int16 = 0
                    If mcDefAdd.Address1 <> "" Then
                        intRow += 1
                        xlApp.Cells(intRow, 9) = mcDefAdd.Address1
                    End If
                    If mcDefAdd.Address2 <> "" Then
                        intRow += 1
                        xlApp.Cells(intRow, 9) = mcDefAdd.Address2
                    End If
                    If mcDefAdd.Address3 <> "" Then
                        intRow += 1
                        xlApp.Cells(intRow, 9) = mcDefAdd.Address3
                    End If
                    If mcDefAdd.PostTown <> "" Then
                        intRow += 1
                        xlApp.Cells(intRow, 9) = mcDefAdd.PostTown
                    End If
                    If mcDefAdd.County <> "" Then
                        intRow += 1
                        xlApp.Cells(intRow, 9) = mcDefAdd.County
                    End If
                    If mcDefAdd.Postcode <> "" Then
                        intRow += 1
                        xlApp.Cells(intRow, 9) = mcDefAdd.Postcode
                    End If
                    If mcDefAdd.Country <> "" Then
                        intRow += 1
                        xlApp.Cells(intRow, 9) = mcDefAdd.Country
                    End If
                End If

                xlApp.Cells(5, 4) = "Del Add:"
                xlApp.Cells(5, 5) = cboDelAdd.SelectedValue
                xlApp.Cells(6, 4) = "Inv Add:"
                xlApp.Cells(6, 5) = cboInvAdd.SelectedValue
                xlApp.Cells(3, 10) = "Delivery Date:"
                ' The delivery date is stored as text in the same apostrophe-prefixed dd/MM/yyyy
                ' form as the document date.
                xlApp.Cells(3, 11).Formula = "'" & Format(dtpDocDelDate.Value, "dd/MM/yyyy")
                xlApp.Cells(4, 10) = "Req Value:"
                ' Requisition value starts at zero in cell (4,11); AddItemToExcel later overwrites
                ' this cell with the running total, and the on-form total is reset to match.
                xlApp.Cells(4, 11) = 0
                txtRunTot.Text = "£0.00"
                xlApp.Cells(4, 11).NumberFormat = "£0.00"
                xlApp.Cells(5, 10) = "User's Ref:"
                xlApp.Cells(5, 11) = clsGlobals.gintMyReqNo
                xlApp.Cells(6, 10) = "Reference:"
                xlApp.Cells(6, 11) = txtReference.Text
                xlApp.Cells(7, 4) = "WSID:"
                ' The workstation name is taken from the local computer name.
                xlApp.Cells(7, 5) = My.Computer.Name

            ' These steps have no header cells of their own.
            Case mgcItems
            Case mgcComplete
            Case mgcTransfer

        End Select

        ' Only the local reference is dropped here; the add-in's Application object is not closed.
        xlApp = Nothing
        LockWorksheet()

    End Sub

    ''' <summary>
    ''' Writes the four option flags as TRUE/FALSE cells in rows 4–5. For transfers it returns
    ''' before unlocking, so the sheet is not touched.
    ''' </summary>
    Private Sub WriteOptionsToExcel()

        'Writes options to the Spreadsheet
        If rbTransfer.Checked Then Exit Sub

        UnLockWorksheet()
        Dim xlApp As Microsoft.Office.Interop.Excel.Application = Globals.ThisAddIn.Application

        xlApp.Cells(4, 3) = chkRouteToBuyer.Checked
        xlApp.Cells(4, 4) = chkLgeFormat.Checked
        xlApp.Cells(4, 5) = chkCheckStk.Checked
        xlApp.Cells(5, 3) = chkShowPrintOptions.Checked

        xlApp = Nothing
        LockWorksheet()

    End Sub

    ''' <summary>
    ''' Validates the entry fields for the current mode, then checks account masks, then writes one
    ''' row at mintRow. For new priced or unpriced lines it also updates the running total. When
    ''' blnEditing is True the existing line number and item ID in the row are kept and the other
    ''' columns are overwritten.
    ''' </summary>
    Private Sub AddItemToExcel(ByVal blnEditing As Boolean)

        Dim strItem As String = ""
        Dim strError As String = ""
        Dim strItemInfo() As String    'Code / Description / UoM Desc
        Dim dblUoMInfo(2) As Double    'Item 0 not used. 1 is from & 2 is to

        'Deal with lines for stock transfer
        If rbTransfer.Checked Then
            'Must select an item and enter a valid quantity
            If lstTransferItems.SelectedItems.Count = 0 Then
                ' Every validation failure shows a message, focuses the offending control and
                ' leaves without touching the sheet or the counters.
                MessageBox.Show("You must select an item.", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                lstTransferItems.Focus()
                Exit Sub
            End If

            ' A transfer line needs only a selected item and a numeric quantity.
            If Not IsNumeric(txtQtyTF.Text) Or txtQtyTF.Text = "" Then
                MessageBox.Show("You must enter a valid quantity.", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtQtyTF.Focus()
                Exit Sub
            End If

        Else

            ' Index 0 is rejected as well as -1, so the first list entry never counts as a chosen
            ' item.
            If cboItems.SelectedIndex <= 0 Then
                MessageBox.Show("You must select an item.", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                cboItems.Focus()
                Exit Sub
            End If

            'Edited v4.5.2: 02/02/12
            'All Line Items Now Mandatory
            If txtDescription.Text = "" Then
                MessageBox.Show("You can't leave the description blank.", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtDescription.Focus()
                Exit Sub
            End If
            If Not IsNumeric(txtQty.Text) Or txtQty.Text = "" Then
                MessageBox.Show("You must enter a valid quantity.", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtQty.Focus()
                Exit Sub
            End If
            If rbPriced.Checked Then
                If Not IsNumeric(txtPrice.Text) Or txtPrice.Text = "" Then
                    MessageBox.Show("You must enter a price.", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    txtPrice.Focus()
                    Exit Sub
                End If
            End If

            ' A catalogue number is required only when the CatalogueNoMandatory setting is "Y".
            If clsGlobals.gcRWS.CatalogueNoMandatory = "Y" Then
                If txtCatNo.Text = "" Then
                    MessageBox.Show("You must enter something by way of a supplier's catalogue number.", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    txtCatNo.Focus()
                    Exit Sub
                End If
            End If

            If cboUoM1.SelectedIndex <= 0 Then
                MessageBox.Show("You must select a unit of measure.", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                cboUoM1.Focus()
                Exit Sub
            End If
            ' A second, price unit of measure is required only when AllowPriceUom is "Y".
            If clsGlobals.gcRWS.AllowPriceUom = "Y" Then
                If cboUoM2.SelectedIndex <= 0 Then
                    MessageBox.Show("You must select a unit of measure for the price.", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    cboUoM2.Focus()
                    Exit Sub
                End If
            End If

            If dtpItemDelDate.Checked Then                              'Only validate line (item) delivery date when a date is selected
                'Can't jump past the backstop and can't be in the past
                If Not clsGlobals.gdl.TestMode Then
                    If dtpItemDelDate.Value > mdtBackStop Then
                        ' Only the wording of the message depends on whether gdl.DreamVersion is
                        ' above zero; both branches reject the date.
                        If clsGlobals.gdl.DreamVersion > 0 Then
                            MessageBox.Show("Your line (item) delivery date is too far into the future. There is no Dream period covering this date." & vbNewLine & _
                                            "Please ask your Dream administrator to add some more financial periods.", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Else
                            MessageBox.Show("Your line (item) delivery date is too far into the future. There is no P-2/P-Ex period covering this date." & vbNewLine & _
                                            "Please ask your P-2/P-Ex administrator to add some more periods.", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                        Exit Sub
                    End If
                    ' Comparing against Date.Today at midnight lets any time today pass, while
                    ' yesterday fails.
                    If dtpItemDelDate.Value < Date.Today Then
                        MessageBox.Show("Your line (item) delivery date cannot be in the past!" & vbNewLine & _
                                        "Please make the line (item) delivery date today or later.", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                End If
            End If

            If clsGlobals.gcRWS.CatalogueNoMandatory = "Y" Then
                ' The limit is 97 because " (" and ")" add three characters when written. For
                ' example, a 90-character description and an 8-character number total 98 and are
                ' rejected, since the stored text would be 101 characters.
                If Len(txtDescription.Text) + Len(txtCatNo.Text) > 97 Then      'Description plus catalogue number. This must be less than 100
                    MessageBox.Show("Description plus cat number can only be 100 characters long.", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
            Else
                If Len(txtDescription.Text) > 100 Then          'Just the description
                    MessageBox.Show("Description can only be 100 characters long.", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
            End If
            If Len(txtItemComments.Text) > 250 Then
                MessageBox.Show("Item comments can only be 250 characters long.", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            If Len(txtItemRef.Text) > 40 Then
                MessageBox.Show("Item references can only be 40 characters long.", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

        End If

        ' Codes -1 and 20 leave strError empty, as does any code not listed, so the item is added;
        ' every listed failure code blocks it.
        Select Case ValidateMasks()
            Case -1                                                                 'No bad combinations (i.e. No Issue)
            Case 0 : strError = "a General Check Failure"                           'From Here (000)
            Case 1 : strError = "an Invalid Nominal"                                'Nominal Codes (100)
            Case 2 : strError = "a Non-posting Nominal"
            Case 3 : strError = "an Unnecessary 2nd Account"
            Case 4 : strError = "an Unnecessary Account"                            '1st Ledger (200)
            Case 5 : strError = "a Non-posting Ledger"
            Case 6 : strError = "a Missing Account"
            Case 7 : strError = "an Invalid Account"
            Case 8 : strError = "a Non-posting Account"
            Case 9 : strError = "a Non-posting 2nd Ledger"                          '2nd Ledger (300)
            Case 10 : strError = "a Missing 2nd Account"
            Case 11 : strError = "an Invalid 2nd Account"
            Case 12 : strError = "a Non-posting 2nd Account"
            Case 20 : strError = ""
        End Select
        If strError <> "" Then
            MessageBox.Show("Your item can't be added because of " & strError & vbNewLine & "Please see your P-2/P-Ex administrator.", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        'Write the item to Excel
        With Globals.ThisAddIn.Application

            ' A transfer row takes its description from the list's text and its unit description
            ' from element 2 of the item's "ST" unit-of-measure lookup.
            If rbTransfer.Checked Then
                .Cells(mintRow, mgcLineNo) = clsGlobals.gintItemCount + 1
                .Cells(mintRow, mgcItemID).Formula = "'" & lstTransferItems.SelectedValue
                .Cells(mintRow, mgcDescription) = lstTransferItems.Text
                .Cells(mintRow, mgcQty) = txtQtyTF.Text
                strItemInfo = FenbeNix.Common.clsTaltavelLookups.GetItemUoMInfo(clsGlobals.gdl, lstTransferItems.SelectedValue, "ST")
                .Cells(mintRow, mgcUoMDesc) = strItemInfo(2)
                ' The price cell holds a line total rather than a unit price. For example, an
                ' average price of 2.50 and quantity 4 give 10.
                .Cells(mintRow, mgcPrice) = FenbeNix.Common.clsTaltavelLookups.GetItemAveragePrice(clsGlobals.gdl, lstTransferItems.SelectedValue) * CDbl(txtQtyTF.Text)
                UnLockWorksheet()
                .Cells(mintRow, mgcNominal) = "'" & txtNominal.Text
                .Cells(mintRow, mgcAccount) = "'" & txt1Acc.Text
                .Cells(mintRow, mgc2Account) = "'" & txt2Acc.Text
                LockWorksheet()
            Else

                UnLockWorksheet()

                ' Only new lines get a line number and item ID; strItem is set only here, which
                ' later decides whether the unit-of-measure combos are refilled.
                If blnEditing = False Then
                    strItem = cboItems.SelectedValue
                    If mstrFormMode = "Edit" Then
                        ' In Edit mode a blank row is inserted at mintRow and existing rows shift
                        ' down, so the new line goes in without overwriting the one already there.
                        .Rows(mintRow).Select
                        .Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlDown)
                        .Cells(mintRow, mgcLineNo).Select
                    End If
                    ' The line number is one more than the current item count; for example, with 3
                    ' items the new line is numbered 4.
                    .Cells(mintRow, mgcLineNo) = clsGlobals.gintItemCount + 1
                    .Cells(mintRow, mgcLineNo).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                    .Cells(mintRow, mgcItemID).Formula = "'" & cboItems.SelectedValue
                End If

                If clsGlobals.gcRWS.CatalogueNoMandatory = "Y" Then
                    ' With mandatory catalogue numbers the number is appended in brackets; for
                    ' example, "Bolts" and "B12" become "Bolts (B12)".
                    .Cells(mintRow, mgcDescription) = txtDescription.Text & " (" & txtCatNo.Text & ")"
                Else
                    .Cells(mintRow, mgcDescription) = txtDescription.Text
                End If

                .Cells(mintRow, mgcQty) = txtQty.Text

                .Cells(mintRow, mgcUoMDesc) = cboUoM1.Text
                .Cells(mintRow, mgcUoMCode) = "'" & cboUoM1.SelectedValue

                If clsGlobals.gcRWS.AllowPriceUom = "Y" Then
                    .Cells(mintRow, mgcPPUoMCode) = "'" & cboUoM2.SelectedValue
                End If
                .Cells(mintRow, mgcPrice) = txtPrice.Text
                ' Without a separate price unit, the price unit description repeats the order
                ' unit.
                If clsGlobals.gcRWS.AllowPriceUom = "Y" Then
                    .Cells(mintRow, mgcPPUoMDesc) = cboUoM2.Text
                Else
                    .Cells(mintRow, mgcPPUoMDesc) = cboUoM1.Text
                End If

                'Set the value based upon whether or not UoMs secured us a price or not.
                If clsGlobals.gcRWS.AllowPriceUom = "Y" Then
                    ' GetUoMConv returns the conversion factor for each chosen unit code; element
                    ' 1 is the order unit and element 2 the price unit.
                    dblUoMInfo(1) = GetUoMConv(cboUoM1.SelectedValue)
                    dblUoMInfo(2) = GetUoMConv(cboUoM2.SelectedValue)
                    ' The line value is scaled from the price unit to the order unit: qty × price
                    ' ÷ factor(price UoM) × factor(order UoM). For example, qty 3, price 10, order
                    ' factor 6 and price factor 12 give 3 × 10 ÷ 12 × 6 = 15. A price factor of
                    ' zero gives Infinity or NaN, not an exception, and that result flows into the
                    ' running total. An unpriced line's price is not checked, and counts as 0 when
                    ' it is not a number (a generic item clears it).
                    .Cells(mintRow, mgcValue) = (CDbl(txtQty.Text) * CDbl(If(IsNumeric(txtPrice.Text), txtPrice.Text, "0"))) / dblUoMInfo(2) * dblUoMInfo(1)
                Else
                    ' Without price units the value is simply quantity times price; for example,
                    ' quantity 4 at 2.5 gives 10, and a non-numeric price counts as 0.
                    .Cells(mintRow, mgcValue) = CDbl(txtQty.Text) * CDbl(If(IsNumeric(txtPrice.Text), txtPrice.Text, "0"))
                End If

                ' A delivery date is written only when one is ticked, as apostrophe-prefixed
                ' dd/MM/yyyy text.
                If dtpItemDelDate.Checked Then
                    .Cells(mintRow, mgcDelyDate).Formula = "'" & Format(dtpItemDelDate.Value, "dd/MM/yyyy")
                End If
                .Cells(mintRow, mgcExtComments) = txtItemComments.Text
                .Cells(mintRow, mgcReference) = txtItemRef.Text
                .Cells(mintRow, mgcNominal) = "'" & txtNominal.Text
                .Cells(mintRow, mgcAccount) = "'" & txt1Acc.Text
                .Cells(mintRow, mgc2Account) = "'" & txt2Acc.Text
                LockWorksheet()

            End If

            If Not rbTransfer.Checked Then
                ' The value just written is read back from the sheet, added to the running total,
                ' and then written to the Req Value cell (4,11) set up by the header step.
                mdblRunningTotal += .Cells(mintRow, mgcValue).Value
                UnLockWorksheet()
                .Cells(4, 11) = mdblRunningTotal
                txtRunTot.Text = Format(mdblRunningTotal, "£0.00")
                LockWorksheet()

                ' After a priced or unpriced line, focus returns to the item combo with its text
                ' selected for the next entry.
                If chkDefItem.Checked Then chkDefItem.Checked = False
                If blnEditing Then cboItems.Enabled = True
                cboItems.Focus()
                Net.ssControls.SelectComboBoxContents(cboItems)

            End If

        End With              'xlApp class

        ' These run after every successful write, transfer or not, so the next call writes to the
        ' following row and numbers from the new count.
        mintRow += 1
        clsGlobals.gintItemCount += 1

        Try
            ' Setting index 0 throws when the list is empty; index -1 is then used to clear the
            ' selection.
            cboItems.SelectedIndex = 0
        Catch ex As Exception
            cboItems.SelectedIndex = -1
        End Try

        'Clear boxes ready for more entries
        If chkGenOnly.Checked Then      'Clear the boxes in case of alterations
            If txtDescription.ReadOnly = False Then
                txtDescription.Text = ""
                txtPrice.Text = ""
            End If
        End If

        If Not rbTransfer.Checked Then
            ' The unit-of-measure combos are refilled for the item just added, using the "PU"
            ' code, only when a new line was added.
            If strItem <> "" Then PopulateUoMCombos(cboUoM1, cboUoM2, strItem, "PU")
        End If
        txtQty.Text = ""
        txtItemComments.Text = ""
        txtItemRef.Text = ""
        ' Unticking the date means the next line carries no delivery date unless one is chosen
        ' again.
        dtpItemDelDate.Checked = False
        txtQtyTF.Text = ""

    End Sub
#End Region

End Class
