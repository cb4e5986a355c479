''' <summary>Fix Requisition Attachments (frmOLEFix): search for requisition/order pairs and fix one.</summary>
<TestFixture>
Public Class OLEFixTests

    <SetUp>
    Public Sub FreshDatabase()
        ClearTables()
        EnsureLogin("REQUISITIONER", "req-pw")
        Scalar("INSERT INTO DSDBA.SYSTEM_SETTINGS (COMPANY, CURRENCY, PROACTIS_VERSION, DREAM_VERSION) VALUES ('C1', '£', 2101, 0)")
        Scalar("INSERT INTO DSDBA.USERGROUPS (USERGROUP, DESCRIPTION) VALUES ('STAFF', 'Staff')")
        Scalar("INSERT INTO DSDBA.PRW_USERS (USERNAME, USERGROUP, FULL_NAME, LOGGED_ON_AT) VALUES ('ANNE', 'STAFF', 'Anne Smith', 'NONE')")
        Scalar("INSERT INTO DSDBA.PRW_SETTINGS (COMPANY, LEDGER, ALLOW_ADVANCED_SEARCH) VALUES ('C1', 'P1', 'Y')")
        ' Both templates are granted to STAFF, so both can be chosen. Pairs 1 and 2 use Kitchen
        ' (10) and pair 3 uses Bar (11).
        Scalar("INSERT INTO DSDBA.PROTOTYPES (PROTOTYPE_NO, DESCRIPTION, DOCUMENT_LABEL, MODULE, DOCUMENT_TYPE, TEMPLATE_PROTOTYPE) VALUES (10, 'Kitchen', 'RQ', 'PU', 'RQ', 'T'), (11, 'Bar', 'RQ', 'PU', 'RQ', 'T')")
        Scalar("INSERT INTO DSDBA.USER_PROTOTYPES (USERGROUP, PROTOTYPE_NO) VALUES ('STAFF', 10), ('STAFF', 11)")
        ' For label RQ, REFERENCE_1 and REFERENCE_3 are typed (TX), while REFERENCE_2 is a list
        ' (LB) with the two lookup values below. cboCriteria lists the headings in this order.
        Scalar("INSERT INTO DSDBA.TEXT_FIELDS (DOCUMENT_LABEL, FIELD_NAME, DISPLAY_TYPE, HEADING) VALUES ('RQ', 'REFERENCE_1', 'TX', 'Cost centre'), ('RQ', 'REFERENCE_2', 'LB', 'Area'), ('RQ', 'REFERENCE_3', 'TX', 'Note')")
        Scalar("INSERT INTO DSDBA.TEXT_FIELD_LOOKUPS (DOCUMENT_LABEL, FIELD_NAME, VALUE) VALUES ('RQ', 'REFERENCE_2', 'Bar'), ('RQ', 'REFERENCE_2', 'Kitchen')")
        For Each strPair In {"1", "2", "3"}
            ' The parameters fill @p0 to @p5 in order. Pair 1 is Kitchen/Kitchen/"urgent
            ' order"/CC1, pair 2 is Kitchen/Bar/"plain"/CC2, and pair 3 is Bar/Kitchen/"urgent
            ' order"/CC2. The order rows leave the references NULL.
            Scalar("INSERT INTO DSDBA.DOCUMENTS (DOCUMENT_NO, COMPANY, DOCUMENT_TYPE, STATUS, PROTOTYPE_NO, DOCUMENT_DATE, ACCOUNT_TITLE, REFERENCE_2, REFERENCE_3, REFERENCE_1) VALUES (@p0, 'C1', 'RQ', 'AU', @p2, GETDATE(), 'Zenith Foods', @p3, @p4, @p5), (@p1, 'C1', 'PO', 'AU', @p2, GETDATE(), 'Zenith Foods', NULL, NULL, NULL)",
                   "RQ" & strPair, "PO" & strPair, If(strPair = "3", 11, 10), If(strPair = "2", "Bar", "Kitchen"), If(strPair = "2", "plain", "urgent order"), If(strPair = "1", "CC1", "CC2"))
            ' One MATCH_NO joins RQn to POn, which is how the search pairs them.
            Scalar("INSERT INTO DSDBA.DOCUMENT_XREF (MATCH_NO, DOCUMENT_NO, DOCUMENT_TYPE) VALUES (@p0, @p1, 'RQ'), (@p0, @p2, 'PO')", CInt(strPair), "RQ" & strPair, "PO" & strPair)
            ' RQn gets one Spec holding bytes 1, 2, n. POn gets a Spec and an Old note, both
            ' holding 9, so a fixed order can be told apart from an unfixed one.
            Scalar("INSERT INTO DSDBA.DOCUMENT_OBJECTS (DOCUMENT_NO, DESCRIPTION, CLASS_NAME, OLE_OBJECT) VALUES (@p0, 'Spec', 'Word.Document', @p1), (@p2, 'Spec', 'Word.Document', @p3), (@p2, 'Old note', 'Word.Document', @p3)",
                   "RQ" & strPair, New Byte() {1, 2, CByte(strPair)}, "PO" & strPair, New Byte() {9})
        Next
    End Sub

    <TearDown>
    Public Sub CloseAndLogOff()
        ' The list is copied first because closing a form changes OpenForms during the loop.
        For Each frm In Application.OpenForms.OfType(Of frmOLEFix).ToList
            frm.Close()
        Next
        If gdl IsNot Nothing Then DisconnectFromDatabase()
    End Sub

    ''' <summary>Logs on and opens the form as the Fix Attachments button does, all requisitions of today chosen.</summary>
    Private Shared Function OpenForToday() As frmOLEFix
        StartAndLogOn()
        ShowOLEFix()
        Dim frmFix As frmOLEFix = Application.OpenForms.OfType(Of frmOLEFix).Single
        frmFix.chkAllReqs.Checked = True
        ' The documents were dated GETDATE(), so a range of today alone finds them all.
        frmFix.txtDateFrom.Text = Format(Date.Today, "yyyy-MM-dd")
        frmFix.txtDateTo.Text = Format(Date.Today, "yyyy-MM-dd")
        Return frmFix
    End Function

    Private Shared Function Listed(frmFix As frmOLEFix) As String()
        ' An item's text is the requisition number and sub-item 2 is the order number, shown as
        ' "RQ1/PO1".
        Return frmFix.lvwDocuments.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & "/" & i.SubItems(2).Text).ToArray
    End Function

    <Test>
    Public Sub SearchListsThePairsAndFixMakesTheOrdersAttachmentsTheRequisitions()
        Dim frmFix As frmOLEFix = OpenForToday()
        frmFix.btnSearch.PerformClick()
        ' EquivalentTo ignores the order in which the pairs are listed.
        Assert.That(Listed(frmFix), [Is].EquivalentTo({"RQ1/PO1", "RQ2/PO2", "RQ3/PO3"}))

        ' Template Kitchen, heading Area with list value Kitchen, then the first heading and Note with typed text.
        frmFix.chkAllReqs.Checked = False
        frmFix.cboTemplates.SelectedIndex = frmFix.cboTemplates.FindStringExact("Kitchen")
        Assert.That(frmFix.cboCriteria.Items, [Is].EqualTo({"Cost centre", "Area", "Note"}))
        frmFix.cboCriteria.SelectedIndex = 1
        frmFix.cboRefValue.SelectedIndex = 1
        frmFix.btnSearch.PerformClick()
        ' Template Kitchen leaves RQ1 and RQ2, and area Kitchen (index 1 of the value list) keeps
        ' only RQ1.
        Assert.That(Listed(frmFix), [Is].EqualTo({"RQ1/PO1"}))
        frmFix.cboCriteria.SelectedIndex = 0
        Assert.That({frmFix.lblRefValue.Text, frmFix.txtRefValue.Visible, frmFix.cboRefValue.Visible}, [Is].EqualTo({"Cost centre", True, False}))
        frmFix.txtRefValue.Text = "CC2"
        frmFix.btnSearch.PerformClick()
        ' CC2 also belongs to RQ3, but RQ3 uses the Bar template, so only RQ2 is listed.
        Assert.That(Listed(frmFix), [Is].EqualTo({"RQ2/PO2"}))
        frmFix.cboCriteria.SelectedIndex = 2
        frmFix.txtRefValue.Text = "urgent"
        frmFix.btnSearch.PerformClick()
        ' The note "urgent order" contains "urgent", so a partial match finds RQ1. RQ3 is again
        ' excluded by its template.
        Assert.That(Listed(frmFix), [Is].EqualTo({"RQ1/PO1"}))

        frmFix.lvwDocuments.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "RQ1").Selected = True
        Using dlg As New DialogAnswerer(DialogAnswerer.Press(DialogResult.OK))
            CType(frmFix.Controls.Find("btnAction", True)(0), Button).PerformClick()
            Assert.That(dlg.Messages, [Is].EqualTo({"Documents fixed."}))
        End Using
        ' After the fix, PO1's Spec holds RQ1's bytes 1, 2, 1. Its Old note is gone, PRW_FIXED
        ' records the pair and OBJECTS reads Y. PO2 still holds 9, and the fixed pair leaves the
        ' list.
        Assert.That(Scalar("SELECT OLE_OBJECT FROM DSDBA.DOCUMENT_OBJECTS WHERE DOCUMENT_NO = 'PO1' AND DESCRIPTION = 'Spec'"), [Is].EqualTo(New Byte() {1, 2, 1}))
        Assert.That(CInt(Scalar("SELECT COUNT(*) FROM DSDBA.DOCUMENT_OBJECTS WHERE DOCUMENT_NO = 'PO1'")), [Is].EqualTo(1))
        Assert.That(Scalar("SELECT PO_DOCUMENT_NO FROM DSDBA.PRW_FIXED WHERE DOCUMENT_NO = 'RQ1'"), [Is].EqualTo("PO1"))
        Assert.That(Scalar("SELECT OLE_OBJECT FROM DSDBA.DOCUMENT_OBJECTS WHERE DOCUMENT_NO = 'PO2' AND DESCRIPTION = 'Spec'"), [Is].EqualTo(New Byte() {9}))
        Assert.That(Scalar("SELECT OBJECTS FROM DSDBA.DOCUMENTS WHERE DOCUMENT_NO = 'PO1'"), [Is].EqualTo("Y"))
        Assert.That(Listed(frmFix), [Is].Empty)

        frmFix.Close()
        ShowOLEFix()
        ' The template chosen last time is shown again when the form is reopened.
        Assert.That(Application.OpenForms.OfType(Of frmOLEFix).Single.cboTemplates.Text, [Is].EqualTo("Kitchen"))
    End Sub

    <Test>
    Public Sub SearchWithoutATemplateOrAHeadingSaysWhy()
        Dim frmFix As frmOLEFix = OpenForToday()
        frmFix.chkAllReqs.Checked = False                ' Search stays enabled, no template chosen
        ' Two OK answers are set up, one for each search's message.
        Using dlg As New DialogAnswerer(DialogAnswerer.Press(DialogResult.OK), DialogAnswerer.Press(DialogResult.OK))
            frmFix.btnSearch.PerformClick()
            frmFix.cboTemplates.SelectedIndex = frmFix.cboTemplates.FindStringExact("Kitchen")
            frmFix.txtRefValue.Text = "CC1"              ' typed before any heading is chosen
            frmFix.btnSearch.PerformClick()
            Assert.That(dlg.Messages(0), [Is].EqualTo("You must select a requisition type!"))
            ' Text typed while no heading is chosen makes the search fail with an error message,
            ' and nothing is listed.
            Assert.That(dlg.Messages(1), Does.StartWith("Error searching:"))
        End Using
        Assert.That(frmFix.lvwDocuments.Items.Count, [Is].EqualTo(0))
    End Sub

    ''' <summary>
    ''' chkAllReqs stays ticked from OpenForToday, so the dates are the only thing checked. Each bad
    ''' case shows its own message and lists nothing.
    ''' </summary>
    <TestCase("", "2020-01-31", "The FROM date is invalid.")>
    <TestCase("2020-01-01", "31st", "The TO date is invalid.")>
    <TestCase("2020-02-01", "2020-01-31", "The date range is invalid.")>
    Public Sub BadDatesGiveTheirMessageAndNoSearch(strFrom As String, strTo As String, strMessage As String)
        Dim frmFix As frmOLEFix = OpenForToday()
        frmFix.txtDateFrom.Text = strFrom
        frmFix.txtDateTo.Text = strTo
        Using dlg As New DialogAnswerer(DialogAnswerer.Press(DialogResult.OK))
            frmFix.btnSearch.PerformClick()
            Assert.That(dlg.Messages, [Is].EqualTo({strMessage}))
        End Using
        Assert.That(frmFix.lvwDocuments.Items.Count, [Is].EqualTo(0))
    End Sub

End Class
