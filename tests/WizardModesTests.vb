''' <summary>The other ways into and through the wizard: select a requisition, Edit, Copy, Add item,
''' unpriced and task requisitions, stores transfers; and the slips that gave wrong results.</summary>
<TestFixture>
Public Class WizardModesTests

    <SetUp>
    Public Sub FreshDatabase()
        ClearTables()
        EnsureLogin("REQUISITIONER", "req-pw")
        Scalar("INSERT INTO DSDBA.SYSTEM_SETTINGS (COMPANY, CURRENCY, PROACTIS_VERSION, DREAM_VERSION) VALUES ('C1', '£', 2101, 0)")
        Scalar("INSERT INTO DSDBA.USERGROUPS (USERGROUP, DESCRIPTION) VALUES ('STAFF', 'Staff')")
        Scalar("INSERT INTO DSDBA.PRW_USERS (USERNAME, USERGROUP, FULL_NAME, LOGGED_ON_AT) VALUES ('ANNE', 'STAFF', 'Anne Smith', 'NONE')")
        Scalar("INSERT INTO SQSDBA.M_ACCOUNT (LEDGER, ACCOUNT, TITLE, INPUTALLOWED) VALUES ('P1', 'ZEN001', 'Zenith Foods', 'Y'), ('P1', 'ACM001', 'Acme Supplies', 'Y')")
        Scalar("INSERT INTO DSDBA.PRW_SETTINGS (COMPANY, LEDGER, REF_FOR_REQUISITIONER, REF_FOR_USER_REF) VALUES ('C1', 'P1', '1', '2')")
        Scalar("INSERT INTO DSDBA.PROTOTYPES (PROTOTYPE_NO, DESCRIPTION, DOCUMENT_LABEL, MODULE, DOCUMENT_TYPE, TEMPLATE_PROTOTYPE, PRICED) VALUES (10, 'Kitchen', 'XREQ', 'PU', 'RQ', 'T', 'Y')")
        Scalar("INSERT INTO DSDBA.USER_PROTOTYPES (USERGROUP, PROTOTYPE_NO) VALUES ('STAFF', 10)")
        Scalar("INSERT INTO DSDBA.UNITS_OF_MEASURE (UOM_CODE, SYMBOL, DESCRIPTION, GROUP_CODE, CONV_FACTOR) VALUES ('EA', 'ea', 'Each', 'N', 1), ('BOX', 'bx', 'Box of 12', 'N', 12)")
    End Sub

    <TearDown>
    Public Sub LogOff()
        If gdl IsNot Nothing Then DisconnectFromDatabase()
    End Sub

    ''' <summary>A saved requisition: requisitioner (reference 1), user's ref (reference 2), supplier, date, lines (item, qty in base units, unit).</summary>
    Private Shared Sub AddDocument(strDocNo As String, strRequisitioner As String, strUserRef As String, strAccount As String, dtDate As Date, ParamArray aLines() As Object)
        Scalar("INSERT INTO DSDBA.DOCUMENTS (DOCUMENT_NO, COMPANY, DOCUMENT_TYPE, STATUS, PROTOTYPE_NO, DOCUMENT_DATE, LEDGER, ACCOUNT, ACCOUNT_TITLE, REFERENCE_1, REFERENCE_2) VALUES (@p0, 'C1', 'RQ', 'UA', 10, @p1, 'P1', @p2, @p3, @p4, @p5)",
               strDocNo, dtDate, strAccount, strAccount & " title", strRequisitioner, strUserRef)
        For i As Integer = 0 To aLines.Length - 1 Step 3
            Scalar("INSERT INTO DSDBA.DOCUMENT_ITEMS (COMPANY, DOCUMENT_NO, ITEM_ID, REPLICA_ITEM_SEQ, LINE_NO, DESCRIPTION, QUANTITY, UOM_CODE, PRICE) VALUES ('C1', @p0, @p1, 0, @p2, @p1, @p3, @p4, 1)",
                   strDocNo, aLines(i), i \ 3 + 1, aLines(i + 1), aLines(i + 2))
        Next
    End Sub

    Private Shared Sub LogOnAsAnne()
        StartAddIn("ANNE", False)
        Assert.That(ConnectToDatabase(Server, Database, "ANNE", "req-pw", False, False), [Is].True)
        gcRWS = New clsPRWSettings With {.DatabaseLogon = gdl}
        gcRWS.Retrieve()
        gdtSuppliers = GetSupplierDatatable(gcRWUO.ShowACinAccountCombos)
    End Sub

    Private Shared Sub Click(frm As Form, strButton As String)
        CType(frm.Controls.Find(strButton, True)(0), Button).PerformClick()
    End Sub

    Private Shared Function Find(Of T As Control)(frm As Form, strName As String) As T
        Return CType(frm.Controls.Find(strName, True)(0), T)
    End Function

#Region "Select Requisition"

    <Test>
    Public Sub SelectDialogFindsByRequisitionerUserRefAndSupplierAndListsTheLines()
        AddDocument("XREQ1", "Anne Smith", "7", "ZEN001", Date.Today, "CHEESE", 24, "BOX", "MILK", 3, "EA")
        AddDocument("XREQ2", "Anne Smith", "8", "ZEN001", Date.Today)
        AddDocument("XREQ3", "Bob Jones", "7", "ZEN001", Date.Today)
        AddDocument("XREQ4", "Anne Smith", "7", "ACM001", Date.Today)
        AddDocument("XREQ5", "Anne Smith", "7", "ZEN001", Date.Today.AddMonths(-3))
        LogOnAsAnne()
        Dim astrFound() As String = Nothing
        Dim astrLines() As String = Nothing

        Using dlg As New DialogAnswerer(
            Function(frm As Form)
                If Not TypeOf frm Is frmSelectReq Then Return False
                Find(Of TextBox)(frm, "txtRequisitioner").Text = "Anne Smith"
                Find(Of TextBox)(frm, "txtUserReference").Text = "7"
                ssControls.SetComboValueFromColumn(Find(Of ComboBox)(frm, "cboSupplier"), 1, "ZEN001", False)
                Find(Of TextBox)(frm, "txtDatesFrom").Text = Format(Date.Today.AddDays(-7), "dd/MM/yyyy")
                Click(frm, "btnSearch")
                Dim lvw = Find(Of ListView)(frm, "lvwDocuments")
                astrFound = lvw.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray
                lvw.Items(0).Selected = True
                astrLines = Find(Of ListView)(frm, "lvwDocItems").Items.Cast(Of ListViewItem).Select(Function(i) i.Text & " " & i.SubItems(1).Text & " " & i.SubItems(2).Text).ToArray
                frm.BeginInvoke(Sub() Click(frm, "btnOK"))
                Return True
            End Function)
            Assert.That(ShowSelectReq("Edit"), [Is].EqualTo("XREQ1"), String.Join("|", dlg.Messages))
        End Using
        Assert.That(astrFound, [Is].EqualTo({"XREQ1"}))
        Assert.That(astrLines, [Is].EqualTo({"CHEESE 2 Box of 12", "MILK 3 Each"}))
    End Sub

#End Region

End Class
