''' <summary>Maintain Wizard Settings (frmMaintainSettings): the company's DSDBA.PRW_SETTINGS row.</summary>
<TestFixture>
Public Class MaintainSettingsTests

    Private mfrm As frmMaintainSettings

    <SetUp>
    Public Sub FreshDatabase()
        ClearTables()
        EnsureLogin("REQUISITIONER", "req-pw")
        Scalar("INSERT INTO DSDBA.SYSTEM_SETTINGS (COMPANY, CURRENCY, PROACTIS_VERSION, DREAM_VERSION) VALUES ('C1', '£', 2101, 0)")
        Scalar("INSERT INTO DSDBA.USERGROUPS (USERGROUP, DESCRIPTION) VALUES ('DSDBA', 'Administrators')")
        Scalar("INSERT INTO DSDBA.PRW_USERS (USERNAME, USERGROUP, FULL_NAME, LOGGED_ON_AT) VALUES ('ADMIN', 'DSDBA', 'Ann Admin', 'NONE')")
        Scalar("INSERT INTO DSDBA.PROTOTYPES (PROTOTYPE_NO, DESCRIPTION, DOCUMENT_LABEL, MODULE, DOCUMENT_TYPE, TEMPLATE_PROTOTYPE, PRICED) VALUES (101, 'Priced Req', 'REQ', 'PU', 'RQ', 'T', 'Y'), (102, 'Unpriced Req', 'REQ', 'PU', 'RQ', 'T', 'N'), (103, 'Fresh Food', 'REQ', 'PU', 'RQ', 'T', 'Y')")
        Scalar("INSERT INTO DSDBA.USER_PROTOTYPES (USERGROUP, PROTOTYPE_NO) VALUES ('DSDBA', 101), ('DSDBA', 102), ('DSDBA', 103)")
        Scalar("INSERT INTO DSDBA.LEDGERS (COMPANY, LEDGER, LEDGER_TYPE, TITLE) VALUES ('C1', 'P1', 'P', 'Purchase One'), ('C1', 'P2', 'P', 'Purchase Two')")
        Scalar("INSERT INTO SQSDBA.M_LEDGER (LEDGER, COMPANYCODE, TITLE, INPUTALLOWED) VALUES ('P1', 'C1', 'Dream One', 'Y')")
        Scalar("INSERT INTO SQSDBA.M_ACCOUNT (LEDGER, ACCOUNT, TITLE, INPUTALLOWED) VALUES ('P1', 'ZEN001', 'Zenith Foods', 'Y'), ('P2', 'OTH001', 'Other Ledger', 'Y')")
        Scalar("INSERT INTO SQSDBA.M_TRANTYPE (TRANTYPE, TITLE, BUDGET) VALUES ('BUD', 'Budget', 'Y'), ('FIN', 'Financial', 'N')")
        ' REF_FOR_REQUISITIONER starts at '3' and REF_FOR_USER_REF at '1'. The first test leaves
        ' the requisitioner reference alone and picks index 3 for the user reference. The row then
        ' holds '3' and '4', and the combo text reads "4", so combo index n stands for value n+1.
        Scalar("INSERT INTO DSDBA.PRW_SETTINGS (COMPANY, TEMPLATE_NO_P, TEMPLATE_NO_U, REF_FOR_REQUISITIONER, REF_FOR_USER_REF, LEDGER, DEFAULT_ACCOUNT) VALUES ('C1', 101, 102, '3', '1', 'P1', 'ZEN001')")
    End Sub

    <TearDown>
    Public Sub CloseAndLogOff()
        ' A test that fails midway can leave the dialog open. OpenDialog uses Single, which throws
        ' when two forms are open, so the form must be disposed before the next test.
        If mfrm IsNot Nothing AndAlso Not mfrm.IsDisposed Then mfrm.Dispose()
        ' A logon that is still active when a test ends would carry into the next test. Each test
        ' expects to start logged off, so the connection is dropped here.
        If gdl IsNot Nothing Then DisconnectFromDatabase()
    End Sub

    ''' <summary>Logs on through the ribbon as an administrator and opens the dialog as the ribbon does.</summary>
    Private Sub LogOnAndShow()
        StartAddIn("ADMIN", False)
        ' The password typed here matches the REQUISITIONER login made in setup. Setting
        ' DialogResult closes the password dialog as if OK had been pressed.
        Using New DialogAnswerer(Function(frm As Form)
                                     frm.Controls.Find("txtPassword", True)(0).Text = "req-pw"
                                     frm.DialogResult = DialogResult.OK
                                     Return True
                                 End Function)
            ' Logon must succeed before the dialog opens. Otherwise the test fails here rather
            ' than later, when no form is found.
            Assert.That(Globals.Ribbons.ribMain.Logon(), [Is].True)
        End Using
        OpenDialog()
    End Sub

    Private Sub OpenDialog()
        ShowMaintainSettings()
        ' ShowMaintainSettings returns with the form still open, which is why it can be picked up
        ' from the open forms. Single also proves exactly one such form exists.
        mfrm = Application.OpenForms.OfType(Of frmMaintainSettings).Single
    End Sub

    ''' <summary>Presses OK, answering message boxes with OK; returns their texts.</summary>
    Private Function PressOK() As List(Of String)
        ' Every message box raised by the click is answered OK and its text is kept. An empty list
        ' means the settings passed validation.
        Using dlg As New DialogAnswerer(DialogAnswerer.Press(DialogResult.OK))
            CType(mfrm.Controls.Find("btnOK", True)(0), Button).PerformClick()
            Return dlg.Messages
        End Using
    End Function

    <Test>
    Public Sub OKSavesTheSettingsAndTheyShowAgain()
        LogOnAndShow()
        ' These values come from the seeded row: template 101 and account ZEN001.
        Assert.That(mfrm.cboTemplateNoP.SelectedValue, [Is].EqualTo(101))
        Assert.That(mfrm.cboDefaultAccount.SelectedValue, [Is].EqualTo("ZEN001"))

        ' The template is chosen by its number in column 0, so "103" picks the third seeded
        ' template.
        SetComboValueFromColumn(mfrm.cboTemplateNoP2, 0, "103", False)
        mfrm.rbItemsS.Checked = True
        mfrm.chkUseTasks.Checked = True
        mfrm.txtDefLeadTime.Text = "5"
        mfrm.cboRefForUserRef.SelectedIndex = 3
        mfrm.txtPurchEmail.Text = "buyers@example.com"
        ' Changing the ledger reloads the default account list. The assertion below shows P2
        ' offers only the XXXX placeholder and OTH001, so ZEN001 from P1 is no longer available.
        SetComboValueFromColumn(mfrm.cboLedger, 1, "P2", False)
        Assert.That(CType(mfrm.cboDefaultAccount.DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("CODE"))), [Is].EqualTo({"XXXX", "OTH001"}))
        mfrm.cboDefaultAccount.SelectedIndex = 1
        mfrm.txtFdLimit.Text = "250.60"
        ' A clean OK shows no message and disposes the form.
        Assert.That(PressOK(), [Is].Empty)
        Assert.That(mfrm.IsDisposed, [Is].True)

        ' The columns are joined into one string. Read in order: 103, S, Y, 5, 3, 4, the e-mail,
        ' P2, OTH001, 250.60. The radio button, check box and combo choices map to those single
        ' values.
        Assert.That(Scalar("SELECT TEMPLATE_NO_P2 || ITEM_INCLUDES || USE_TASKS || DEF_LEAD_TIME || REF_FOR_REQUISITIONER || REF_FOR_USER_REF || PURCH_EMAIL || LEDGER || DEFAULT_ACCOUNT || FD_LIMIT FROM DSDBA.PRW_SETTINGS WHERE COMPANY = 'C1'"),
                    [Is].EqualTo("103SY534buyers@example.comP2OTH001250.60"))
        ' Saving also updates the in-memory gcRWS ledger, not only the database row.
        Assert.That(gcRWS.Ledger, [Is].EqualTo("P2"))

        ' Reopening reads the saved row back, so each value must survive a full save and load.
        OpenDialog()
        Assert.That(mfrm.cboTemplateNoP2.SelectedValue, [Is].EqualTo(103))
        Assert.That(mfrm.rbItemsS.Checked And mfrm.chkUseTasks.Checked, [Is].True)
        Assert.That(mfrm.cboRefForUserRef.Text, [Is].EqualTo("4"))
        Assert.That(mfrm.txtPurchEmail.Text, [Is].EqualTo("buyers@example.com"))
        Assert.That(mfrm.cboLedger.SelectedValue, [Is].EqualTo("P2"))
        Assert.That(mfrm.cboDefaultAccount.SelectedValue, [Is].EqualTo("OTH001"))
        Assert.That(mfrm.txtFdLimit.Text, [Is].EqualTo("250.60"))
    End Sub

    <Test>
    Public Sub OKWithAMissingOrBadChoiceShowsWhyAndStaysOpen()
        LogOnAndShow()
        ' Index 0 is the empty choice. Each step below has exactly one fault, and the faults
        ' before it are put right, so each PressOK yields one message.
        mfrm.cboTemplateNoP.SelectedIndex = 0
        Assert.That(PressOK(), [Is].EqualTo({"You must select a priced template!"}))
        mfrm.cboTemplateNoP.SelectedIndex = 1

        mfrm.txtDefLeadTime.Text = "x"
        Assert.That(PressOK(), [Is].EqualTo({"Default delivery lead time (days) must be a valid whole number."}))
        ' "0" is accepted as a whole number, "0.00" as the FD limit, and an empty e-mail passes.
        ' Only the ledger message follows those values.
        mfrm.txtDefLeadTime.Text = "0"

        mfrm.txtFdLimit.Text = ""
        Assert.That(PressOK(), [Is].EqualTo({"Limit above which FD needs to approve requisition must be a valid number."}))
        mfrm.txtFdLimit.Text = "0.00"

        mfrm.txtPurchEmail.Text = "buyers@"
        Assert.That(PressOK(), [Is].EqualTo({"The email address entered is invalid."}))
        mfrm.txtPurchEmail.Text = ""

        mfrm.cboLedger.SelectedIndex = 0
        Assert.That(PressOK(), [Is].EqualTo({"You must select a ledger!"}))

        Assert.That(mfrm.Visible, [Is].True)
        ' A refused OK leaves the form visible and writes nothing, so the ledger is still P1.
        Assert.That(Scalar("SELECT LEDGER FROM DSDBA.PRW_SETTINGS"), [Is].EqualTo("P1"))
    End Sub

    <Test>
    Public Sub DreamSystemsShowTheBudgetsAndNeedTheirTransactionTypes()
        ' This is set before logon so the dialog is built with DREAM_VERSION 1.
        Scalar("UPDATE DSDBA.SYSTEM_SETTINGS SET DREAM_VERSION = 1")
        LogOnAndShow()
        ' Control.Visible reports False while the group's tab is not shown. The Financial tab is
        ' selected so the group's own visibility can be checked.
        mfrm.tcMain.SelectedTab = mfrm.tpFinancial
        Assert.That(mfrm.gbBudgets.Visible, [Is].True)
        ' With DREAM_VERSION 1 the ledger shows the SQSDBA.M_LEDGER title, not the DSDBA.LEDGERS
        ' title "Purchase One".
        Assert.That(mfrm.cboLedger.Text, [Is].EqualTo("Dream One"))

        mfrm.chkUseBudget.Checked = True
        ' Ticking the budget box makes both transaction types required, and the budget type is
        ' checked first.
        Assert.That(PressOK(), [Is].EqualTo({"You must select a budget transaction type!"}))
        mfrm.cboBudgetTrantype.SelectedIndex = 1
        Assert.That(PressOK(), [Is].EqualTo({"You must select a financial transaction type!"}))
        mfrm.cboFinanceTrantype.SelectedIndex = 1
        Assert.That(PressOK(), [Is].Empty)
        ' Y, BUD and FIN are joined, showing index 1 picks BUD in the budget combo and FIN in the
        ' finance combo.
        Assert.That(Scalar("SELECT USE_BUDGET || BUDGET_TRANTYPE || FINANCE_TRANTYPE FROM DSDBA.PRW_SETTINGS"), [Is].EqualTo("YBUDFIN"))
    End Sub

End Class
