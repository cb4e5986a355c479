Imports System.Reflection
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>
''' Drives the requisition wizard for tests: the reference data of a priced requisition, the add-in
''' started and logged on as ANNE (requisitioner, group STAFF, company C1), and the wizard opened
''' with ShowWizardForm from a DialogAnswerer whose first answer runs a script on the open wizard.
''' The script sets controls and presses buttons by name; the answers after it are for the modal
''' dialogs the script's presses open, in turn.
''' </summary>
Public Module WizardDriver

    ''' <summary>Suppliers, ledger P1, priced template 10 (STAFF), department KIT, addresses D1 / I1,
    ''' periods a year ahead, units EA / BOX (12 EA), items FLOUR (box, 18.00, nominal 4000 without
    ''' ledger) and EGGS (each, 0.25, nominal 4100 on ledger P1, account ZEN001), settings for C1.</summary>
    Public Sub InsertReferenceData()
        ClearTables()
        EnsureLogin("REQUISITIONER", "req-pw")
        For Each strSQL As String In {
            "INSERT INTO DSDBA.SYSTEM_SETTINGS (COMPANY, CURRENCY, PROACTIS_VERSION, DREAM_VERSION) VALUES ('C1', '£', 2101, 0)",
            "INSERT INTO DSDBA.USERGROUPS (USERGROUP, DESCRIPTION) VALUES ('STAFF', 'Staff')",
            "INSERT INTO DSDBA.PRW_USERS (USERNAME, USERGROUP, FULL_NAME, LOGGED_ON_AT) VALUES ('ANNE', 'STAFF', 'Anne Smith', 'NONE')",
            "INSERT INTO DSDBA.PRW_SETTINGS (COMPANY, LEDGER, TEMPLATE_NO_P, REF_FOR_REQUISITIONER) VALUES ('C1', 'P1', 10, '1')",
            "INSERT INTO SQSDBA.M_ACCOUNT (LEDGER, ACCOUNT, TITLE, INPUTALLOWED) VALUES ('P1', 'ZEN001', 'Zenith Foods', 'Y'), ('P1', 'ACM001', 'Acme Supplies', 'Y'), ('P1', 'OLD001', 'Old Supplier', 'N')",
            "INSERT INTO DSDBA.ACCOUNTS (LEDGER, ACCOUNT, TITLE, STATUS) VALUES ('P1', 'ZEN001', 'Zenith Foods', 'A'), ('P1', 'ACM001', 'Acme Supplies', 'A')",
            "INSERT INTO DSDBA.LEDGERS (COMPANY, LEDGER, LEDGER_TYPE, TITLE) VALUES ('C1', 'P1', 'P', 'Purchase Ledger')",
            "INSERT INTO DSDBA.PROTOTYPES (PROTOTYPE_NO, DESCRIPTION, DOCUMENT_LABEL, MODULE, DOCUMENT_TYPE, TEMPLATE_PROTOTYPE, PRICED) VALUES (10, 'Kitchen Priced', 'KREQ', 'PU', 'RQ', 'T', 'Y')",
            "INSERT INTO DSDBA.USER_PROTOTYPES (USERGROUP, PROTOTYPE_NO, EDIT_GENERIC_ONLY) VALUES ('STAFF', 10, 'N')",
            "INSERT INTO DSDBA.DEPARTMENTS (COMPANY, DEPARTMENT, DESCRIPTION) VALUES ('C1', 'KIT', 'Kitchen'), ('C1', 'BAR', 'Bar')",
            "INSERT INTO DSDBA.ADDRESSES (COMPANY, ADDRESS_ID, ADDRESS_TYPE, ADDRESS_NAME) VALUES ('C1', 'D1', 'D', 'Kitchen Door'), ('C1', 'I1', 'I', 'Head Office')",
            "INSERT INTO DSDBA.PERIODS (COMPANY, PERIOD_NO, PERIOD_END) VALUES ('C1', 1, '" & Format(Date.Today.AddYears(1), "yyyy-MM-dd") & "')",
            "INSERT INTO DSDBA.UNITS_OF_MEASURE (UOM_CODE, SYMBOL, DESCRIPTION, GROUP_CODE, CONV_FACTOR) VALUES ('EA', 'ea', 'Each', 'QTY', 1), ('BOX', 'bx', 'Box of 12', 'QTY', 12)",
            "INSERT INTO DSDBA.ITEMS (COMPANY, ITEM_ID, STATUS, STOCK_ITEM, GENERIC_ITEM, PURCH_UOM, SKU_UNITS) VALUES ('C1', 'FLOUR', 'A', 'N', 'N', 'BOX', 'EA'), ('C1', 'EGGS', 'A', 'N', 'N', 'EA', 'EA')",
            "INSERT INTO DSDBA.MODULE_ITEMS (COMPANY, ITEM_ID, MODULE, DESCRIPTION, NOMINAL, ACCOUNT, STANDARD_PRICE) VALUES ('C1', 'FLOUR', 'PU', 'Plain flour', '4000', '', 18), ('C1', 'EGGS', 'PU', 'Free range eggs', '4100', 'ZEN001', 0.25)",
            "INSERT INTO DSDBA.ACCOUNT_ITEMS (COMPANY, ITEM_ID, LEDGER, ACCOUNT, EFFECTIVE_FROM, DESCRIPTION, PREFERENCE, PRICE) VALUES ('C1', 'EGGS', 'P1', 'ZEN001', '2020-01-01', 'Eggs (Zenith)', 1, 0.24)",
            "INSERT INTO SQSDBA.M_NOMINAL (COMPANYCODE, NOMINAL, TITLE, INPUTALLOWED, LEDGER) VALUES ('C1', '4000', 'Food', 'Y', NULL), ('C1', '4100', 'Fresh food', 'Y', 'P1'), ('C1', '4900', 'Closed', 'N', NULL)"}
            Scalar(strSQL)
        Next
    End Sub

    ''' <summary>Starts the add-in with fresh registry keys and a fresh requisition folder, and logs ANNE on through the ribbon.</summary>
    Public Function StartAndLogOn() As ThisAddIn
        Dim cAddIn As ThisAddIn = StartAddIn("ANNE", False)
        gcRWUO.MyRequisitionerName = "Anne Smith"
        gcRWUO.RequisitionOutputFolder = Path.Combine(Path.GetTempPath, "wizreqs-" & Guid.NewGuid.ToString("N")) & Path.DirectorySeparatorChar
        Using New DialogAnswerer(Function(frm As Form)
                                     frm.Controls.Find("txtPassword", True)(0).Text = "req-pw"
                                     frm.DialogResult = DialogResult.OK
                                     Return True
                                 End Function)
            If Not Globals.Ribbons.ribMain.Logon() Then Throw New InvalidOperationException("Logon failed")
        End Using
        Return cAddIn
    End Function

    ''' <summary>The active sheet of the add-in's Excel.</summary>
    Public ReadOnly Property Sheet As Excel.Worksheet
        Get
            Return CType(Globals.ThisAddIn.Application.ActiveSheet, Excel.Worksheet)
        End Get
    End Property

    ''' <summary>
    ''' Opens the wizard in the mode as the ribbon does, runs the script on it once it shows, answers
    ''' the later modal dialogs in turn (unanswered ones get Cancel), and returns the wizard's AllDone.
    ''' Messages collects the texts of the message boxes seen.
    ''' </summary>
    Public Function Run(strMode As String, script As Action(Of frmWizard), ParamArray answers() As Func(Of Form, Boolean)) As Boolean
        Return Run(strMode, "", {}, script, answers)
    End Function

    ''' <summary>
    ''' Run on a saved document: the InputBoxes the wizard's load opens (comments for Copy, a delivery date)
    ''' are typed from astrInputs in turn, while the wizard may already count as shown; the script runs once
    ''' no other dialog is open; the answers after it are for the dialogs the script opens.
    ''' </summary>
    Public Function Run(strMode As String, strDocumentNo As String, astrInputs() As String, script As Action(Of frmWizard), ParamArray answers() As Func(Of Form, Boolean)) As Boolean
        Dim qInputs As New Queue(Of String)(astrInputs)
        Dim exScript As Exception = Nothing
        Dim atStart As Func(Of Form, Boolean) =
            Function(frm As Form)
                If TypeOf frm Is frmWizard Then
                    Dim tmr As New Timer With {.Interval = 200}
                    AddHandler tmr.Tick, Sub()
                                             If qInputs.Count > 0 OrElse Application.OpenForms.Cast(Of Form).Any(Function(f) f IsNot frm AndAlso f.Modal AndAlso f.Visible) Then Exit Sub
                                             tmr.Stop()
                                             Try
                                                 script(CType(frm, frmWizard))
                                             Catch ex As Exception
                                                 exScript = ex
                                                 frm.DialogResult = DialogResult.Abort
                                             End Try
                                         End Sub
                    tmr.Start()
                    Return True
                End If
                Return qInputs.Count > 0 AndAlso Type(qInputs.Dequeue())(frm)
            End Function
        Messages.Clear()
        Using dlg As New DialogAnswerer(Enumerable.Repeat(atStart, astrInputs.Length + 1).Concat(answers).ToArray)
            Run = ShowWizardForm(strMode, strDocumentNo)
            Messages.AddRange(dlg.Messages)
        End Using
        If exScript IsNot Nothing Then Throw New Exception("Wizard script failed; messages: " & String.Join(" | ", Messages), exScript)
    End Function

    Public ReadOnly Messages As New List(Of String)

    ''' <summary>An answer that types into the dialog's text box (an InputBox) and presses OK.</summary>
    Public Function Type(strText As String) As Func(Of Form, Boolean)
        Return Function(frm As Form)
                   Dim txts = AllControls(frm).OfType(Of TextBox)().ToList
                   If txts.Count = 0 Then Return False
                   txts.ForEach(Sub(txt) txt.Text = strText)
                   frm.DialogResult = DialogResult.OK
                   Return True
               End Function
    End Function

    ''' <summary>An answer that picks the row whose first column is strCode in a search dialog and presses OK.</summary>
    Public Function Choose(strCode As String) As Func(Of Form, Boolean)
        Return Function(frm As Form)
                   If frm.Controls.Find("lvwResults", True).Length = 0 Then Return False
                   CType(frm.Controls.Find("lvwResults", True)(0), ListView).Items.Cast(Of ListViewItem).First(Function(lvi) lvi.Text = strCode).Selected = True
                   frm.DialogResult = DialogResult.OK
                   Return True
               End Function
    End Function

    Private Function AllControls(ctl As Control) As IEnumerable(Of Control)
        Return ctl.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

#Region "Controls of the open wizard"

    Public Function Ctl(Of T As Control)(frm As frmWizard, strName As String) As T
        Return CType(frm.Controls.Find(strName, True)(0), T)
    End Function

    ''' <summary>Clicks a button (btnNext, btnBack, btnFinish, btnCancel, btnAddItem ...).</summary>
    Public Sub Press(frm As frmWizard, strName As String)
        Ctl(Of Button)(frm, strName).PerformClick()
    End Sub

    Public Sub SetText(frm As frmWizard, strName As String, strText As String)
        Ctl(Of Control)(frm, strName).Text = strText
    End Sub

    Public Sub Tick(frm As frmWizard, strName As String, Optional blnChecked As Boolean = True)
        Dim ctlBox As Control = Ctl(Of Control)(frm, strName)
        If TypeOf ctlBox Is RadioButton Then CType(ctlBox, RadioButton).Checked = blnChecked Else CType(ctlBox, CheckBox).Checked = blnChecked
    End Sub

    ''' <summary>Selects the combo or list entry whose value (CODE) is objValue.</summary>
    Public Sub Pick(frm As frmWizard, strName As String, objValue As Object)
        Ctl(Of ListControl)(frm, strName).SelectedValue = objValue
    End Sub

    ''' <summary>The page shown: the visible group box named gbWiz....</summary>
    Public Function Page(frm As frmWizard) As String
        Return AllControls(frm).OfType(Of GroupBox).Where(Function(g) g.Name.StartsWith("gbWiz") AndAlso g.Visible AndAlso g.Parent Is frm).Select(Function(g) g.Name).FirstOrDefault
    End Function

#End Region

#Region "The priced path"

    ''' <summary>Step 0 to the Supplier page: priced, ledger P1, template 10, department KIT, no references.</summary>
    Public Sub ToSupplier(frm As frmWizard)
        Tick(frm, "rbPriced")
        Press(frm, "btnNext")
        Pick(frm, "cboLedgers", "P1")
        Pick(frm, "cboTemplates", 10)
        Pick(frm, "cboDepts", "KIT")
        Tick(frm, "chkShowReferences", False)
        Press(frm, "btnNext")
    End Sub

    ''' <summary>Step 0 to the Items page (generic items only unticked): ToSupplier, then supplier ZEN001 found by code, addresses D1 / I1, delivery tomorrow.</summary>
    Public Sub ToItems(frm As frmWizard)
        ToSupplier(frm)
        Tick(frm, "rbFindCode")
        SetText(frm, "txtFindAC", "ZEN001")
        Pick(frm, "cboDelAdd", "D1")
        Pick(frm, "cboInvAdd", "I1")
        Ctl(Of DateTimePicker)(frm, "dtpDocDelDate").Value = Date.Today.AddDays(1)
        Press(frm, "btnNext")
        Tick(frm, "chkGenOnly", False)
    End Sub

    ''' <summary>Selects the item, sets quantity (and price when given) and presses Add.</summary>
    Public Sub AddItem(frm As frmWizard, strItem As String, strQty As String, Optional strPrice As String = Nothing)
        Pick(frm, "cboItems", strItem)
        SetText(frm, "txtQty", strQty)
        If strPrice IsNot Nothing Then SetText(frm, "txtPrice", strPrice)
        Press(frm, "btnAddItem")
    End Sub

#End Region

End Module
