' Edits the purchasing settings record held by clsPRWSettings, and remembers this dialog's window
' placement under the current user's registry key. On load, the combos are filled first and the
' stored values are then copied into the controls. mblnLoading is set during this, so the ledger
' handler does not rebind the default-account list. Closing with OK runs ValidateSettings and then
' SaveSettings, and cancels the close if either returns False, so the dialog stays open for
' correction. A successful save reloads the session's global settings object and hands this form's
' supplier table to the session.
Imports FenbeNix.Common
Imports FenbeNix.Net
Imports FenbeNix.Net.ssRegistryServices

Partial Public Class frmMaintainSettings

    ''' <summary>
    ''' Registry path built in Me_Load and reused by Me_FormClosing, so it must be set before the
    ''' closing handler writes to it.
    ''' </summary>
    Private mstrMyRegistryKey As String
    ''' <summary>
    ''' True only while Me_Load fills and loads the controls; cboLedger_SelectedIndexChanged does
    ''' nothing while it is set.
    ''' </summary>
    Private mblnLoading As Boolean

    ''' <summary>
    ''' Rows bound to cboDefaultAccount. It starts as a copy of the session supplier table, is
    ''' replaced whenever another ledger is picked, and is handed to the session after a successful
    ''' save.
    ''' </summary>
    Private mdtSuppliers As DataTable

    ''' <summary>
    ''' Set once in Me_Load; it gates the budget group's visibility and whether the budget combos
    ''' are filled, loaded, validated and saved.
    ''' </summary>
    Private mblnDream As Boolean

    ''' <summary>
    ''' Settings record created in LoadSettings; ValidateSettings and SaveSettings write into it, so
    ''' LoadSettings must run before either of them.
    ''' </summary>
    Private mcRWS As clsPRWSettings

#Region "Form events"

    ''' <summary>
    ''' Placement is restored first, then the Dream flag is set, because PopulateCombos and
    ''' LoadSettings read mblnDream.
    ''' </summary>
    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'Remember form size and position, max/min setting
        'Get registry settings
        Me.mstrMyRegistryKey = clsFenbeNixCommonGlobals.gstrSystemKeys(2) & "\Settings"
        ' Ensures the key exists before the reads below and the writes on close.
        ssCreateKeyInHKCU(Me.mstrMyRegistryKey)

        'Get the window state - maximised or not
        If ssReadKeyInHKCU(Me.mstrMyRegistryKey, "Max", Convert.ToString(False), False) = "True" Then
            ' When maximised, the stored Top, Left, Height and Width are not read at all.
            Me.WindowState = FormWindowState.Maximized
        Else
            'Set form position and size based on values stored in registry

            'First position of form
            Me.Top = CInt(Convert.ToSingle(ssReadKeyInHKCU(Me.mstrMyRegistryKey, "Top", "0", False)))
            ' Values are parsed as Single and then rounded by CInt, so a stored "12.6" gives 13; a
            ' missing Top or Left defaults to 0.
            Me.Left = CInt(Convert.ToSingle(ssReadKeyInHKCU(Me.mstrMyRegistryKey, "Left", "0", False)))

            'Then size (default on first use is for form to be created the size it is
            Me.Height = CInt(Convert.ToSingle(ssReadKeyInHKCU(Me.mstrMyRegistryKey, "Height", Convert.ToString(Me.Size.Height), False)))
            ' A missing Height or Width defaults to the form's current size, so on first use the
            ' form keeps its designed size.
            Me.Width = CInt(Convert.ToSingle(ssReadKeyInHKCU(Me.mstrMyRegistryKey, "Width", Convert.ToString(Me.Size.Width), False)))

            'Ensure form is not minimised (we never want this to start out hidden)
            Me.WindowState = FormWindowState.Normal
        End If

        'Determine if Dream system or not
        mblnDream = False
        ' Dream mode needs a positive DreamVersion and DreamIsPSF to be False; otherwise the flag
        ' stays False.
        If clsGlobals.gdl.DreamVersion > 0 Then
            mblnDream = Not clsFenbeNixCommonGlobals.gcSS.DreamIsPSF
        End If

        gbBudgets.Visible = mblnDream


        Me.mblnLoading = True

        ' Copy gives the form its own table, so rebinding or replacing it here leaves
        ' clsGlobals.gdtSuppliers unchanged until SaveSettings assigns it.
        Me.mdtSuppliers = clsGlobals.gdtSuppliers.Copy()
        ' The combos must be filled before LoadSettings can select stored values in them.
        Me.PopulateCombos()
        Me.LoadSettings()

        Me.mblnLoading = False

    End Sub

    ''' <summary>
    ''' Placement is written before the OK check, so it is stored even when validation or saving
    ''' then cancels the close.
    ''' </summary>
    Private Sub Me_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        'Remember form size and position, max/min setting
        'First record if max/min
        ssWriteKeyInHKCU(Me.mstrMyRegistryKey, "Max", Convert.ToString(Me.WindowState = FormWindowState.Maximized))

        'In case max/min, put form into normal state as we need to store the normal position
        'Therefore avoid storing max or min info
        If Me.WindowState = FormWindowState.Normal Then

            ' Bounds are written only for a Normal window; a maximised or minimised close keeps
            ' the bounds last stored from a normal close.
            ssWriteKeyInHKCU(Me.mstrMyRegistryKey, "Top", Convert.ToString(Me.Top))
            ssWriteKeyInHKCU(Me.mstrMyRegistryKey, "Left", Convert.ToString(Me.Left))

            ssWriteKeyInHKCU(Me.mstrMyRegistryKey, "Height", Convert.ToString(Me.Height))
            ssWriteKeyInHKCU(Me.mstrMyRegistryKey, "Width", Convert.ToString(Me.Width))

        End If

        ' Any other DialogResult closes the form without validating or saving.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            If Me.ValidateSettings() = False Then
                ' Cancelling keeps the dialog open; the failing check has already shown its
                ' message.
                e.Cancel = True
                Exit Sub
            Else
                If Me.SaveSettings() = False Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        Else
            'Don't need to bother with validation unless OK selected
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the default-account list for the chosen ledger.
    ''' </summary>
    Private Sub cboLedger_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLedger.SelectedIndexChanged

        If mblnLoading Then Exit Sub

        ' Unbinds first, so a missing ledger choice leaves the account combo empty instead of
        ' showing the previous ledger's accounts.
        cboDefaultAccount.DataSource = Nothing

        ' Index 0 or no selection counts as no ledger; mdtSuppliers then keeps its previous rows,
        ' unbound.
        If cboLedger.SelectedIndex <= 0 Then Exit Sub

        ' The new table replaces mdtSuppliers, which SaveSettings later hands to the session.
        mdtSuppliers = modMain.GetSupplierDatatable(clsGlobals.gcRWUO.ShowACinAccountCombos, CStr(cboLedger.SelectedValue))

        cboDefaultAccount.DataSource = mdtSuppliers
        cboDefaultAccount.ValueMember = "CODE"
        cboDefaultAccount.DisplayMember = "DESCRIPTION"

    End Sub

