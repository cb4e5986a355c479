Imports System.Reflection

''' <summary>Maintain Users (frmMaintainUsers): adding, updating, clearing and deleting users of DSDBA.PRW_USERS.</summary>
<TestFixture>
Public Class MaintainUsersTests

    ''' <summary>
    ''' The form under test. Setup opens it, and teardown disposes it if a test left it open.
    ''' </summary>
    Private mfrm As frmMaintainUsers

    <SetUp>
    Public Sub LogOnAsAdmin()
        ClearTables()
        EnsureLogin("REQUISITIONER", "req-pw")
        Scalar("INSERT INTO DSDBA.SYSTEM_SETTINGS (COMPANY, CURRENCY, PROACTIS_VERSION, DREAM_VERSION) VALUES ('C1', '£', 2101, 0)")
        Scalar("INSERT INTO DSDBA.USERGROUPS (USERGROUP, DESCRIPTION) VALUES ('DSDBA', 'Administrators'), ('STAFF', 'Staff')")
        ' BOB has an e-mail and LOGGED_ON_AT 'PC9', which is what Clear? resets to NONE. ADMIN and
        ' CAROL have no e-mail and are already NONE.
        Scalar("INSERT INTO DSDBA.PRW_USERS (USERNAME, USERGROUP, FULL_NAME, EMAIL_ADDRESS, LOGGED_ON_AT) VALUES ('ADMIN', 'DSDBA', 'Ann Admin', NULL, 'NONE'), ('BOB', 'STAFF', 'Bob Brown', 'bob@example.com', 'PC9'), ('CAROL', 'STAFF', 'Carol Cook', NULL, 'NONE')")
        StartAddIn("ADMIN", False)
        ' This connects directly, without going through the ribbon logon, and then opens the form.
        Assert.That(ConnectToDatabase(Server, Database, "ADMIN", "req-pw", False, False), [Is].True)
        ShowMaintainUsers()
        mfrm = Application.OpenForms.OfType(Of frmMaintainUsers).Single
    End Sub

    <TearDown>
    Public Sub CloseAndLogOff()
        If mfrm IsNot Nothing AndAlso Not mfrm.IsDisposed Then mfrm.Dispose()
        If gdl IsNot Nothing Then DisconnectFromDatabase()
    End Sub

    Private Function RowOf(strUserName As String) As DataGridViewRow
        ' Rows are matched on the logon in column 0. Single throws when the user is missing or
        ' listed twice, so this also checks the user is present exactly once.
        Return mfrm.dgvUsers.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(0).Value) = strUserName)
    End Function

    ''' <summary>Fills the add area and presses Add, answering the message boxes with OK; returns their texts.</summary>
    Private Function AddUser(strUserName As String, strGroup As String, strFullName As String, strEmail As String) As List(Of String)
        mfrm.txtUserName.Text = strUserName
        ' An empty group picks index 0, the empty choice, so the "select a user group" check can
        ' be reached. Otherwise the group is chosen by its value in column 1.
        If strGroup = "" Then mfrm.cboUserGroup.SelectedIndex = 0 Else SetComboValueFromColumn(mfrm.cboUserGroup, 1, strGroup, False)
        mfrm.txtFullName.Text = strFullName
        mfrm.txtEmailAddress.Text = strEmail
        ' The answerer is created only after the fields are filled, so it records just the message
        ' boxes raised by Add.
        Using dlg As New DialogAnswerer(DialogAnswerer.Press(DialogResult.OK))
            mfrm.btnAdd.PerformClick()
            Return dlg.Messages
        End Using
    End Function

    Private Sub DoubleClickLogon(strUserName As String)
        mfrm.dgvUsers.CurrentCell = RowOf(strUserName).Cells(0)
        ' DataGridView has no public way to raise DoubleClick. The protected OnDoubleClick is
        ' called through reflection so the form's handler runs, and it loads the row that holds
        ' CurrentCell.
        GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(mfrm.dgvUsers, {EventArgs.Empty})
    End Sub

    ''' <summary>Presses Save, answering the message boxes with Yes and then OK; returns their texts.</summary>
    Private Function SaveAll() As List(Of String)
        ' The first message box is answered Yes, meant for the delete confirmation, and later ones
        ' OK. All texts are collected, whichever boxes appear.
        Using dlg As New DialogAnswerer(DialogAnswerer.Press(DialogResult.Yes), DialogAnswerer.Press(DialogResult.OK))
            CType(mfrm.Controls.Find("btnAction", True)(0), Button).PerformClick()
            Return dlg.Messages
        End Using
    End Function

    <Test>
    Public Sub SaveAddsUpdatesClearsAndDeletesUsers()
        ' Before any change the grid lists the three seeded users in logon order.
        Assert.That(mfrm.dgvUsers.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)), [Is].EqualTo({"ADMIN", "BOB", "CAROL"}))

        ' Add
        Assert.That(AddUser("DAVE", "STAFF", "Dave Dane", "dave@example.com"), Has.Some.EqualTo("User added successfully."))
        ' A newly added user starts with LOGGED_ON_AT NONE.
        Assert.That(Scalar("SELECT FULL_NAME || '/' || USERGROUP || '/' || EMAIL_ADDRESS || '/' || LOGGED_ON_AT FROM DSDBA.PRW_USERS WHERE USERNAME = 'DAVE'"), [Is].EqualTo("Dave Dane/STAFF/dave@example.com/NONE"))
        ' The grid is updated in place. Column 2 holds the full name without reopening the form.
        Assert.That(CStr(RowOf("DAVE").Cells(2).Value), [Is].EqualTo("Dave Dane"))

        ' Update: double-click BOB's logon, change name, group and e-mail
        DoubleClickLogon("BOB")
        ' After the double-click, Add becomes Update. The AddUser call below therefore changes BOB
        ' rather than being refused as a taken logon.
        Assert.That(mfrm.btnAdd.Text, [Is].EqualTo("Update"))
        Assert.That(mfrm.txtUserName.Text, [Is].EqualTo("BOB"))
        AddUser("BOB", "DSDBA", "Robert Brown", "rob@example.org")
        Assert.That(Scalar("SELECT FULL_NAME || '/' || USERGROUP || '/' || EMAIL_ADDRESS FROM DSDBA.PRW_USERS WHERE USERNAME = 'BOB'"), [Is].EqualTo("Robert Brown/DSDBA/rob@example.org"))
        Assert.That(CStr(RowOf("BOB").Cells(1).Value), [Is].EqualTo("DSDBA"))

        ' Save with BOB's Clear? and CAROL's Delete? ticked (the boxes hold "1" when ticked)
        RowOf("BOB").Cells(5).Value = "1"
        ' Column 6 is Delete?, just as column 5 is Clear?.
        RowOf("CAROL").Cells(6).Value = "1"
        Dim lstMessages As List(Of String) = SaveAll()
        Assert.That(lstMessages(0), [Is].EqualTo("You have marked 1 users for deletion. Are you sure?"))
        ' The saved count of 3 is the users left after the delete: ADMIN, BOB and DAVE.
        Assert.That(lstMessages(1), Does.Contain("Users saved to system: 3").And.Contain("Users deleted: 1"))
        Assert.That(Scalar("SELECT LOGGED_ON_AT FROM DSDBA.PRW_USERS WHERE USERNAME = 'BOB'"), [Is].EqualTo("NONE"))
        Assert.That(CInt(Scalar("SELECT COUNT(*) FROM DSDBA.PRW_USERS WHERE USERNAME = 'CAROL'")), [Is].EqualTo(0))
        ' The deleted user also disappears from the grid.
        Assert.That(mfrm.dgvUsers.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)), [Is].EqualTo({"ADMIN", "BOB", "DAVE"}))
    End Sub

    <Test>
    Public Sub ABlankGroupStopsTheSaveUnlessItsRowIsDeleted()
        ' DAN is inserted after the form has loaded, so the form is disposed and opened again to
        ' list him.
        Scalar("INSERT INTO DSDBA.PRW_USERS (USERNAME, USERGROUP, FULL_NAME, LOGGED_ON_AT) VALUES ('DAN', '', 'Dan Dee', 'NONE')")
        mfrm.Dispose()
        ShowMaintainUsers()
        mfrm = Application.OpenForms.OfType(Of frmMaintainUsers).Single

        ' A user without an e-mail, double-clicked after one with, shows none
        DoubleClickLogon("BOB")
        DoubleClickLogon("DAN")
        ' BOB's e-mail must not stay in the box when DAN, who has none, is loaded next.
        Assert.That({mfrm.txtFullName.Text, mfrm.txtEmailAddress.Text}, [Is].EqualTo({"Dan Dee", ""}))
        ' Cancelling leaves Update mode, so the add area plays no part in the saves below.
        mfrm.btnCancelAdd.PerformClick()

        RowOf("BOB").Cells(5).Value = "1"
        ' DAN sorts fourth (ADMIN, BOB, CAROL, DAN), so he is row 4. The blank group stops the
        ' save before any write, so BOB keeps PC9 even though Clear? is ticked.
        Assert.That(SaveAll(), [Is].EqualTo({"Cannot save because you have left the second column blank on row 4 !"}))
        Assert.That(Scalar("SELECT LOGGED_ON_AT FROM DSDBA.PRW_USERS WHERE USERNAME = 'BOB'"), [Is].EqualTo("PC9"))

        RowOf("DAN").Cells(6).Value = "1"
        ' With DAN's row marked for deletion, his blank group no longer blocks the save. ADMIN,
        ' BOB and CAROL are saved and DAN is deleted.
        Assert.That(SaveAll()(1), Does.Contain("Users saved to system: 3").And.Contain("Users deleted: 1"))
        ' The usernames are joined in order and BOB's LOGGED_ON_AT is appended, giving
        ' "ADMIN,BOB,CAROL NONE".
        Assert.That(Scalar("SELECT STRING_AGG(USERNAME, ',' ORDER BY USERNAME) || ' ' || MAX(CASE WHEN USERNAME = 'BOB' THEN LOGGED_ON_AT END) FROM DSDBA.PRW_USERS"), [Is].EqualTo("ADMIN,BOB,CAROL NONE"))
    End Sub

    <Test>
    Public Sub AddIsStoppedByABlankOrTakenLogonNoGroupNoNameOrABadEmail()
        ' Each call has exactly one fault. The counts below prove that no refused attempt reached
        ' the table or the grid.
        Assert.That(AddUser("", "STAFF", "Eve East", ""), [Is].EqualTo({"You must enter a user logon."}))
        Assert.That(AddUser("BOB", "STAFF", "Eve East", ""), [Is].EqualTo({"The user logon you entered is already in use!"}))
        Assert.That(AddUser("EVE", "", "Eve East", ""), [Is].EqualTo({"You must select a user group."}))
        Assert.That(AddUser("EVE", "STAFF", "", ""), [Is].EqualTo({"You must enter the user's full name."}))
        Assert.That(AddUser("EVE", "STAFF", "Eve East", "eve@"), [Is].EqualTo({"The email address you have entered is not a valid email address!"}))
        Assert.That(CInt(Scalar("SELECT COUNT(*) FROM DSDBA.PRW_USERS")), [Is].EqualTo(3))
        Assert.That(mfrm.dgvUsers.Rows.Count, [Is].EqualTo(3))
    End Sub

End Class
