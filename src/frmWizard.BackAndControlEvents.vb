' Handles the wizard form's events: Back navigation between steps, option and check boxes that
' enable or lock other controls, account and item lookups from typed text, unit-of-measure
' conversions of quantity and price, and buttons that mark and change rows on the worksheet.
' gintWizStep holds the current step, and every Back move updates it before SetVisibility shows
' that step's box and sets the buttons, then SetMicroHelp writes the status bar hint for it.
' mblnPopping and mblnLoading are shared guards: while set, list and combo handlers return at
' once, so filling a list does not start lookups. mcPT holds the prototype chosen in cboTemplates
' and is later read for stock locations. mcI, mstrItemID and mstrOldUoM hold the current item and
' its remembered units between the item and unit handlers.
Imports FenbeNix.Common
Imports FenbeNix.Net

Partial Public Class frmWizard
    Inherits FenbeNix.Net.frmMasterWizardForm

#Region " Standard Form Functions "

    '==============================================================================================
    Private Sub Me_TakeActionNowBack() Handles Me.TakeActionNowBack
        '==========================================================
        ' Enable buttons correctly
        '

        Select Case gintWizStep
            ' On the info and essentials steps there is no earlier step to go to, so gintWizStep
            ' is left as it is and only the display below is refreshed.
            Case mgcInfo
            Case mgcEssentials
            ' Going back from comments returns to essentials and disables the department combo.
            ' Each target box gets Top 12 so that, once SetVisibility shows it and sets its Left,
            ' it sits in the same place as the other step boxes.
            Case mgcComments
                gbWizEssentials.Top = 12 ' go to essentials step
                cboDepts.Enabled = False
                gintWizStep = mgcEssentials
            ' chkShowReferences decides whether the comments step is the one returned to; when it
            ' is clear, essentials is treated as the step before the supplier page.
            Case mgcSupplier
                If chkShowReferences.Checked Then
                    gbWizComments.Top = 12 ' go to comments step
                    gintWizStep = mgcComments
                Else
                    gbWizEssentials.Top = 12 ' go to essentials step
                    gintWizStep = mgcEssentials
                End If
            ' From the items page, a requisition with tasks returns to the task page and any other
            ' returns to the supplier page.
            Case mgcItems
                If chkTask.Checked Then
                    gbWizTasks.Top = 12 ' go to tasks step
                    gintWizStep = mgcTask
                Else
                    gbWizSupplier.Top = 12  ' go to supplier step
                    gintWizStep = mgcSupplier
                End If
            ' From the completion page the box placed depends on the transfer option, but in both
            ' cases gintWizStep becomes mgcItems.
            Case mgcComplete
                If rbTransfer.Checked Then
                    gbWizTransfer.Top = 12 ' go to transfer step
                Else
                    gbWizItems.Top = 12 ' go to items step
                End If
                gintWizStep = mgcItems
            ' The transfer page goes back to essentials, skipping the comments and supplier pages.
            Case mgcTransfer
                gbWizEssentials.Top = 12 ' go to essentials step
                gintWizStep = mgcEssentials
            ' The task page goes back to the supplier page.
            Case mgcTask
                gbWizSupplier.Top = 12  ' go to supplier step
                gintWizStep = mgcSupplier
            Case Else
        End Select

        ' These two must run after gintWizStep has been changed: SetVisibility hides all boxes,
        ' shows and positions the one for the new step and sets Back, Next and Finish, and
        ' SetMicroHelp reads the same step for its hint.
        SetVisibility()
        SetMicroHelp()

    End Sub

    '==============================================================================================
    Private Sub rbWizard_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles rbUnpriced.CheckedChanged, _
            rbPriced.CheckedChanged, _
            rbTransfer.CheckedChanged
        '============================
        '
        EnableControls()

    End Sub

    '==============================================================================================
    Private Sub chkTask_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTask.CheckedChanged
        '==========================================================================================

        rbPriced.Checked = chkTask.Checked
        ' EnableControls runs after priced is set to match the task box; when a task is chosen it
        ' then sets rbUnpriced and disables priced and transfer, and it refreshes the quick start
        ' options.
        EnableControls()

    End Sub

    '==============================================================================================
    Private Sub rbTemplates_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbTemplates.CheckedChanged
        '===================================================================================

        If rbTemplates.Checked Then PopulatePrototypes("T")

    End Sub

    '==============================================================================================
    Private Sub rbPrototypes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbPrototypes.CheckedChanged
        '====================================================================================

        If rbPrototypes.Checked Then PopulatePrototypes("P")

    End Sub

    '==============================================================================================
    Private Sub chkSuppItems_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSuppItems.CheckedChanged
        '=================================================================================================================================

        cboItemStatus.Enabled = chkSuppItems.Checked

    End Sub

    '==============================================================================================
    Private Sub chkOneItemGroup_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOneItemGroup.CheckedChanged
        '=======================================================================================================================================

        cboItemGroups.Enabled = chkOneItemGroup.Checked
        ' Restricting to one group refills the combo with the 'PU' item groups and selects the
        ' group remembered in the registry under 'Item Group', with '0' passed as the default.
        If chkOneItemGroup.Checked Then
            PopulateItemGroupsCombo(gdl, cboItemGroups, "PU", False, False, "", -1, False, False, False)
            ssControls.SetComboValueFromColumn(cboItemGroups, 1, ssRegistryServices.ssReadKeyInHKCU(mstrMyRegistryKey, "Item Group", "0", False), False)
        Else
            ' Without the restriction the combo goes back to its first entry; setting index 0 on
            ' an empty list throws, so -1, no selection, is the fallback.
            Try
                cboItemGroups.SelectedIndex = 0
            Catch ex As Exception
                cboItemGroups.SelectedIndex = -1
            End Try
        End If


    End Sub

    '==============================================================================================
    Private Sub rbFindCode_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbFindCode.CheckedChanged
        '========================================================================================================================================

        If rbFindCode.Checked Then
            ' Searching by code forces typed text to upper case; the name search restores normal
            ' casing in its own handler.
            txtFindAC.CharacterCasing = CharacterCasing.Upper
        End If
        ' Clearing the text raises txtFindAC_TextChanged, so the lookup runs again for an empty
        ' search and focus returns to the box for the new one.
        txtFindAC.Text = ""
        txtFindAC.Focus()

    End Sub

    '==============================================================================================
    Private Sub rbFindName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbFindName.CheckedChanged
        '========================================================================================================================================

        If rbFindName.Checked Then
            ' Names are matched with the casing the user types.
            txtFindAC.CharacterCasing = CharacterCasing.Normal
        End If
        ' In test mode the box is filled with a fixed search string, which through TextChanged
        ' runs the account lookup straight away.
        If gdl.TestMode Then
            txtFindAC.Text = "SUD"
        Else
            txtFindAC.Text = ""
        End If
        txtFindAC.Focus()

    End Sub

    '==============================================================================================
    Private Sub txtFindAC_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFindAC.TextChanged
        '========================================================================================================================

        Dim strBuff As String

        ' Find valid account
        strBuff = ValidAccount(txtFindAC.Text, cboLedgers.SelectedValue, rbFindCode.Checked)
        ' ValidAccount is given the typed text, the selected ledger and whether to match by code;
        ' an empty result means no match and leaves the supplier list selection as it was.
        If strBuff <> "" Then
            ' Got matching account, select same in listbox ...
            ssControls.SelectParticularItemInListBox(lstSupplier, strBuff)
        End If

    End Sub

    '==============================================================================================
    Private Sub txtFindItem_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFindItem.TextChanged
        '=============================================================================================================================

        Dim strBuff As String

        ' Find valid item
        strBuff = ValidItem(gdl, txtFindItem.Text, True, "ST")
        ' Same rule as the account search: items are looked up with the 'ST' code, also used to
        ' fill the transfer groups, and only a match moves the transfer list selection.
        If strBuff <> "" Then

            ' Got matching code, select same in listbox ...
            ssControls.SelectParticularItemInListBox(lstTransferItems, strBuff)

        End If

    End Sub

    '==============================================================================================
    Private Sub chkDefSupp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDefSupp.CheckedChanged
        '=================================================================================================================================

        If chkDefSupp.Checked Then
            ' Using the default supplier rules out an entered address, so the address box is
            ' cleared and locked and gcRWS.DefaultAccount is selected in the supplier list through
            ' its CODE column.
            chkEnterAddress.Checked = False
            chkEnterAddress.Enabled = False
            ssControls.SelectParticularValueInListBox(lstSupplier, gcRWS.DefaultAccount, "CODE")
        Else
            ' Unticking frees the address box and deselects every supplier, so one must be picked
            ' by hand.
            chkEnterAddress.Checked = False
            chkEnterAddress.Enabled = True
            ssControls.SelectAllOrNoneInListBox(lstSupplier, False)
        End If

    End Sub

    '==============================================================================================
    Private Sub chkEnterAddress_CheckedChanged(sender As Object, e As EventArgs) Handles chkEnterAddress.CheckedChanged
        '=================================================================================================================

        If chkEnterAddress.Checked Then
            ' An entered address cannot be used with supplier items, so that box is cleared and
            ' locked; clearing it also raises its handler, which disables cboItemStatus when the
            ' value changed.
            chkSuppItems.Checked = False
            chkSuppItems.Enabled = False
        Else
            chkSuppItems.Checked = False
            chkSuppItems.Enabled = True
        End If
        ' In both branches the item status combo returns to its first entry.
        cboItemStatus.SelectedIndex = 0

    End Sub

    '==============================================================================================
    Private Sub chkGenOnly_CheckedChanged(sender As Object, e As EventArgs) Handles chkGenOnly.CheckedChanged
        '===================================================================================================

        mblnGenOnly = chkGenOnly.Checked
        ' SetUpItems runs with mblnGenOnly already updated, and the label and search button are
        ' reset to their normal state before the general-only case changes them.
        SetUpItems()
        lblSelectItem.Text = "Select an item, or click the search button ..."
        btnSearch.Enabled = True

        If chkGenOnly.Checked Then
            ' Only with DreamVersion 0 does general-only switch the label to expense codes and
            ' disable search; inside this branch Not chkGenOnly.Checked is always False.
            If gdl.DreamVersion = 0 Then
                lblSelectItem.Text = "Select Expense Code ..."
                btnSearch.Enabled = Not chkGenOnly.Checked
            End If
        End If

    End Sub

    '==============================================================================================
    Private Sub cmdOLEheader_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOLEheader.Click
        '=================================================================================================================

        UnLockWorksheet()
        ' The sheet is unlocked only around this single marker write and locked again before the
        ' document is created.
        Globals.ThisAddIn.Application.Cells(8, 16) = "*"    ' Temporary buffer cell, row 8 as 'scratch' place
        LockWorksheet()

        ' True selects the header form of the document, and the item offset is 0 because no item
        ' row is involved.
        CreateWordDocument(True, gintMyReqNo, 0)

    End Sub

    '==============================================================================================
    Private Sub cmdOLEitem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOLEitem.Click
        '===============================================================================================================

        UnLockWorksheet()
        ' The item marker goes in the current row, mintRow, rather than a fixed row.
        Globals.ThisAddIn.Application.Cells(mintRow, 14) = "*"    ' Temporary buffer cell, Col N
        LockWorksheet()

        ' The item is passed as its offset below the header row: mintRow 15 with gintHeaderRow 10
        ' passes 5.
        CreateWordDocument(False, gintMyReqNo, mintRow - gintHeaderRow)

    End Sub

    '==============================================================================================
    Private Sub cboTemplates_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTemplates.SelectedIndexChanged
        '==================================================================================================================================================

        If mblnPopping Then Exit Sub
        ' Nothing loads while the combo is being filled or when the placeholder at index 0, or no
        ' entry, is chosen.
        If cboTemplates.SelectedIndex <= 0 Then Exit Sub

        ' mcPT is replaced on each real selection and later read by
        ' cboMainLoc_SelectedIndexChanged and SetStockLocations; when Retrieve fails, the new
        ' object stays in mcPT but no locations are set.
        mcPT = New clsPrototype
        mcPT.ConnectString = gdl.ConnectString
        mcPT.PrototypeNo = CInt(cboTemplates.SelectedValue)
        If Not mcPT.Retrieve Then
            MessageBox.Show("Error retrieving prototype:" & vbNewLine & mcPT.ErrorMessage, gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' SetStockLocations acts only for transfers, so other types just keep the loaded
        ' prototype.
        SetStockLocations()

    End Sub

    '==============================================================================================
    Private Sub cboMainLoc_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboMainLoc.SelectedIndexChanged
        '=====================================================================================================================================================

        If cboMainLoc.SelectedIndex <= 0 Then Exit Sub
        If cboMainLoc.SelectedIndex = 0 Then
            cboLocFrom.SelectedIndex = 0
            cboLocTo.SelectedIndex = 0
            Exit Sub
        End If

        ' Both sub-location combos are filled from the same main location, then each takes the
        ' template's value when mcPT has one and otherwise the value remembered in the registry
        ' for this form.
        PopulateSubLocationsCombo(gdl, False, cboMainLoc.SelectedValue, False, cboLocFrom, Nothing, False, False, False, False, False)
        PopulateSubLocationsCombo(gdl, False, cboMainLoc.SelectedValue, False, cboLocTo, Nothing, False, False, False, False, False)

        ' Set values from template, if possible
        If Not mcPT.TransfFromSubloc Is Nothing Then
            ssControls.SetComboValueFromColumn(cboLocFrom, 1, mcPT.TransfFromSubloc, False)
        Else
            ssControls.SetComboValueFromColumn(cboLocFrom, 1, ssRegistryServices.ssReadKeyInHKCU(mstrMyRegistryKey, "From Location", "XXXX", False), False)
        End If
        If Not mcPT.StockSublocation Is Nothing Then
            ssControls.SetComboValueFromColumn(cboLocTo, 1, mcPT.StockSublocation, False)
        Else
            ssControls.SetComboValueFromColumn(cboLocTo, 1, ssRegistryServices.ssReadKeyInHKCU(mstrMyRegistryKey, "To Location", "XXXX", False), False)
        End If

    End Sub

    '==============================================================================================
    Private Sub lstTransferGroups1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstTransferGroups1.SelectedIndexChanged
        '=======================================================================================================================================================
        ' Populate stock item list

        If mblnPopping Then Exit Sub
        ' Only a single selected group drives the lists; an empty or multiple selection is
        ' ignored.
        If lstTransferGroups1.SelectedItems.Count <> 1 Then Exit Sub

        ' mblnPopping is raised while the second group list is refilled and deselected, so its own
        ' handler ignores the events this causes; it is cleared before PopulateStockItems so later
        ' clicks are handled.
        mblnPopping = True
        PopulateItemGroups(lstTransferGroups2, 2, "ST", lstTransferGroups1.SelectedValue)
        ssControls.SelectAllOrNoneInListBox(lstTransferGroups2, False)
        mblnPopping = False

        ' Items are listed for the first-level group, and picking a second-level group then
        ' replaces them with that group's items.
        PopulateStockItems(lstTransferGroups1.SelectedValue)

    End Sub

    '==============================================================================================
    Private Sub lstTransferGroups2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstTransferGroups2.SelectedIndexChanged
        '=======================================================================================================================================================
        ' Populate stock item list

        If mblnPopping Then Exit Sub
        ' Same single-selection rule as the first group list.
        If lstTransferGroups2.SelectedItems.Count <> 1 Then Exit Sub

        PopulateStockItems(lstTransferGroups2.SelectedValue)

    End Sub

    '==============================================================================================
    Private Sub lstTransferItems_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstTransferItems.SelectedIndexChanged
        '=======================================================================================================================================================

        If mblnPopping Then Exit Sub
        ' SelectedValue is the value of the first selected item, so with several selected only
        ' that one is used.
        If lstTransferItems.SelectedItems.Count = 0 Then Exit Sub

        mstrItemID = lstTransferItems.SelectedValue

        ' A new clsItem is used for each selection here; the purchase item handler keeps its item
        ' in mcI instead.
        Dim cItem As New clsItem
        cItem.ConnectString = gdl.ConnectString
        cItem.Company = gdl.CompanyCode
        cItem.ItemId = mstrItemID

        ' After a successful retrieve the stock unit, nominal and account codes are shown, and the
        ' quantity is cleared and focused for entry.
        If cItem.Retrieve(False, False) Then
            lblUoMTF.Text = cItem.StockUoMName
            txtQtyTF.Text = "" ' clear quantity
            txtQtyTF.Focus()   ' wait for user to type in quantity

            txtNominal.Text = cItem.StockNominal
            txt1Acc.Text = cItem.StockAccount
            txt2Acc.Text = cItem.StockAccount2

            ' Got them all ? continue ...
            If CompleteMasks() Then
                Exit Sub
            End If
        Else
            ' A failed retrieve exits without a message and leaves the previous codes on screen.
            Exit Sub
        End If

        ' Problem - shouldn't get here ...
        txtNominal.Text = ""
        ' Reached only when CompleteMasks rejects the codes: they are cleared along with the item
        ' list's data source, so a group must be chosen again.
        txt1Acc.Text = ""
        txt2Acc.Text = ""
        lstTransferItems.DataSource = Nothing
    End Sub

    '==============================================================================================
    Private Sub chkDefItem_CheckedChanged(sender As Object, e As EventArgs) Handles chkDefItem.CheckedChanged
        '===================================================================================================

        SetUpItems()

        ' SetUpItems runs before the default is applied, so cboItems already holds the current
        ' item list.
        If chkDefItem.Checked Then
            ' Default item checked = select item and disable item selection
            If ssControls.SetComboValueFromColumn(cboItems, 1, gcRWS.DefaultItem, False) Then
                ' Selection and search are locked only if the default item was found in column 1;
                ' otherwise they stay usable.
                cboItems.Enabled = False
                btnSearch.Enabled = False
            End If
        Else
            ' Returning to the placeholder at index 0 raises cboItems_SelectedIndexChanged, which
            ' takes its clearing path and empties the item fields.
            cboItems.Enabled = True
            cboItems.SelectedIndex = 0
            btnSearch.Enabled = True
        End If

    End Sub

    '==============================================================================================
    Private Sub cboItems_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboItems.SelectedIndexChanged
        '=============================================================================================================

        mstrItemID = ""
        ' mstrItemID is cleared before the guards, so no earlier item id survives a selection
        ' change, even during loading or filling.
        If mblnLoading Then Exit Sub
        If mblnPopping Then Exit Sub

        Dim strDescription As String, dblPrice As Double
        Dim cAccItem As clsAccountItem = Nothing

        ' The placeholder at index 0 skips the lookup and falls through to the clearing block at
        ' the end.
        If cboItems.SelectedIndex <> 0 Then

            ' Gets item_id from item_ref
            mstrItemID = clsTaltavelLookups.CheckValidItem(gdl, cboItems.SelectedValue, "PU", False, False, "", False, False)
            ' An empty id means the reference is not a valid 'PU' item, and it also falls through
            ' to the clearing block.
            If mstrItemID = "" Then
            Else

                ' mcI keeps the item after this handler ends; a failed retrieve shows the error
                ' and exits without clearing the fields.
                mcI = New clsItem
                mcI.ConnectString = gdl.ConnectString
                mcI.Company = gdl.CompanyCode
                mcI.ItemId = mstrItemID
                If Not mcI.Retrieve(False, False) Then
                    MessageBox.Show("Can't retrieve item " & mstrItemID & "!" & vbNewLine & _
                        "Please contact support, quoting:" & vbNewLine & _
                        mcI.ErrorMessage, _
                        gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If

                ' The supplier's record is found by item, ledger and the selected supplier
                ' account; its description is used unless empty, when the item's purchase
                ' description is used instead.
                If chkSuppItems.Checked Then
                    ' Defined for the supplier, so override the default description and prices
                    ' with supplier's versions
                    cAccItem = New clsAccountItem
                    cAccItem.ConnectString = gdl.ConnectString
                    cAccItem.Company = gdl.CompanyCode
                    cAccItem.ItemId = mstrItemID
                    cAccItem.Ledger = cboLedgers.SelectedValue
                    cAccItem.Account = lstSupplier.SelectedValue
                    If Not cAccItem.RetrieveCurrent() Then
                        MessageBox.Show("Can't retrieve account item " & mstrItemID & "!" & vbNewLine & _
                            "Please contact support, quoting:" & vbNewLine & _
                            cAccItem.ErrorMessage, _
                            gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    ' Set description 
                    strDescription = cAccItem.Description
                    If strDescription = "" Then
                        strDescription = mcI.PurchaseDescription
                    End If
                Else
                    ' Get description
                    strDescription = mcI.PurchaseDescription
                End If

                txtDescription.Text = strDescription

                ' A read-only description box keeps the looked-up text even for general-only
                ' items; only an editable one is blanked.
                If chkGenOnly.Checked Then
                    ' Clear it, force user to enter a genuine description
                    If Not txtDescription.ReadOnly Then
                        txtDescription.Text = ""
                    End If
                End If

                ' Default catalogue num
                txtCatNo.Text = ""

                ' cAccItem was created above under the same chkSuppItems condition.
                If chkSuppItems.Checked Then
                    ' The price comes from the same account item record as the description;
                    ' without supplier items the standard 'PU' price is looked up.
                    dblPrice = cAccItem.ItemPrice
                Else
                    ' Set price using standard price
                    dblPrice = clsTaltavelLookups.GetStandardItemPrice(gdl, mstrItemID, "PU")
                End If

                ' The box shows the price rounded to two places while mdblPrice keeps it
                ' unrounded: 12.3456 shows as 12.35 but 12.3456 is stored.
                txtPrice.Text = Format(dblPrice, "0.00")
                ' Get UoM master values
                mdblPrice = dblPrice

                ' Nominal/Accounts ...
                txtNominal.Text = mcI.PurchaseNominal
                txt1Acc.Text = mcI.PurchaseAccount
                txt2Acc.Text = mcI.PurchaseAccount2

                ' The new item starts from its own units: nothing is converted from the last item's.
                ReDim mstrOldUoM(2)
                ' Until mstrOldUoM(1) is set below, the unit handlers see Nothing, which VB
                ' compares equal to an empty string, so filling and selecting the units here
                ' converts no quantity or price.
                PopulateUoMCombos(cboUoM1, cboUoM2, mstrItemID, "PU")

                ' Item master values
                ssControls.SetComboValueFromColumn(cboUoM1, 1, mcI.PurchUom, False)
                mstrOldUoM(1) = cboUoM1.SelectedValue
                ' The price unit is set and remembered only when gcRWS.AllowPriceUom is 'Y';
                ' otherwise mstrOldUoM(2) stays empty and cboUoM2 changes never convert the price.
                If gcRWS.AllowPriceUom = "Y" Then
                    ssControls.SetComboValueFromColumn(cboUoM2, 1, mcI.PurchUom, False)
                    mstrOldUoM(2) = cboUoM2.SelectedValue
                End If

                ' Got them all ? continue ...
                If CompleteMasks() Then
                    ' Once the codes are complete, whether the description may be edited is
                    ' decided again for this item, and focus moves to the quantity.
                    If CanEditDescription() Then
                        txtDescription.ReadOnly = False
                    Else
                        txtDescription.ReadOnly = True
                    End If
                    txtQty.Focus()
                    cAccItem = Nothing
                    Exit Sub
                End If
            End If
        End If

        ' Problem - shouldn't get here ...
        Try
            ' Clearing block for the placeholder, an unknown item or codes rejected by
            ' CompleteMasks. Moving the combo to index 0 from another entry runs this handler
            ' again on its placeholder path; -1 is the fallback for an empty list.
            cboItems.SelectedIndex = 0
        Catch ex As Exception
            cboItems.SelectedIndex = -1
        End Try
        txtDescription.Text = ""
        txtPrice.Text = ""
        txtNominal.Text = ""
        txt1Acc.Text = ""
        txt2Acc.Text = ""
        Try
            cboUoM1.SelectedIndex = 0
        Catch ex As Exception
            cboUoM1.SelectedIndex = -1
        End Try
        Try
            cboUoM2.SelectedIndex = 0
        Catch ex As Exception
            cboUoM2.SelectedIndex = -1
        End Try

        ' The description is left editable after clearing; the next complete item sets it again
        ' through CanEditDescription.
        txtDescription.ReadOnly = False

    End Sub

    '==============================================================================================
    Private Sub txtQty_Enter(sender As Object, e As EventArgs) Handles txtQty.Enter
        '===========================================================================

        ssControls.SelectTextBoxContents(txtQty, "")

    End Sub

    '==============================================================================================
    Private Sub cboUoM1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboUoM1.SelectedIndexChanged
        '==========================================================================================================

        If gcRWS.PreventUomEvents = "Y" Then
            ' Prevent code being executed when flag set
            Exit Sub
        End If

        ' Physical quantity UoM changed, so change the quantity to that being
        ' dispalyed in the UoM
        Dim dblOConv As Double, dblNConv As Double
        ' Only real units (index 1 on) trigger conversion. Choosing the placeholder leaves the
        ' quantity, price and remembered unit unchanged.
        If cboUoM1.SelectedIndex > 0 Then
            ' With an empty quantity nothing is converted and the remembered unit is kept, so the
            ' next change converts from that older unit.
            If txtQty.Text <> "" Then
                If mstrOldUoM(1) <> "" Then
                    If mstrOldUoM(1) <> "<?>" Then
                        dblOConv = GetUoMConv(mstrOldUoM(1))
                        ' Quantity is scaled by old factor over new and price by new over old, so
                        ' their product stays the same: 10 at factor 12 becomes 120 at factor 1,
                        ' and a price of 24 becomes 2, both totalling 240.
                        dblNConv = GetUoMConv(cboUoM1.SelectedValue)

                        If txtQty.Text <> "" And IsNumeric(txtQty.Text) Then
                            txtQty.Text = Convert.ToDouble(txtQty.Text) * dblOConv / dblNConv
                        End If

                        ' When prices have their own unit (AllowPriceUom 'Y') the price is left
                        ' for cboUoM2 to convert.
                        If gcRWS.AllowPriceUom <> "Y" Then
                            ' Price is linked to physical quantity UoM
                            If txtPrice.Text <> "" And IsNumeric(txtPrice.Text) Then
                                txtPrice.Text = Convert.ToDouble(txtPrice.Text) / dblOConv * dblNConv
                            End If
                        End If

                        ' Make new UoM the old, current one
                        mstrOldUoM(1) = cboUoM1.SelectedValue
                    End If
                End If
            End If
        End If

    End Sub

    '==============================================================================================
    Private Sub cboUoM2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboUoM2.SelectedIndexChanged
        '==========================================================================================================

        If gcRWS.PreventUomEvents = "Y" Then
            ' Prevent code being executed when flag set
            Exit Sub
        End If

        ' Price UoM changed, so change the price to that being
        ' dispalyed in the UoM
        If cboUoM2.SelectedIndex > 0 Then
            ' Same rule as the quantity unit, but only the price changes: 5 at factor 1 becomes 5
            ' / 1 * 6 = 30 at factor 6.
            Dim dblOConv As Double, dblNConv As Double
            If txtPrice.Text <> "" Then
                If mstrOldUoM(2) <> "" Then
                    If mstrOldUoM(2) <> "<?>" Then
                        dblOConv = GetUoMConv(mstrOldUoM(2))
                        dblNConv = GetUoMConv(cboUoM2.SelectedValue)

                        ' Price is linked to price quantity UoM
                        If txtPrice.Text <> "" And IsNumeric(txtPrice.Text) Then
                            txtPrice.Text = Convert.ToDouble(txtPrice.Text) / dblOConv * dblNConv
                        End If

                        ' Make new UoM the old, current one
                        mstrOldUoM(2) = cboUoM2.SelectedValue
                    End If
                End If
            End If
        End If

    End Sub

    '==============================================================================================
    Private Sub btnAddItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddItem.Click
        '==============================================================================================================
        ' Add a new item to the BOTTOM of active sheet

        AddItemToExcel(False)

    End Sub

    '==============================================================================================
    Private Sub btnEditItem_Click(sender As Object, e As EventArgs) Handles btnEditItem.Click
        '===========================================================

        EditItemInExcel()

    End Sub

    '==============================================================================================
    Private Sub btnDeleteItem_Click(sender As Object, e As EventArgs) Handles btnDeleteItem.Click
        '========================================================================================

        DeleteItemFromExcel()

    End Sub

    '==============================================================================================
    Private Sub cmdAddItem2_Click(sender As Object, e As EventArgs) Handles cmdAddItem2.Click
        '==================================================================================================================================

        AddItemToExcel(False)

    End Sub

    '==============================================================================================
    Private Sub cmdDeleteItem2_Click(sender As Object, e As EventArgs) Handles cmdDeleteItem2.Click
        '==============================================================================================================================

        DeleteItemFromExcel()

    End Sub

    '==============================================================================================
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        '==========================================================================================================
        ' Search for an item

        Dim strBuff As String
        ' The reference returned by the search form is selected through column 1 of cboItems, and
        ' its SelectedIndexChanged handler then loads the item.
        strBuff = clsCommonForms.ShowSelectItemForm(gdl, mstrMyRegistryKey, gdl.TaltavelLicence, True, False, "", "", "", False, False, False, Nothing, "")
        ssControls.SetComboValueFromColumn(cboItems, 1, strBuff, False)

    End Sub

#End Region

#Region " Form Functions "

    '==============================================================================================
    Private Function CanUseQuickStart() As Boolean
        '=========================================
        ' Return true if required values have been entered
        ' for a fully automated data entry run-through

        Dim blnAns As Boolean = False

        ' Quick start needs a plain requisition and every value it would otherwise ask for saved
        ' in the registry: ledger, the template for the chosen priced or unpriced type, and
        ' department; any empty entry returns False.
        If chkTask.Checked Then Return blnAns
        If rbTransfer.Checked Then Return blnAns
        If ssRegistryServices.ssReadKeyInHKCU(mstrMyRegistryKey, "Ledger", "", False) = "" Then Return blnAns
        If rbPriced.Checked Then
            If ssRegistryServices.ssReadKeyInHKCU(mstrMyRegistryKey, "Priced Template", "", False) = "" Then Return blnAns
        Else
            If ssRegistryServices.ssReadKeyInHKCU(mstrMyRegistryKey, "UnPriced Template", "", False) = "" Then Return blnAns
        End If
        If ssRegistryServices.ssReadKeyInHKCU(mstrMyRegistryKey, "Department", "", False) = "" Then Return blnAns

        ' All OK
        blnAns = True
        Return blnAns

    End Function

    '==============================================================================================
    Private Function CanGoStraightToItems() As Boolean
        '=============================================
        ' Return true if wizard can go straight to 'items' page
        ' which is not possible if the user wants to enter tasks or it is a transfer

        If chkTask.Checked Then Return False
        ' Tasks and transfers each have their own page in the step sequence, so the wizard cannot
        ' jump straight to items for them.
        If rbTransfer.Checked Then Return False

        Return True

    End Function

    '==============================================================================================
    Private Sub SetVisibility()
        '===================

        ' Show group boxes according to current stage ...
        gbWizInfo.Visible = False
        ' Every box is hidden first, so no more than the current step's boxes are shown; the info
        ' step is the one that shows two, info and type.
        gbWizType.Visible = False
        gbWizEssentials.Visible = False
        gbWizComments.Visible = False
        gbWizSupplier.Visible = False
        gbWizItems.Visible = False
        gbWizTransfer.Visible = False
        gbWizComplete.Visible = False
        gbWizTransfer.Visible = False
        gbWizTasks.Visible = False

        lblNext1.Visible = False

        ' Supplier, items and complete boxes are moved off to the right while hidden and set to
        ' Left 12 when their step is shown.
        gbWizSupplier.Left = 600
        gbWizItems.Left = 600
        gbWizComplete.Left = 1178
        ' All three buttons start disabled and are enabled below only for the steps that allow
        ' them.
        DisableBackButton()
        DisableNextButton()
        DisableFinishButton()

        Select Case gintWizStep
            Case mgcInfo
                gbWizInfo.Visible = True
                gbWizType.Visible = True
                lblNext1.Visible = True
            Case mgcEssentials
                gbWizEssentials.Visible = True
            Case mgcComments
                gbWizComments.Visible = True
            Case mgcSupplier
                gbWizSupplier.Visible = True
                gbWizSupplier.Left = 12
            Case mgcItems
                gbWizItems.Visible = True
                gbWizItems.Left = 12
            Case mgcComplete, mgcTransferComplete
                gbWizComplete.Visible = True
                gbWizComplete.Left = 12
            Case mgcTransfer
                gbWizTransfer.Visible = True
                gbWizTransfer.Left = 12
            Case mgcTask
                gbWizTasks.Visible = True
                gbWizTasks.Left = 12
            Case Else

        End Select

        ' The same numeric order gives Back to every step after essentials, so info and essentials
        ' never have it.
        If gintWizStep > mgcEssentials Then
            EnableBackButton()
        End If

        ' Transfers finish at mgcTransferComplete, all other types at mgcComplete. Next and Finish
        ' rely on the step constants being ordered numerically; the task page, numbered last, has Next.
        If rbTransfer.Checked Then
            If gintWizStep < mgcTransferComplete Then EnableNextButton()
            If gintWizStep = mgcTransferComplete Then EnableFinishButton()
        Else
            If gintWizStep < mgcComplete Or gintWizStep = mgcTask Then EnableNextButton()
            If gintWizStep = mgcComplete Then EnableFinishButton()
        End If

    End Sub

    '==============================================================================================
    Private Sub EnableControls()
        '========================

        If chkTask.Checked Then
            ' A task forces the unpriced type and locks priced and transfer; without a task both
            ' are enabled again and the current choice is kept.
            rbUnpriced.Checked = True
            rbPriced.Enabled = False
            rbTransfer.Enabled = False
        Else
            rbPriced.Enabled = True
            rbTransfer.Enabled = True
        End If
        lblTask.Visible = chkTask.Checked
        lblTransfer.Visible = rbTransfer.Checked

        ' Quick start?
        ' Only enable if all requisite values are present in registry
        ' (or in-sheet 'system' settings)
        If mstrFormMode = "Edit" Then
            ' In Edit mode both shortcuts are cleared and locked. Otherwise each is enabled only
            ' when its condition holds, and then starts from its saved registry setting, default
            ' False.
            chkQuickStart.Checked = False
            chkQuickStart.Enabled = False
            chkStraightToItems.Checked = False
            chkStraightToItems.Enabled = False
        Else
            If CanUseQuickStart() Then
                chkQuickStart.Enabled = True
                chkQuickStart.Checked = CBool(ssRegistryServices.ssReadKeyInHKCU(mstrMyRegistryKey, "Quick Start", "False", False))
            Else
                chkQuickStart.Checked = False
                chkQuickStart.Enabled = False
            End If
            If CanGoStraightToItems() Then
                chkStraightToItems.Enabled = True
                chkStraightToItems.Checked = CBool(ssRegistryServices.ssReadKeyInHKCU(mstrMyRegistryKey, "Straight To Items", "False", False))
            Else
                chkStraightToItems.Checked = False
                chkStraightToItems.Enabled = False
            End If
        End If

    End Sub

    '==============================================================================================
    Private Sub SetStockLocations()
        '==========================

        If rbTransfer.Checked Then
            ' Only transfers with a real template (index above 0) set locations, once the main
            ' location combo is filled: the Info step picks a remembered template before filling it.
            If cboTemplates.SelectedIndex <= 0 OrElse cboMainLoc.Items.Count = 0 Then Exit Sub
            ' The main location starts at the placeholder, then takes the template's from-location
            ' if it has one, else the remembered 'Main Location'. A real selection raises
            ' cboMainLoc_SelectedIndexChanged, which fills both sub-location combos.
            cboMainLoc.SelectedIndex = 0

            ' Set values from template, if possible
            If mcPT.TransfFromLoc <> "" Then
                ssControls.SetComboValueFromColumn(cboMainLoc, 1, mcPT.TransfFromLoc, False)
            Else
                ssControls.SetComboValueFromColumn(cboMainLoc, 1, ssRegistryServices.ssReadKeyInHKCU(mstrMyRegistryKey, "Main Location", "XXXX", False), False)
            End If
        End If

    End Sub

    '==============================================================================================
    Private Sub SetMicroHelp()
        ' MicroHelp on document window ...
        '=================================
        With Globals.ThisAddIn.Application
            ' Only these main steps have their own hint; transfer, task and transfer-complete
            ' steps, and any other value, show 'Ready'.
            Select Case gintWizStep
                Case mgcInfo
                    .StatusBar = "Enter your logon details and select requisition type, then click <Next>"
                Case mgcEssentials
                    .StatusBar = "Select a ledger, template/prototype and department, then click <Next>"
                Case mgcComments
                    .StatusBar = "Enter references and comments, then click <Next>"
                Case mgcSupplier
                    .StatusBar = "Select a supplier and enter dates, then click <Next>"
                Case mgcItems
                    .StatusBar = "Select item(s) to go on this requisition, then click <Next>"
                Case mgcComplete
                    .StatusBar = "Click <Finish> to complete this wizard"
                Case Else
                    .StatusBar = "Ready"
            End Select
        End With

    End Sub

#End Region

End Class