#End Region

#Region "Load/save functions"

    Private Sub PopulateCombos()

        ' The P and P2 combos are filled with the same arguments; the U combo differs only in the
        ' thirteenth argument.
        clsTaltavelPopulate.PopulateUserPrototypesCombo(clsGlobals.gdl, cboTemplateNoP, "PU", "RQ", "T", False, Nothing, "", "", "", False, True, True, False)
        clsTaltavelPopulate.PopulateUserPrototypesCombo(clsGlobals.gdl, cboTemplateNoU, "PU", "RQ", "T", False, Nothing, "", "", "", False, True, False, False)
        clsTaltavelPopulate.PopulateUserPrototypesCombo(clsGlobals.gdl, cboTemplateNoP2, "PU", "RQ", "T", False, Nothing, "", "", "", False, True, True, False)


        FenbeNix.Common.clsTaltavelPopulate.PopulateItemCombo(clsGlobals.gdl, cboDefaultItem, "PU", False, "", False, False)

        ' Each reference combo gets the numbers 1 to 6 as items; LoadSettings selects by text and
        ' SaveSettings stores the chosen text.
        For n As Short = 1 To 6
            cboRefForRequisitioner.Items.Add(n)
            cboRefForDelyClass.Items.Add(n)
            cboRefForUserRef.Items.Add(n)

        Next

        clsTaltavelPopulate.PopulateLedgerCombo(clsGlobals.gdl, cboLedger, FenbeNix.Common.sseLedgerComboFillMethod.ssLedgerFillChooseLedger, True, False, "P", "", False, Nothing, Nothing, False, "", False)

        ' Bound to the copied session table rather than a ledger-specific one, because the ledger
        ' handler is suppressed during load.
        cboDefaultAccount.DataSource = mdtSuppliers
        cboDefaultAccount.ValueMember = "CODE"
        cboDefaultAccount.DisplayMember = "DESCRIPTION"

        'Populate Budget trans type combo
        If mblnDream Then
            ' Filled only in Dream mode; otherwise these combos stay empty and are never validated
            ' or saved.
            clsDreamPopulate.PopulateBudgetCombo(clsGlobals.gdl, cboBudgetTrantype, True)

            clsDreamPopulate.PopulateNonBudgetTranTypeCombo(clsGlobals.gdl, cboFinanceTrantype, True)
        End If


    End Sub

    Private Sub LoadSettings()

        ' A fresh object is created on each load; it stays in mcRWS even if Retrieve fails, so a
        ' later save still goes through it.
        mcRWS = New clsPRWSettings

        mcRWS.DatabaseLogon = clsGlobals.gdl
        ' On False, the controls keep whatever PopulateCombos left in them and a message shows the
        ' record's error.
        If mcRWS.Retrieve Then

            ssControls.SetComboValueFromColumn(cboTemplateNoP, 0, CStr(mcRWS.TemplateNoP), False)
            ssControls.SetComboValueFromColumn(cboTemplateNoU, 0, CStr(mcRWS.TemplateNoU), False)
            ssControls.SetComboValueFromColumn(cboTemplateNoP2, 0, CStr(mcRWS.TemplateNoP2), False)

            ' Any value other than "P" or "S", including empty, shows as the third option.
            Select Case mcRWS.ItemIncludes
                Case "P"
                    rbItemsP.Checked = True
                Case "S"
                    rbItemsS.Checked = True
                Case Else
                    rbItemsB.Checked = True
            End Select

            ssControls.SetComboValueFromColumn(cboDefaultItem, 1, mcRWS.DefaultItem, False)

            ' Only an exact "Y" ticks a box; SaveSettings writes back "Y" or an empty string.
            chkUseTransfers.Checked = (mcRWS.UseTransfers = "Y")

            chkUseTasks.Checked = (mcRWS.UseTasks = "Y")

            txtDefLeadTime.Text = CStr(CInt(mcRWS.DefLeadTime))

            ssControls.SetComboText(cboRefForRequisitioner, mcRWS.RefForRequisitioner, False, False, False, False, "")
            ssControls.SetComboText(cboRefForDelyClass, mcRWS.RefForDelyClass, False, False, False, False, "")
            ssControls.SetComboText(cboRefForUserRef, mcRWS.RefForUserRef, False, False, False, False, "")

            txtPurchEmail.Text = mcRWS.PurchEmail

            chkCatalogueNoMandatory.Checked = (mcRWS.CatalogueNoMandatory = "Y")
            chkUseItemOptions.Checked = (mcRWS.UseItemOptions = "Y")
            chkAllowAdvancedSearch.Checked = (mcRWS.AllowAdvancedSearch = "Y")
            chkAllowPriceUom.Checked = (mcRWS.AllowPriceUom = "Y")
            chkPreventUomEvents.Checked = (mcRWS.PreventUomEvents = "Y")

            'Other financial
            ssControls.SetComboValueFromColumn(cboLedger, 1, mcRWS.Ledger, False)
            ' Because mblnLoading is set, choosing the ledger above did not rebind this combo, so
            ' the stored account is looked up in the copied session supplier table.
            ssControls.SetComboValueFromColumn(cboDefaultAccount, 1, mcRWS.DefaultAccount, False)

            ' Shown with two decimals, so 12.5 appears as "12.50".
            txtFdLimit.Text = Format(mcRWS.FdLimit, "0.00")
            txtDeptFilter.Text = mcRWS.DeptFilter

            'Budgets
            If mblnDream Then
                ' Budget values are loaded only in Dream mode.
                chkUseBudget.Checked = (mcRWS.UseBudget = "Y")
                ssControls.SetComboValueFromColumn(cboBudgetTrantype, 1, mcRWS.BudgetTrantype, False)
                ssControls.SetComboValueFromColumn(cboFinanceTrantype, 1, mcRWS.FinanceTrantype, False)

            End If


        Else
            ' The form still opens after this message.
            MessageBox.Show("Error loading settings:" & vbCrLf & mcRWS.ErrorMessage, clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

    End Sub

    ''' <summary>
    ''' Returns False at the first failing check after showing one message for it; returns True only
    ''' when every check passes.
    ''' </summary>
    Private Function ValidateSettings() As Boolean

        Dim strItemsInclude As String = ""

        'just about all of them are standard mandatories - ensure a decent selection here or
        'you'll always have it diving into setup before you can use the purchase entry process
        If cboTemplateNoP.SelectedIndex <= 0 Then
            MessageBox.Show("You must select a priced template!", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        ' The second priced template, cboTemplateNoP2, is optional and not checked.
        If cboTemplateNoU.SelectedIndex <= 0 Then
            MessageBox.Show("You must select an unpriced template!", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        ' The radio buttons are exclusive, so at most one assignment applies; if none is checked
        ' the value stays "".
        If rbItemsP.Checked Then strItemsInclude = "P"
        If rbItemsS.Checked Then strItemsInclude = "S"
        If rbItemsB.Checked Then strItemsInclude = "B"

        ' Written to mcRWS before the empty check, so the record changes even when validation then
        ' fails.
        mcRWS.ItemIncludes = strItemsInclude

        If strItemsInclude = "" Then
            MessageBox.Show("You must select one of the three item retrieval options!", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        ' Each numeric check shows its own message; their flag arguments differ only in the last
        ' one.
        If ssControls.CheckValidNumberInTextBox(txtDefLeadTime, lblDefLeadTime.Text, clsGlobals.gdl.AppAndVersion(2), False, False, True) = False Then Return False
        If ssControls.CheckValidNumberInTextBox(txtFdLimit, lblFdLimit.Text, clsGlobals.gdl.AppAndVersion(2), False, False, False) = False Then Return False

        ' Any of the six items passes; cboRefForDelyClass is not required.
        If cboRefForRequisitioner.SelectedIndex < 0 Then
            MessageBox.Show("You must select a 'Reference for Requisitioner'!", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        If cboRefForUserRef.SelectedIndex < 0 Then
            MessageBox.Show("You must select a 'Reference for User Ref'!", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        ' An empty email is allowed; only a non-empty one is matched, ignoring case.
        If txtPurchEmail.Text <> "" Then
            'First check if valid email address
            Dim oRegEx As New System.Text.RegularExpressions.Regex(ssRegex.ssEmailOne(False), System.Text.RegularExpressions.RegexOptions.IgnoreCase)

            If Not oRegEx.IsMatch(txtPurchEmail.Text) Then
                MessageBox.Show("The email address entered is invalid.", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Selects the text and focuses the box so the user can retype it.
                ssControls.SelectTextBoxContents(txtPurchEmail, "")
                txtPurchEmail.Focus()
                Return False

            End If
        End If


        ' Index 0 counts as no ledger, the same rule as in the ledger handler.
        If cboLedger.SelectedIndex <= 0 Then
            MessageBox.Show("You must select a ledger!", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        If mblnDream Then
            ' The budget transaction type is required only when budgets are used; the financial
            ' type is required in every Dream case.
            If chkUseBudget.Checked Then
                If cboBudgetTrantype.SelectedIndex <= 0 Then
                    MessageBox.Show("You must select a budget transaction type!", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If
            End If

            If cboFinanceTrantype.SelectedIndex <= 0 Then
                MessageBox.Show("You must select a financial transaction type!", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
        End If


        Return True

    End Function

    ''' <summary>
    ''' Copies the control values into mcRWS, saves it, then reloads the session's global settings;
    ''' it relies on ValidateSettings having passed first.
    ''' </summary>
    Private Function SaveSettings() As Boolean

        Dim strItemsInclude As String = ""

        ' Stays False unless both Save and the reload succeed.
        SaveSettings = False

        ' ValidateSettings guaranteed an index above 0 for these two combos.
        mcRWS.TemplateNoP = CInt(cboTemplateNoP.SelectedValue)
        mcRWS.TemplateNoU = CInt(cboTemplateNoU.SelectedValue)
        ' Index 0 or no selection stores 0, meaning no second template.
        If cboTemplateNoP2.SelectedIndex > 0 Then
            mcRWS.TemplateNoP2 = CInt(cboTemplateNoP2.SelectedValue)
        Else
            mcRWS.TemplateNoP2 = 0
        End If

        If rbItemsP.Checked Then strItemsInclude = "P"
        If rbItemsS.Checked Then strItemsInclude = "S"
        If rbItemsB.Checked Then strItemsInclude = "B"

        mcRWS.ItemIncludes = strItemsInclude

        ' Index 0 is treated as no default item and stored as "".
        If cboDefaultItem.SelectedIndex > 0 Then
            mcRWS.DefaultItem = CStr(cboDefaultItem.SelectedValue)
        Else
            mcRWS.DefaultItem = ""
        End If


        ' Flags are stored as "Y" or empty, matching the "Y" tests in LoadSettings.
        mcRWS.UseTransfers = CStr(IIf(chkUseTransfers.Checked = True, "Y", ""))
        mcRWS.UseTasks = CStr(IIf(chkUseTasks.Checked = True, "Y", ""))

        ' CShort parses the text that ValidateSettings accepted.
        mcRWS.DefLeadTime = CShort(txtDefLeadTime.Text)

        ' cboRefForDelyClass may have no selection and then stores ""; the other two always have a
        ' selection after validation.
        If cboRefForRequisitioner.SelectedIndex >= 0 Then
            mcRWS.RefForRequisitioner = cboRefForRequisitioner.Text
        Else
            mcRWS.RefForRequisitioner = ""
        End If

        If cboRefForDelyClass.SelectedIndex >= 0 Then
            mcRWS.RefForDelyClass = cboRefForDelyClass.Text
        Else
            mcRWS.RefForDelyClass = ""
        End If

        If cboRefForUserRef.SelectedIndex >= 0 Then
            mcRWS.RefForUserRef = cboRefForUserRef.Text
        Else
            mcRWS.RefForUserRef = ""
        End If

        mcRWS.PurchEmail = txtPurchEmail.Text

        mcRWS.CatalogueNoMandatory = CStr(IIf(chkCatalogueNoMandatory.Checked = True, "Y", ""))
        mcRWS.UseItemOptions = CStr(IIf(chkUseItemOptions.Checked = True, "Y", ""))
        mcRWS.AllowAdvancedSearch = CStr(IIf(chkAllowAdvancedSearch.Checked = True, "Y", ""))
        mcRWS.AllowPriceUom = CStr(IIf(chkAllowPriceUom.Checked = True, "Y", ""))
        mcRWS.PreventUomEvents = CStr(IIf(chkPreventUomEvents.Checked = True, "Y", ""))


        'Other financial
        mcRWS.Ledger = CStr(cboLedger.SelectedValue)

        ' Index 0 or no selection stores no default account.
        If cboDefaultAccount.SelectedIndex > 0 Then
            mcRWS.DefaultAccount = CStr(cboDefaultAccount.SelectedValue)
        Else
            mcRWS.DefaultAccount = ""
        End If

        ' ValidateSettings has checked the amount, so "1234.60" is saved and shown as it is.
        mcRWS.FdLimit = CDec(txtFdLimit.Text)
        mcRWS.DeptFilter = txtDeptFilter.Text

        'Budgets
        If mblnDream Then
            ' Unlike the other flags, UseBudget stores "N" rather than empty when unticked;
            ' LoadSettings ticks the box only on "Y".
            mcRWS.UseBudget = CStr(IIf(chkUseBudget.Checked = True, "Y", "N"))

            ' The budget type is saved from whatever the combo shows, even when budgets are
            ' unticked.
            mcRWS.BudgetTrantype = CStr(cboBudgetTrantype.SelectedValue)
            mcRWS.FinanceTrantype = CStr(cboFinanceTrantype.SelectedValue)


        End If

        ' Session globals are refreshed only after a successful save; if the reload fails, the
        ' record is already saved but the dialog stays open.
        If mcRWS.Save() Then
            If clsGlobals.gcRWS.Retrieve Then
                ' The session's supplier list follows the saved ledger, so the saved default account
                ' is found in it when the dialog is next opened.
                clsGlobals.gdtSuppliers = mdtSuppliers
                ' The only place where the function returns True.
                SaveSettings = True
            Else
                MessageBox.Show("Error reloading settings:" & vbCrLf & clsGlobals.gcRWS.ErrorMessage, clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Else
            MessageBox.Show("Error saving settings:" & vbCrLf & mcRWS.ErrorMessage, clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If


    End Function

#End Region


End Class
