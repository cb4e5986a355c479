''' <summary>The add-in's start: logon and logoff through the ribbon, sessions, suppliers, options.</summary>
<TestFixture>
Public Class StartTests

    <SetUp>
    Public Sub FreshDatabase()
        ClearTables()
        EnsureLogin("REQUISITIONER", "req-pw")
        ' ANNE logs on below with req-pw and BUYER1 with buyer-pw. BUYER1 sits in DSDBA.USERS, not
        ' PRW_USERS, which makes BUYER1 the existing-user case.
        EnsureLogin("BUYER1", "buyer-pw")
        Scalar("INSERT INTO DSDBA.SYSTEM_SETTINGS (COMPANY, CURRENCY, PROACTIS_VERSION, DREAM_VERSION) VALUES ('C1', '£', 2101, 0)")
        Scalar("INSERT INTO DSDBA.USERGROUPS (USERGROUP, DESCRIPTION) VALUES ('STAFF', 'Staff')")
        Scalar("INSERT INTO DSDBA.PRW_USERS (USERNAME, USERGROUP, FULL_NAME, LOGGED_ON_AT) VALUES ('ANNE', 'STAFF', 'Anne Smith', 'NONE')")
        Scalar("INSERT INTO DSDBA.USERS (USERID, USERGROUP, TITLE) VALUES ('BUYER1', 'STAFF', 'Bea Buyer')")
        ' P1 has two accounts that allow input, plus OLD001, which does not, and P2 has one. The
        ' P1 supplier list is therefore the placeholder plus ACM001 and ZEN001, three rows.
        Scalar("INSERT INTO SQSDBA.M_ACCOUNT (LEDGER, ACCOUNT, TITLE, INPUTALLOWED) VALUES ('P1', 'ZEN001', 'Zenith Foods', 'Y'), ('P1', 'ACM001', 'Acme Supplies', 'Y'), ('P1', 'OLD001', 'Old Supplier', 'N'), ('P2', 'OTH001', 'Other Ledger', 'Y')")
        Scalar("INSERT INTO DSDBA.PRW_SETTINGS (COMPANY, LEDGER) VALUES ('C1', 'P1')")
    End Sub

    <TearDown>
    Public Sub LogOff()
        If gdl IsNot Nothing Then DisconnectFromDatabase()
    End Sub

    ''' <summary>Answers the password dialog with the given password.</summary>
    Private Shared Function TypePassword(strPassword As String) As Func(Of Form, Boolean)
        ' The form is found by its password box, and setting DialogResult closes it as if OK had
        ' been pressed.
        Return Function(frm As Form)
                   frm.Controls.Find("txtPassword", True)(0).Text = strPassword
                   frm.DialogResult = DialogResult.OK
                   Return True
               End Function
    End Function

    ''' <summary>Answers the logon dialog: server, database, user name, and "Existing user".</summary>
    Private Shared Function FillLogonDialog(strUserName As String, blnExistingUser As Boolean) As Func(Of Form, Boolean)
        Return Function(frm As Form)
                   ' Only the form's direct TextBoxes are taken, in collection order, and are
                   ' treated as server, database and user name. The form must also have exactly
                   ' one direct CheckBox.
                   Dim txt As List(Of TextBox) = frm.Controls.OfType(Of TextBox).ToList
                   txt(0).Text = Server
                   txt(1).Text = Database
                   txt(2).Text = strUserName
                   frm.Controls.OfType(Of CheckBox).Single.Checked = blnExistingUser
                   frm.DialogResult = DialogResult.OK
                   Return True
               End Function
    End Function

    ''' <summary>A start on a clean registry: no server, database or user stored.</summary>
    Private Shared Sub StartClean()
        ' No user is stored, and the server and database are blanked, so the first logon must ask
        ' for all of them.
        StartAddIn("", False)
        gcRWUO.ServerName = ""
        gcRWUO.DatabaseName = ""
    End Sub

    <Test>
    Public Sub RequisitionerLogsOnAndOffAndOnAgainWithThePasswordOnly()
        StartClean()
        Using New DialogAnswerer(TypePassword("req-pw"), FillLogonDialog("ANNE", False))
            Assert.That(Globals.Ribbons.ribMain.Logon(), [Is].True)
        End Using
        Assert.That(gdl.ReqUserName, [Is].EqualTo("ANNE"))
        Assert.That(gcRWS.Ledger, [Is].EqualTo("P1"))
        ' The three rows are the placeholder and P1's two input accounts.
        Assert.That(gdtSuppliers.Rows.Count, [Is].EqualTo(3))
        Assert.That(Globals.Ribbons.ribMain.btnNew.Enabled, [Is].True)
        ' While the session is on, ANNE's LOGGED_ON_AT holds this computer's name. Disconnecting
        ' puts NONE back.
        Assert.That(Scalar("SELECT LOGGED_ON_AT FROM DSDBA.PRW_USERS WHERE USERNAME = 'ANNE'"), [Is].EqualTo(My.Computer.Name))

        Assert.That(DisconnectFromDatabase(), [Is].True)
        Assert.That(Scalar("SELECT LOGGED_ON_AT FROM DSDBA.PRW_USERS WHERE USERNAME = 'ANNE'"), [Is].EqualTo("NONE"))

        ' Only the password is answered this time, because the first logon stored the server and
        ' database, as checked below.
        Using New DialogAnswerer(TypePassword("req-pw"))
            Assert.That(Globals.Ribbons.ribMain.Logon(), [Is].True)
        End Using
        Assert.That({gcRWUO.ServerName, gcRWUO.DatabaseName}, [Is].EqualTo({Server, Database}))
    End Sub

    <Test>
    Public Sub ExistingUserLogsOnTheFirstTimeThroughTheDialog()
        StartClean()
        Using New DialogAnswerer(TypePassword("buyer-pw"), FillLogonDialog("BUYER1", True))
            Assert.That(Globals.Ribbons.ribMain.Logon(), [Is].True)
        End Using
        ' An existing user's session is recorded in DSDBA.CURRENT_USERS against this computer.
        Assert.That(Scalar("SELECT COMPUTER FROM DSDBA.CURRENT_USERS WHERE USERID = 'BUYER1'"), [Is].EqualTo(My.Computer.Name))
    End Sub

    <Test>
    Public Sub LogoffEndsTheSessionAfterTheKindOfUserIsChangedInOptions()
        StartAddIn("ANNE", False)
        Using New DialogAnswerer(TypePassword("req-pw"))
            Assert.That(Globals.Ribbons.ribMain.Logon(), [Is].True)
        End Using
        ' The option is switched to existing user while ANNE is logged on as a requisitioner.
        ' Logging off must still reset ANNE's PRW_USERS marker and disable New.
        gcRWUO.ExistingUser = True
        Globals.Ribbons.ribMain.btnLogon.PerformClick()
        Assert.That(Scalar("SELECT LOGGED_ON_AT FROM DSDBA.PRW_USERS WHERE USERNAME = 'ANNE'"), [Is].EqualTo("NONE"))
        Assert.That(Globals.Ribbons.ribMain.btnNew.Enabled, [Is].False)
    End Sub

    <Test>
    Public Sub RefusedLogonsShowTheirMessage()
        StartAddIn("ANNE", False)
        Using dlg As New DialogAnswerer(DialogAnswerer.Press(DialogResult.OK))
            ' Two refusals are checked: a wrong password for a known user, and the right password
            ' for a user who is not set up. Each returns False and shows its own message.
            Assert.That(ConnectToDatabase(Server, Database, "ANNE", "wrong", False, False), [Is].False)
            Assert.That(dlg.Messages, Has.Some.Contains("Incorrect user name or password"))
        End Using
        Using dlg As New DialogAnswerer(DialogAnswerer.Press(DialogResult.OK))
            Assert.That(ConnectToDatabase(Server, Database, "NOBODY", "req-pw", False, False), [Is].False)
            Assert.That(dlg.Messages, Has.Some.Contains("You must be set up as a user"))
        End Using
    End Sub

    <Test>
    Public Sub ExistingUserSessionIsAddedAndCleared()
        StartAddIn("BUYER1", True)
        ' After one session is set up, the LOGON sequence's NEXT_VALUE reads 2. ClearCurrentUser
        ' then removes the session row.
        Assert.That(ConnectToDatabase(Server, Database, "BUYER1", "buyer-pw", True, False), [Is].True)
        Assert.That(SetUpCurrentUser(), [Is].True)
        Assert.That(Scalar("SELECT COMPUTER FROM DSDBA.CURRENT_USERS WHERE USERID = 'BUYER1'"), [Is].EqualTo(My.Computer.Name))
        Assert.That(CInt(Scalar("SELECT NEXT_VALUE FROM DSDBA.SEQUENCES WHERE SEQUENCE_NAME = 'LOGON'")), [Is].EqualTo(2))

        ClearCurrentUser()
        Assert.That(CInt(Scalar("SELECT COUNT(*) FROM DSDBA.CURRENT_USERS")), [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub ASecondSessionOnAnotherComputerIsRefused()
        ' BUYER1 already has a session on OTHERPC. A second session is refused, the message names
        ' that computer, and the existing row is left alone, so the count stays 1.
        Scalar("INSERT INTO DSDBA.CURRENT_USERS (LOGON_SEQ, USERID, LOGON_APPLICATION, COMPUTER, LOGON_TIME, LOGON_VERSION) VALUES (7, 'BUYER1', 'Requisition Wizard', 'OTHERPC', GETDATE(), '1')")
        StartAddIn("BUYER1", True)
        Assert.That(ConnectToDatabase(Server, Database, "BUYER1", "buyer-pw", True, False), [Is].True)
        Using dlg As New DialogAnswerer(DialogAnswerer.Press(DialogResult.OK))
            Assert.That(SetUpCurrentUser(), [Is].False)
            Assert.That(dlg.Messages, Has.Some.Contains("at computer 'OTHERPC'"))
        End Using
        Assert.That(CInt(Scalar("SELECT COUNT(*) FROM DSDBA.CURRENT_USERS")), [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub SupplierListHasThePlaceholderFirstAndOnlyTheLedgersInputAccounts()
        StartAddIn("ANNE", False)
        Assert.That(ConnectToDatabase(Server, Database, "ANNE", "req-pw", False, False), [Is].True)
        ' gcRWS is built by hand because the ribbon logon is skipped. Retrieve loads ledger P1,
        ' which GetSupplierDatatable(True) lists from.
        gcRWS = New clsPRWSettings With {.DatabaseLogon = gdl}
        gcRWS.Retrieve()

        Dim dt As DataTable = GetSupplierDatatable(True)
        Assert.That(dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("CODE"))), [Is].EqualTo({"XXXX", "ACM001", "ZEN001"}))
        Assert.That(dt.Rows(1)("DESCRIPTION"), [Is].EqualTo("ACM001: Acme Supplies"))
        ' With True, descriptions read "code: title", as in "ACM001: Acme Supplies". With False
        ' and ledger P2, they are the title alone.
        Assert.That(GetSupplierDatatable(False, "P2").Rows(1)("DESCRIPTION"), [Is].EqualTo("Other Ledger"))
    End Sub

    <Test>
    Public Sub OptionsRefuseABadEmailAndStayOpen()
        StartAddIn("ANNE", False)
        Assert.That(ConnectToDatabase(Server, Database, "ANNE", "req-pw", False, False), [Is].True)
        Dim frmOptions As Form = Nothing
        Dim blnOpenAfterMessage As Boolean
        Using dlg As New DialogAnswerer(
            Function(frm As Form)
                frmOptions = frm
                frm.Controls.Find("txtMyEmail", True)(0).Text = "not-an-address"
                ' The OK click is posted with BeginInvoke, so it runs in the options dialog's own
                ' message loop after this answerer returns.
                frm.BeginInvoke(Sub() CType(frm.Controls.Find("btnOK", True)(0), Button).PerformClick())
                Return True
            End Function,
            Function(frm As Form)
                frm.DialogResult = DialogResult.OK
                ' The message box is answered OK. The check that options is still visible, and the
                ' cancel that closes it, are deferred with DialogAnswerer.Later.
                DialogAnswerer.Later(Sub()
                                         blnOpenAfterMessage = frmOptions.Visible
                                         frmOptions.DialogResult = DialogResult.Cancel
                                     End Sub)
                Return True
            End Function)
            ShowOptionsForm()
            Assert.That(dlg.Messages, Has.Some.EqualTo("The email address entered is invalid!"))
        End Using
        Assert.That(blnOpenAfterMessage, [Is].True)
        ' The refused e-mail is never written, so reading the key returns the "unset" default.
        Assert.That(ssReadKeyInHKCU(gstrSystemKeys(7), "My Email", "unset", False), [Is].EqualTo("unset"))
    End Sub

    <Test>
    Public Sub OptionsRefuseATimeoutOutOfRangeAndKeepTheTimeoutLeftBlank()
        Scalar("INSERT INTO DSDBA.LOCATIONS (LOCATION, DESCRIPTION) VALUES ('MAIN', 'Main stores')")
        Scalar("INSERT INTO DSDBA.SUBLOCATIONS (LOCATION, SUBLOCATION, DESCRIPTION) VALUES ('MAIN', 'DRY', 'Dry goods')")
        StartAddIn("ANNE", False)
        ' A location and sublocation that exist in the seeded tables are stored before the options
        ' form opens.
        gcRWUO.MyLocation = "MAIN"
        gcRWUO.MySubLocation = "DRY"
        Assert.That(ConnectToDatabase(Server, Database, "ANNE", "req-pw", False, False), [Is].True)
        Dim frmOptions As Form = Nothing
        Dim fnPressOK = Sub(strTimeout As String)
                            frmOptions.Controls.Find("txtTimeout", True)(0).Text = strTimeout
                            CType(frmOptions.Controls.Find("btnOK", True)(0), Button).PerformClick()
                        End Sub
        Using dlg As New DialogAnswerer(
            Function(frm As Form)
                frmOptions = frm
                frm.Controls.Find("txtMyEmail", True)(0).Text = "anne@example.com"
                frm.Controls.Find("txtMyRequisitionerName", True)(0).Text = "Anne Smith"
                ' "1e3" is the first timeout tried, 1000, which is refused as over 300. The
                ' follow-up leaves the timeout blank, which gives the second message. The third
                ' answerer presses Yes on the box that comes after that.
                frm.BeginInvoke(Sub() fnPressOK("1e3"))
                Return True
            End Function,
            Function(frm As Form)
                frm.DialogResult = DialogResult.OK
                DialogAnswerer.Later(Sub() fnPressOK(""))
                Return True
            End Function,
            DialogAnswerer.Press(DialogResult.Yes))
            ShowOptionsForm()
            Assert.That(dlg.Messages, [Is].EqualTo({"Your timeout value must be 300 or less.", "Please enter a timeout value!"}))
        End Using
        ' Once Yes is pressed the options are saved: the Timeout key reads 15 and the e-mail is
        ' stored.
        Assert.That(ssReadKeyInHKCU(gstrSystemKeys(0), "Timeout", "unset", False), [Is].EqualTo("15"))
        Assert.That(ssReadKeyInHKCU(gstrSystemKeys(7), "My Email", "unset", False), [Is].EqualTo("anne@example.com"))
    End Sub

End Class
