''' <summary>Supplier receipts and returns (frmStoresGR): receive against a PO, return against the receipt.</summary>
<TestFixture>
Public Class StoresGRTests

    ''' <summary>
    ''' Runs before each test: every table is emptied, then refilled with one order PO7 (status AU)
    ''' for supplier ZEN001 with two lines, FLOUR 10 KG and SUGAR 5 KG. Each test therefore starts
    ''' from the same rows.
    ''' </summary>
    <SetUp>
    Public Sub FreshDatabase()
        ' ClearTables truncates every base table of dsdba and sqsdba. Without it, rows from an
        ' earlier test would change counts such as the GR count asserted below.
        ClearTables()
        ' EnsureLogin creates the REQUISITIONER role or resets its password, so the password is
        ' req-pw whichever run created the role.
        EnsureLogin("REQUISITIONER", "req-pw")
        Scalar("INSERT INTO DSDBA.SYSTEM_SETTINGS (COMPANY, CURRENCY, PROACTIS_VERSION, DREAM_VERSION) VALUES ('C1', '£', 2101, 0)")
        Scalar("INSERT INTO DSDBA.USERGROUPS (USERGROUP, DESCRIPTION) VALUES ('STAFF', 'Staff')")
        Scalar("INSERT INTO DSDBA.PRW_USERS (USERNAME, USERGROUP, FULL_NAME, LOGGED_ON_AT) VALUES ('ANNE', 'STAFF', 'Anne Smith', 'NONE')")
        Scalar("INSERT INTO SQSDBA.M_ACCOUNT (LEDGER, ACCOUNT, TITLE, INPUTALLOWED) VALUES ('P1', 'ZEN001', 'Zenith Foods', 'Y')")
        Scalar("INSERT INTO DSDBA.PRW_SETTINGS (COMPANY, LEDGER) VALUES ('C1', 'P1')")
        Scalar("INSERT INTO DSDBA.DOCUMENTS (DOCUMENT_NO, COMPANY, DOCUMENT_TYPE, STATUS, DOCUMENT_DATE, LEDGER, ACCOUNT, ACCOUNT_TITLE) VALUES ('PO7', 'C1', 'PO', 'AU', GETDATE(), 'P1', 'ZEN001', 'Zenith Foods')")
        ' DELIVERED_QTY starts at 0 on both lines; Delivered reads it back to show receipts adding
        ' to it and returns taking from it.
        Scalar("INSERT INTO DSDBA.DOCUMENT_ITEMS (COMPANY, DOCUMENT_NO, ITEM_ID, REPLICA_ITEM_SEQ, LINE_NO, DESCRIPTION, QUANTITY, UOM_CODE, DELIVERED_QTY) VALUES ('C1', 'PO7', 'FLOUR', 0, 1, 'Flour', 10, 'KG', 0), ('C1', 'PO7', 'SUGAR', 0, 2, 'Sugar', 5, 'KG', 0)")
    End Sub

    <TearDown>
    Public Sub CloseAndLogOff()
        ' ToList copies the open forms first, because closing a form changes Application.OpenForms
        ' while it is being enumerated.
        For Each frm In Application.OpenForms.OfType(Of frmStoresGR).ToList
            frm.Close()
        Next
        ' Disconnecting is skipped when gdl is Nothing.
        If gdl IsNot Nothing Then DisconnectFromDatabase()
    End Sub

    ''' <summary>Logs on through the ribbon and opens the form as its Goods Receipt button does, showing PO7.</summary>
    Private Shared Function OpenOnPO7() As frmStoresGR
        StartAddIn("ANNE", False)
        ' The one answer fills txtPassword on the first modal dialog and closes it with OK; any
        ' further modal dialog shown during Logon is cancelled.
        Using New DialogAnswerer(Function(frm As Form)
                                     frm.Controls.Find("txtPassword", True)(0).Text = "req-pw"
                                     frm.DialogResult = DialogResult.OK
                                     Return True
                                 End Function)
            Assert.That(Globals.Ribbons.ribMain.Logon(), [Is].True)
        End Using
        ShowGR("GR")
        ' Single fails the test unless exactly one frmStoresGR is open after ShowGR.
        Dim frmGR As frmStoresGR = Application.OpenForms.OfType(Of frmStoresGR).Single
        frmGR.cboSupplier.SelectedValue = "ZEN001"
        frmGR.cboPO.SelectedValue = "PO7"
        frmGR.btnShow.PerformClick()
        Return frmGR
    End Function

    ''' <summary>Presses Save, answering its message; returns the messages shown.</summary>
    Private Shared Function Save(frmGR As frmStoresGR) As List(Of String)
        ' Press answers only the first modal dialog, and any later one is cancelled. Messages
        ' keeps every message box text, so the tests compare the whole list.
        Using dlg As New DialogAnswerer(DialogAnswerer.Press(DialogResult.OK))
            CType(frmGR.Controls.Find("btnOK", True)(0), Button).PerformClick()
            Return dlg.Messages
        End Using
    End Function

    Private Shared Function Delivered(strItem As String) As Decimal
        Return CDec(Scalar("SELECT DELIVERED_QTY FROM DSDBA.DOCUMENT_ITEMS WHERE DOCUMENT_NO = 'PO7' AND ITEM_ID = @p0", strItem))
    End Function

    <Test>
    Public Sub ReceivePartOfAnOrderThenReturnPartOfTheReceipt()
        Dim frmGR As frmStoresGR = OpenOnPO7()
        ' Column 5 holds the quantity still open per line: 10 and 5 before any receipt.
        Assert.That(frmGR.dgvData.Rows.Cast(Of DataGridViewRow).Select(Function(r) CDbl(r.Cells(5).Value)), [Is].EqualTo({10, 5}))

        ' Receive 4 of FLOUR and none of SUGAR; after saving, FLOUR shows 10 - 4 = 6 left while
        ' SUGAR stays at 5.
        frmGR.dgvData.Rows(0).Cells(5).Value = "4"
        frmGR.dgvData.Rows(1).Cells(5).Value = "0"
        Assert.That(Save(frmGR), [Is].EqualTo({"Goods receipt GR1 saved."}))
        Assert.That(Scalar("SELECT DOCUMENT_REFERENCE FROM DSDBA.DOCUMENTS WHERE DOCUMENT_NO = 'GR1' AND DOCUMENT_TYPE = 'GR' AND ACCOUNT = 'ZEN001'"), [Is].EqualTo("PO7"))
        Assert.That(CDec(Scalar("SELECT SUM(QUANTITY) FROM DSDBA.DOCUMENT_ITEMS WHERE DOCUMENT_NO = 'GR1' AND ITEM_ID = 'FLOUR'")), [Is].EqualTo(4D))
        Assert.That(Delivered("FLOUR"), [Is].EqualTo(4D))
        Assert.That(Delivered("SUGAR"), [Is].EqualTo(0D))
        Assert.That(frmGR.dgvData.Rows.Cast(Of DataGridViewRow).Select(Function(r) CDbl(r.Cells(5).Value)), [Is].EqualTo({6, 5}))

        frmGR.rbSR.Checked = True
        ' After Show in return mode, txtGRN holds GR1, the receipt found from the order number
        ' PO7.
        frmGR.txtGRN.Text = "PO7"
        frmGR.btnShow.PerformClick()
        Assert.That(frmGR.txtGRN.Text, [Is].EqualTo("GR1"))
        ' Return 3 of the 4 received, so DELIVERED_QTY falls from 4 to 1 and the row shows 1 left
        ' to return.
        frmGR.dgvData.Rows(0).Cells(5).Value = "3"
        Assert.That(Save(frmGR), [Is].EqualTo({"Supplier return SR1 saved."}))
        Assert.That(Scalar("SELECT DOCUMENT_REFERENCE FROM DSDBA.DOCUMENTS WHERE DOCUMENT_NO = 'SR1' AND DOCUMENT_TYPE = 'SR'"), [Is].EqualTo("GR1"))
        Assert.That(Delivered("FLOUR"), [Is].EqualTo(1D))
        Assert.That(frmGR.dgvData.Rows(0).Cells(5).Value, [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub ShowAfterTheOrderOrSupplierIsChosenAgainListsNoOldLines()
        Dim frmGR As frmStoresGR = OpenOnPO7()
        ' The grid must be empty after Show when the order has been changed, or when the supplier
        ' is chosen again after the order.
        frmGR.cboPO.SelectedIndex = 0
        frmGR.btnShow.PerformClick()
        Assert.That(frmGR.dgvData.Rows.Count, [Is].EqualTo(0))

        frmGR.cboPO.SelectedValue = "PO7"
        frmGR.cboSupplier.SelectedIndex = 0
        frmGR.cboSupplier.SelectedValue = "ZEN001"
        frmGR.btnShow.PerformClick()
        Assert.That(frmGR.dgvData.Rows.Count, [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub AQuantityAboveWhatIsLeftIsRefusedAndNothingIsWritten()
        Dim frmGR As frmStoresGR = OpenOnPO7()
        ' 6 is above the 5 SUGAR still open, so the save is refused: no GR document is written,
        ' DELIVERED_QTY stays 0 and the form stays open.
        frmGR.dgvData.Rows(1).Cells(5).Value = "6"
        Assert.That(Save(frmGR), [Is].EqualTo({"The quantity for item SUGAR must be from 0 to 5."}))
        Assert.That(CInt(Scalar("SELECT COUNT(*) FROM DSDBA.DOCUMENTS WHERE DOCUMENT_TYPE = 'GR'")), [Is].EqualTo(0))
        Assert.That(Delivered("SUGAR"), [Is].EqualTo(0D))
        Assert.That(frmGR.Visible, [Is].True)
    End Sub

End Class
