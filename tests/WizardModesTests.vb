''' <summary>The other ways into and through the wizard: select a requisition, Edit, Copy, Add item,
''' unpriced and task requisitions, stores transfers; and the slips that gave wrong results.</summary>
<TestFixture>
Public Class WizardModesTests

    ''' <summary>
    ''' Runs before every test: reference data, then the setting below, then logon. The setting is
    ''' written before StartAndLogOn so it is in place when the session starts.
    ''' </summary>
    <SetUp>
    Public Sub FreshDataAndLogon()
        InsertReferenceData()
        ' AddDocument stores the user's ref in REFERENCE_2. The Edit test relies on this when it
        ' expects gintMyReqNo to come back as 7.
        Scalar("UPDATE DSDBA.PRW_SETTINGS SET REF_FOR_USER_REF = '2'")
        StartAndLogOn()
    End Sub

    <TearDown>
    Public Sub LogOff()
        ' gdl is Nothing when no connection was made, for instance when logon failed in SetUp, and
        ' then there is nothing to disconnect.
        If gdl IsNot Nothing Then DisconnectFromDatabase()
    End Sub

    ''' <summary>A saved requisition of template 10 (KIT, D1 / I1): requisitioner (reference 1), user's ref (reference 2),
    ''' supplier, date, then lines as (item, quantity, unit, price), delivered the next day, coded as the item.</summary>
    Private Shared Sub AddDocument(strDocNo As String, strRequisitioner As String, strUserRef As String, strAccount As String, dtDate As Date, ParamArray aLines() As Object)
        ' The header is saved with status UA on template 10, and its account title is the account
        ' followed by " title". The select-dialog test later clears that title on one document.
        Scalar("INSERT INTO DSDBA.DOCUMENTS (DOCUMENT_NO, COMPANY, DOCUMENT_TYPE, STATUS, PROTOTYPE_NO, DOCUMENT_DATE, LEDGER, ACCOUNT, ACCOUNT_TITLE, DEPARTMENT, DEL_ADDRESS_ID, INV_ADDRESS_ID, REFERENCE_1, REFERENCE_2) VALUES (@p0, 'C1', 'RQ', 'UA', 10, @p1, 'P1', @p2, @p3, 'KIT', 'D1', 'I1', @p4, @p5)",
               strDocNo, dtDate, strAccount, strAccount & " title", strRequisitioner, strUserRef)
        ' aLines is read four values at a time, so its length must be a multiple of four or
        ' aLines(i + 3) runs past the end. An empty ParamArray writes the header alone, as several
        ' tests do.
        For i As Integer = 0 To aLines.Length - 1 Step 4
            Scalar("INSERT INTO DSDBA.DOCUMENT_ITEMS (COMPANY, DOCUMENT_NO, ITEM_ID, REPLICA_ITEM_SEQ, LINE_NO, DESCRIPTION, QUANTITY, UOM_CODE, PRICE, DELIVERY_DATE, NOMINAL, ACCOUNT) VALUES ('C1', @p0, @p1, 0, @p2, @p7, @p3, @p4, @p5, @p6, (SELECT NOMINAL FROM DSDBA.MODULE_ITEMS WHERE ITEM_ID = @p8 AND MODULE = 'PU'), (SELECT NULLIF(ACCOUNT, '') FROM DSDBA.MODULE_ITEMS WHERE ITEM_ID = @p9 AND MODULE = 'PU'))",
                   strDocNo, aLines(i), i \ 4 + 1, aLines(i + 1), aLines(i + 2), aLines(i + 3), dtDate.AddDays(1), aLines(i), aLines(i), aLines(i))
        Next
    End Sub

#Region "Select Requisition"

    <Test>
    Public Sub SelectDialogFindsByRequisitionerUserRefAndSupplierAndListsTheLines()
        ' Only KREQ100 and KUNP6 pass every filter. KREQ2 has user's ref 8, KREQ3 has another
        ' requisitioner and KREQ4 has supplier ACM001. KREQ5 is three months old, before the
        ' from-date of a week ago.
        AddDocument("KREQ100", "Anne Smith", "7", "ZEN001", Date.Today, "FLOUR", 24, "BOX", 1.5, "EGGS", 3, "EA", 0.25)
        AddDocument("KREQ2", "Anne Smith", "8", "ZEN001", Date.Today)
        AddDocument("KREQ3", "Bob Jones", "7", "ZEN001", Date.Today)
        AddDocument("KREQ4", "Anne Smith", "7", "ACM001", Date.Today)
        AddDocument("KREQ5", "Anne Smith", "7", "ZEN001", Date.Today.AddMonths(-3))
        AddDocument("KUNP6", "Anne Smith", "7", "ZEN001", Date.Today)
        Scalar("UPDATE DSDBA.DOCUMENTS SET ACCOUNT_TITLE = NULL WHERE DOCUMENT_NO = 'KUNP6'")   ' as unpriced and transfer documents are stored
        Dim astrFound() As String = Nothing
        Dim astrLines() As String = Nothing

        ' The answerer acts only on frmSelectReq. Its steps are queued with BeginInvoke so they
        ' run on the form's own thread, and the arrays they fill are read after the dialog has
        ' closed.
        Using dlg As New DialogAnswerer(
            Function(frm As Form)
                If Not TypeOf frm Is frmSelectReq Then Return False
                frm.BeginInvoke(
                    Sub()
                        frm.Controls.Find("txtRequisitioner", True)(0).Text = "Anne Smith"
                        frm.Controls.Find("txtUserReference", True)(0).Text = "7"
                        ssControls.SetComboValueFromColumn(CType(frm.Controls.Find("cboSupplier", True)(0), ComboBox), 1, "ZEN001", False)
                        frm.Controls.Find("txtDatesFrom", True)(0).Text = Format(Date.Today.AddDays(-7), "dd/MM/yyyy")
                        ' The search must run before the list is read. The first found row is then
                        ' selected, and only after that are its lines read from lvwDocItems.
                        CType(frm.Controls.Find("btnSearch", True)(0), Button).PerformClick()
                        Dim lvw = CType(frm.Controls.Find("lvwDocuments", True)(0), ListView)
                        astrFound = lvw.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & " " & i.SubItems.Count).ToArray   ' number, date, supplier
                        If astrFound.Length > 0 Then lvw.Items(0).Selected = True
                        astrLines = CType(frm.Controls.Find("lvwDocItems", True)(0), ListView).Items.Cast(Of ListViewItem).Select(Function(i) i.Text & " " & CDbl(i.SubItems(1).Text) & " " & i.SubItems(2).Text).ToArray
                        CType(frm.Controls.Find("btnOK", True)(0), Button).PerformClick()
                    End Sub)
                Return True
            End Function)
            ' ShowSelectReq returns the chosen document number, and the dialog's messages are put
            ' into the failure text.
            Assert.That(ShowSelectReq("Edit"), [Is].EqualTo("KREQ100"), String.Join("|", dlg.Messages))
        End Using
        ' Each entry is a document number and its count of three columns. KUNP6 is found even
        ' though its account title is NULL.
        Assert.That(astrFound, [Is].EqualTo({"KREQ100 3", "KUNP6 3"}))
        Assert.That(astrLines, [Is].EqualTo({"EGGS 3 Each", "FLOUR 2 Box of 12"}))
    End Sub

    ''' <summary>More: the references other than the requisitioner's (1) and the user's (2), one chosen before the template.</summary>
    <Test>
    Public Sub SelectDialogSearchesByAnotherReferenceChosenAfterMore()
        ' Both documents share the requisitioner and the supplier, so only REFERENCE_3 tells them
        ' apart: Kitchen for KREQ2 and Bar for KREQ100.
        AddDocument("KREQ100", "Anne Smith", "7", "ZEN001", Date.Today)
        AddDocument("KREQ2", "Anne Smith", "8", "ZEN001", Date.Today)
        Scalar("UPDATE DSDBA.DOCUMENTS SET REFERENCE_3 = CASE DOCUMENT_NO WHEN 'KREQ2' THEN 'Kitchen' ELSE 'Bar' END")
        ' Label KREQ gets heading "Area" for REFERENCE_3, with the two lookup values Bar and
        ' Kitchen; the first search picks Kitchen from them.
        Scalar("INSERT INTO DSDBA.TEXT_FIELDS (DOCUMENT_LABEL, FIELD_NAME, DISPLAY_TYPE, HEADING) VALUES ('KREQ', 'REFERENCE_3', 'LB', 'Area')")
        Scalar("INSERT INTO DSDBA.TEXT_FIELD_LOOKUPS (DOCUMENT_LABEL, FIELD_NAME, VALUE) VALUES ('KREQ', 'REFERENCE_3', 'Bar'), ('KREQ', 'REFERENCE_3', 'Kitchen')")
        gcRWS.AllowAdvancedSearch = "Y"
        Dim astrRefs() As String = Nothing, astrFound() As String = Nothing
        Dim blnRefShown As Boolean

        Using dlg As New DialogAnswerer(
            Function(frm As Form)
                If Not TypeOf frm Is frmSelectReq Then Return False
                frm.BeginInvoke(
                    Sub()
                        Dim cboRef = CType(frm.Controls.Find("cboRef", True)(0), ComboBox)
                        Dim btnSearch = CType(frm.Controls.Find("btnSearch", True)(0), Button)
                        Dim lvw = CType(frm.Controls.Find("lvwDocuments", True)(0), ListView)
                        astrRefs = cboRef.Items.Cast(Of String).ToArray
                        ' Requisitioner and user's ref are emptied so that the search narrows on
                        ' the chosen reference alone.
                        frm.Controls.Find("txtRequisitioner", True)(0).Text = ""
                        frm.Controls.Find("txtUserReference", True)(0).Text = ""
                        CType(frm.Controls.Find("btnMore", True)(0), Button).PerformClick()
                        ' Index 0 is the list's first entry, so index 1 is reference 3. It is
                        ' chosen while no template is set, and the box must still be visible at
                        ' that point.
                        cboRef.SelectedIndex = 1                                    ' reference 3, no template yet
                        blnRefShown = cboRef.Visible
                        CType(frm.Controls.Find("cboTemplates", True)(0), ComboBox).SelectedValue = 10
                        CType(frm.Controls.Find("cboRefValue", True)(0), ComboBox).SelectedItem = "Kitchen"
                        btnSearch.PerformClick()
                        astrFound = lvw.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray
                        ' Pressing More twice hides and then re-shows the extra fields, leaving no
                        ' reference chosen. The search on a typed "Bar" that follows is expected
                        ' to give exactly one "Error searching:" message, which the OK answer
                        ' closes.
                        CType(frm.Controls.Find("btnMore", True)(0), Button).PerformClick()   ' Less, then More: no reference chosen
                        CType(frm.Controls.Find("btnMore", True)(0), Button).PerformClick()
                        frm.Controls.Find("txtRefValue", True)(0).Text = "Bar"
                        btnSearch.PerformClick()
                        ' Setting DialogResult closes the dialog without a choice; ShowSelectReq's
                        ' return value is not checked here.
                        frm.DialogResult = DialogResult.Cancel
                    End Sub)
                Return True
            End Function, DialogAnswerer.Press(DialogResult.OK))
            ShowSelectReq("Edit")
            Assert.That(dlg.Messages, Has.Exactly(1).StartsWith("Error searching:"))
        End Using
        ' The list holds its first entry and then references 3 to 6; references 1 and 2 are left
        ' out.
        Assert.That(astrRefs, [Is].EqualTo({"<?>", "3", "4", "5", "6"}))
        Assert.That(blnRefShown, [Is].True)
        ' Only KREQ2 has REFERENCE_3 set to Kitchen.
        Assert.That(astrFound, [Is].EqualTo({"KREQ2"}))
    End Sub

#End Region

#Region "Edit and Copy"

    ''' <summary>Also the slips: K5 (user's ref) overwritten by reference 5, ValidItem's arguments, the line's unit read
    ''' back from column 21 instead of 20 (eggs by the box here, though the item is bought by each), the typed delivery date.</summary>
    <Test>
    Public Sub EditChangesAQuantityInTheSameDocument()
        ' A single EGGS line of 24 on a BOX unit, priced at 3.
        AddDocument("KREQ100", "Anne Smith", "7", "ZEN001", Date.Today, "EGGS", 24, "BOX", 3)
        Scalar("UPDATE DSDBA.DOCUMENT_ITEMS SET OBJECTS = 'Y'")          ' the line has an attachment
        Dim strPage As String = Nothing
        ' The array's date is expected back as the document's DELIVERY_DATE. Type("1") names the
        ' line for the first Edit press, and Yes and OK answer the confirmations that follow.
        Dim blnDone As Boolean = Run("Edit", "KREQ100", {Format(Date.Today.AddDays(2), "dd/MM/yyyy")},
            Sub(frm)
                Press(frm, "btnNext")
                strPage = Page(frm)
                Tick(frm, "chkGenOnly", False)
                Press(frm, "btnEditItem")
                ' Typing 3 on the BOX line is stored as 36 eaches (3 × 12), as checked below.
                SetText(frm, "txtQty", "3")
                Press(frm, "btnEditItem")
                Press(frm, "btnNext")
                Press(frm, "btnFinish")
            End Sub, Type("1"), DialogAnswerer.Press(DialogResult.Yes), DialogAnswerer.Press(DialogResult.OK))

        Assert.That(blnDone, [Is].True, String.Join(" | ", Messages))
        ' A single Next from where Edit opens must reach the items page.
        Assert.That(strPage, [Is].EqualTo("gbWizItems"))
        Assert.That(Messages, Has.Some.Contains("KREQ100 has been updated"), String.Join(" | ", Messages))
        ' Edit updates the document in place: there is still one document and no new number.
        Assert.That(Scalar("SELECT COUNT(*) FROM DSDBA.DOCUMENTS"), [Is].EqualTo(1))
        Assert.That(Scalar("SELECT QUANTITY FROM DSDBA.DOCUMENT_ITEMS WHERE DOCUMENT_NO = 'KREQ100'"), [Is].EqualTo(36))
        Assert.That(Scalar("SELECT OBJECTS FROM DSDBA.DOCUMENT_ITEMS WHERE DOCUMENT_NO = 'KREQ100'"), [Is].EqualTo("Y"))
        Assert.That(Scalar("SELECT DELIVERY_DATE FROM DSDBA.DOCUMENTS WHERE DOCUMENT_NO = 'KREQ100'"), [Is].EqualTo(Date.Today.AddDays(2)))
        ' 7 is the user's ref KREQ100 was saved with, read back through reference 2.
        Assert.That(gintMyReqNo, [Is].EqualTo(7))
    End Sub

    ''' <summary>Flour (bought by the box of 12) on a line of eaches, and eggs (bought singly) on a line of eaches priced per box.</summary>
    <Test>
    Public Sub EditShowsAFinishedRequisitionAsEnteredAndFinishSavesItUnchanged()
        ' fnStored returns, for FLOUR and then EGGS, the unit, quantity and price of KREQ1's
        ' lines, cast to text by the database so that each column's scale shows.
        Dim fnStored As Func(Of String()) = Function() {"FLOUR", "EGGS"}.Select(Function(strItem) CStr(Scalar("SELECT UOM_CODE + ' ' + CAST(QUANTITY AS VARCHAR)" &
            " + ' @ ' + CAST(PRICE AS VARCHAR) FROM DSDBA.DOCUMENT_ITEMS WHERE DOCUMENT_NO = 'KREQ1' AND ITEM_ID = @p0", strItem))).ToArray
        ' The new requisition becomes KREQ1.
        Run("New", Sub(frm)
                       ToItems(frm)
                       Pick(frm, "cboItems", "FLOUR")
                       ' FLOUR goes on an EA line, so its price of 1.5 is per each.
                       Pick(frm, "cboUoM1", "EA")
                       AddItem(frm, "FLOUR", "24", "1.5")
                       gcRWS.AllowPriceUom = "Y"            ' a price-per unit from here on
                       Pick(frm, "cboItems", "EGGS")
                       Pick(frm, "cboUoM2", "BOX")          ' (the line's unit stays Each)
                       ' With AllowPriceUom on, 2.99 is a price per BOX on a line of eaches.
                       ' Stored per each it becomes 2.99 / 12 = 0.24916667, and 24 of them total
                       ' 5.98.
                       AddItem(frm, "EGGS", "24", "2.99")
                       Press(frm, "btnNext")
                       Press(frm, "btnFinish")
                   End Sub, DialogAnswerer.Press(DialogResult.Yes), DialogAnswerer.Press(DialogResult.OK))
        ' Both lines are stored in eaches: flour 24 at 1.5, and eggs 24 at the per-each price.
        Assert.That(fnStored(), [Is].EqualTo({"EA 24.0000 @ 1.50000000", "EA 24.0000 @ 0.24916667"}), String.Join(" | ", Messages))

        Dim aShown() As Object = Nothing
        Dim strChanged As String = Nothing, strPricedPer As String = Nothing
        gcRWS.AllowPriceUom = "N"                           ' the flour line's unit carries its price again
        Run("Edit", "KREQ1", {Format(Date.Today.AddDays(2), "dd/MM/yyyy")},
            Sub(frm)
                ' Rows 9 and 10 are the two lines, and columns 4, 6 and 8 give quantity, price and
                ' total. They are read before any page changes.
                aShown = {9, 10}.SelectMany(Function(r) {4, 6, 8}.Select(Function(c) Sheet.Cells(r, c).Text)).ToArray
                Press(frm, "btnNext")
                Tick(frm, "chkGenOnly", False)
                Press(frm, "btnEditItem")                   ' the flour line, its price shown as £1.50
                ' Switching the flour line to BOX converts 24 eaches to 2 and 1.50 to 18 (1.50 ×
                ' 12). It is set back to EA before the edit ends, so nothing is saved in boxes.
                Pick(frm, "cboUoM1", "BOX")
                strChanged = Ctl(Of TextBox)(frm, "txtQty").Text & " @ " & Ctl(Of TextBox)(frm, "txtPrice").Text
                Pick(frm, "cboUoM1", "EA")
                Press(frm, "btnEditItem")
                gcRWS.AllowPriceUom = "Y"
                Press(frm, "btnEditItem")                   ' the eggs line, each priced per box
                ' The eggs line reopens with its quantity in EA and its price per BOX, formatted
                ' to two places. Its total is read from the sheet once the edit ends.
                strPricedPer = Ctl(Of TextBox)(frm, "txtQty").Text & " " & Ctl(Of ComboBox)(frm, "cboUoM1").SelectedValue & " @ " &
                    Format(CDbl(Ctl(Of TextBox)(frm, "txtPrice").Text), "0.00") & " per " & Ctl(Of ComboBox)(frm, "cboUoM2").SelectedValue
                Press(frm, "btnEditItem")
                strPricedPer &= " = " & Sheet.Cells(10, 8).Text
                Press(frm, "btnNext")
                Press(frm, "btnFinish")
            End Sub, Type("1"), Type("2"), DialogAnswerer.Press(DialogResult.Yes), DialogAnswerer.Press(DialogResult.OK))

        Assert.That(aShown, [Is].EqualTo({"24", "£1.50", "£36.00", "24", "£2.99", "£5.98"}))
        Assert.That(strChanged, [Is].EqualTo("2 @ 18"), String.Join(" | ", Messages))
        Assert.That(strPricedPer, [Is].EqualTo("24 EA @ 2.99 per BOX = £5.98"))
        Assert.That(Messages, Has.Some.Contains("KREQ1 has been updated"), String.Join(" | ", Messages))
        ' Finishing without changes must leave exactly what the first run stored.
        Assert.That(fnStored(), [Is].EqualTo({"EA 24.0000 @ 1.50000000", "EA 24.0000 @ 0.24916667"}))
    End Sub

    <Test>
    Public Sub CopyMakesANewDocumentWithTheLines()
        ' Two lines on a BOX unit, and the copy must keep both.
        AddDocument("KREQ100", "Anne Smith", "7", "ZEN001", Date.Today, "EGGS", 24, "BOX", 3, "FLOUR", 24, "BOX", 18)
        Dim dblShown, dblLines As Double
        ' The array's first value is expected as the copy's EXT_COMMENTS and its second is a date.
        ' Yes and OK answer the two confirmations.
        Dim blnDone As Boolean = Run("Copy", "KREQ100", {"Copied", Format(Date.Today.AddDays(2), "dd/MM/yyyy")},
            Sub(frm)
                ' The header total in row 4, column 11 is compared below with the sum of the two
                ' line totals and with the saved HOME_NET_VALUE.
                dblShown = Sheet.Cells(4, 11).Value
                dblLines = Sheet.Cells(9, 8).Value + Sheet.Cells(10, 8).Value
                Press(frm, "btnNext")
                Press(frm, "btnNext")
                Press(frm, "btnFinish")
            End Sub, DialogAnswerer.Press(DialogResult.Yes), DialogAnswerer.Press(DialogResult.OK))

        Assert.That(Messages, Has.Some.Contains("has been added"), String.Join(" | ", Messages))
        ' The only other document is the copy, so MAX finds its number.
        Dim strNew As String = CStr(Scalar("SELECT MAX(DOCUMENT_NO) FROM DSDBA.DOCUMENTS WHERE DOCUMENT_NO <> 'KREQ100'"))
        Assert.That(Messages, Has.Some.Contains(strNew & " has been added"), String.Join(" | ", Messages))
        Assert.That(Scalar("SELECT EXT_COMMENTS FROM DSDBA.DOCUMENTS WHERE DOCUMENT_NO = @p0", strNew), [Is].EqualTo("Copied"))
        Assert.That(dblShown, [Is].EqualTo(dblLines).And.GreaterThan(0))
        Assert.That(Scalar("SELECT HOME_NET_VALUE FROM DSDBA.DOCUMENTS WHERE DOCUMENT_NO = @p0", strNew), [Is].EqualTo(dblShown))
        Assert.That(Scalar("SELECT QUANTITY FROM DSDBA.DOCUMENT_ITEMS WHERE DOCUMENT_NO = @p0 AND ITEM_ID = 'EGGS' AND UOM_CODE = 'BOX'", strNew), [Is].EqualTo(24))
        ' The source document keeps its quantity, so Copy leaves KREQ100 unchanged.
        Assert.That(Scalar("SELECT QUANTITY FROM DSDBA.DOCUMENT_ITEMS WHERE DOCUMENT_NO = 'KREQ100'"), [Is].EqualTo(24))
    End Sub

    ''' <summary>Also a second wizard in the session: it starts on Info, and its items are listed without ticking.</summary>
    <Test>
    Public Sub AddItemAmendsTheOpenRequisitionAndSavesItInPlace()
        ' A plain new requisition, KREQ1, is saved first. Deleting its file afterwards shows
        ' whether AddItem writes the workbook again.
        Assert.That(Run("New",
            Sub(frm)
                ToItems(frm)
                AddItem(frm, "FLOUR", "2")
                Press(frm, "btnNext")
                Press(frm, "btnFinish")
            End Sub, DialogAnswerer.Press(DialogResult.Yes)), [Is].True, String.Join(" | ", Messages))
        Dim strFile As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
        File.Delete(strFile)

        Dim strPages As String = Nothing
        ' AddItem starts on the Info page, and Next takes it to the items page. Items are listed
        ' there without chkGenOnly being touched.
        Dim blnDone As Boolean = Run("AddItem",
            Sub(frm)
                strPages = Page(frm)
                Press(frm, "btnNext")
                strPages &= " " & Page(frm)
                Assert.That(Ctl(Of ComboBox)(frm, "cboItems").Items.Count, [Is].GreaterThan(1), "items listed without ticking")
                AddItem(frm, "EGGS", "12")
                Press(frm, "btnNext")
                Press(frm, "btnFinish")
            End Sub, DialogAnswerer.Press(DialogResult.Yes))

        Assert.That(blnDone, [Is].True, String.Join(" | ", Messages))
        Assert.That(strPages, [Is].EqualTo("gbWizInfo gbWizItems"))
        Assert.That(Globals.ThisAddIn.Application.ActiveWorkbook.FullName, [Is].EqualTo(strFile))
        Assert.That(File.Exists(strFile), [Is].True)
        Assert.That({Sheet.Cells(9, 2).Text, Sheet.Cells(10, 1).Text, Sheet.Cells(10, 2).Text, Sheet.Cells(4, 11).Value}, [Is].EqualTo({"FLOUR", "2", "EGGS", 39}))
        Assert.That(Messages, Has.Some.Contains("KREQ1 has been updated"), String.Join(" | ", Messages))
        ' There is one document with two lines: AddItem saved over KREQ1.
        Assert.That(Scalar("SELECT COUNT(*) FROM DSDBA.DOCUMENTS"), [Is].EqualTo(1))
        Assert.That(Scalar("SELECT COUNT(*) FROM DSDBA.DOCUMENT_ITEMS WHERE DOCUMENT_NO = 'KREQ1'"), [Is].EqualTo(2))
    End Sub

#End Region

#Region "Unpriced and task requisitions"

    ''' <summary>Unpriced template 20 (STAFF), tasks on, task 1 "Banquet": 6 eggs and 24 flour (stocked singly, bought by the box).</summary>
    Private Shared Sub AddUnpricedAndTasks()
        ' Template 20 has PRICED set to 'N' and is granted to group STAFF.
        Scalar("INSERT INTO DSDBA.PROTOTYPES (PROTOTYPE_NO, DESCRIPTION, DOCUMENT_LABEL, MODULE, DOCUMENT_TYPE, TEMPLATE_PROTOTYPE, PRICED) VALUES (20, 'Kitchen Unpriced', 'KUNP', 'PU', 'RQ', 'T', 'N')")
        Scalar("INSERT INTO DSDBA.USER_PROTOTYPES (USERGROUP, PROTOTYPE_NO, EDIT_GENERIC_ONLY) VALUES ('STAFF', 20, 'N')")
        Scalar("UPDATE DSDBA.PRW_SETTINGS SET USE_TASKS = 'Y'")
        Scalar("INSERT INTO DSDBA.PRW_TASKS (TASK_ID, DESCRIPTION) VALUES (1, 'Banquet')")
        ' Task 1's items are 6 eggs and 24 flour.
        Scalar("INSERT INTO DSDBA.PRW_TASK_ITEMS (TASK_ID, ITEM_ID, ITEM_QTY) VALUES (1, 'EGGS', 6), (1, 'FLOUR', 24)")
        ' gcRWS is reloaded after the settings and template rows above are written.
        gcRWS.Retrieve()
    End Sub

    ''' <summary>From step 1 (Essentials) of an unpriced requisition to the page after the supplier page.</summary>
    Private Shared Sub UnpricedToAfterSupplier(frm As frmWizard, blnReferences As Boolean)
        Pick(frm, "cboLedgers", "P1")
        Pick(frm, "cboTemplates", 20)
        Pick(frm, "cboDepts", "KIT")
        Tick(frm, "chkShowReferences", blnReferences)
        Press(frm, "btnNext")
        ' Showing references adds one page, so one more Next is needed before the supplier page.
        If blnReferences Then Press(frm, "btnNext")
        Pick(frm, "cboDelAdd", "D1")
        Pick(frm, "cboInvAdd", "I1")
        Ctl(Of DateTimePicker)(frm, "dtpDocDelDate").Value = Date.Today.AddDays(1)
        ' This ends on the page after the supplier page, which is the items page for a plain
        ' unpriced requisition and the tasks page for a task requisition.
        Press(frm, "btnNext")
    End Sub

    <Test>
    Public Sub UnpricedRequisitionWithoutReferencesReachesFinish()
        AddUnpricedAndTasks()
        Dim strPage As String = Nothing
        Dim blnDone As Boolean = Run("New",
            Sub(frm)
                ' The unpriced path is chosen before the first Next.
                Tick(frm, "rbUnpriced")
                Press(frm, "btnNext")
                UnpricedToAfterSupplier(frm, False)
                strPage = Page(frm)
                Tick(frm, "chkGenOnly", False)
                AddItem(frm, "EGGS", "6", "")                ' no price on an unpriced line
                Press(frm, "btnNext")
                Press(frm, "btnFinish")
            End Sub, DialogAnswerer.Press(DialogResult.Yes), DialogAnswerer.Press(DialogResult.OK))

        Assert.That(blnDone, [Is].True, String.Join(" | ", Messages))
        Assert.That(strPage, [Is].EqualTo("gbWizItems"))
        ' The requisition is saved on the unpriced template.
        Assert.That(Scalar("SELECT PROTOTYPE_NO FROM DSDBA.DOCUMENTS"), [Is].EqualTo(20))
        Assert.That(Scalar("SELECT QUANTITY FROM DSDBA.DOCUMENT_ITEMS WHERE ITEM_ID = 'EGGS'"), [Is].EqualTo(6))
    End Sub

    <Test>
    Public Sub TaskRequisitionWithReferencesTakesItsItemsFromTheTask()
        AddUnpricedAndTasks()
        ' The extra EGGS row belongs to company C2. The task must still give a single EGGS line,
        ' making two lines in all.
        Scalar("INSERT INTO DSDBA.MODULE_ITEMS (COMPANY, ITEM_ID, MODULE, DESCRIPTION, NOMINAL) VALUES ('C2', 'EGGS', 'PU', 'Eggs', '4100')")   ' another company's
        Dim strPage As String = Nothing
        Dim blnBack As Boolean
        Dim blnDone As Boolean = Run("New",
            Sub(frm)
                Tick(frm, "chkTask")
                Press(frm, "btnNext")
                UnpricedToAfterSupplier(frm, True)
                strPage = Page(frm)
                ' Back from the tasks page must return to the supplier page, and Next then goes
                ' forward again.
                Press(frm, "btnBack")
                blnBack = Page(frm) = "gbWizSupplier"
                Press(frm, "btnNext")
                Pick(frm, "cboTasks", 1)
                Press(frm, "btnNext")
                Press(frm, "btnFinish")
            End Sub, DialogAnswerer.Press(DialogResult.Yes), DialogAnswerer.Press(DialogResult.OK))

        Assert.That(blnDone, [Is].True, String.Join(" | ", Messages))
        Assert.That(strPage, [Is].EqualTo("gbWizTasks"))
        Assert.That(blnBack, [Is].True)
        Assert.That(Scalar("SELECT COUNT(*) FROM DSDBA.DOCUMENT_ITEMS"), [Is].EqualTo(2))
        Assert.That(Scalar("SELECT QUANTITY FROM DSDBA.DOCUMENT_ITEMS WHERE ITEM_ID = 'EGGS'"), [Is].EqualTo(6))
        ' Flour's 24 eaches show on the sheet as 2 "Box of 12".
        Assert.That(Sheet.Cells(10, 2).Text & " " & Sheet.Cells(10, 4).Text & " " & Sheet.Cells(10, 5).Text, [Is].EqualTo("FLOUR 2 Box of 12"))
    End Sub

#End Region

#Region "Stores transfer"

    <Test>
    Public Sub StoresTransferMakesAStockTransferAtAveragePrices()
        ' Transfers are switched on, and template 30 is set up in module ST with type TF. Location
        ' MAIN gets CELLAR and KITCHEN, and FLOUR becomes a stock item in group 5 with an average
        ' price of 0.5.
        Scalar("UPDATE DSDBA.PRW_SETTINGS SET USE_TRANSFERS = 'Y'")
        Scalar("INSERT INTO DSDBA.PROTOTYPES (PROTOTYPE_NO, DESCRIPTION, DOCUMENT_LABEL, MODULE, DOCUMENT_TYPE, TEMPLATE_PROTOTYPE, PRICED) VALUES (30, 'Stores Transfer', 'KTFR', 'ST', 'TF', 'T', 'N')")
        Scalar("INSERT INTO DSDBA.USER_PROTOTYPES (USERGROUP, PROTOTYPE_NO, EDIT_GENERIC_ONLY) VALUES ('STAFF', 30, 'N')")
        Scalar("INSERT INTO DSDBA.LOCATIONS (LOCATION, DESCRIPTION) VALUES ('MAIN', 'Main Stores')")
        Scalar("INSERT INTO DSDBA.SUBLOCATIONS (LOCATION, SUBLOCATION, DESCRIPTION) VALUES ('MAIN', 'CELLAR', 'Cellar'), ('MAIN', 'KITCHEN', 'Kitchen')")
        Scalar("INSERT INTO DSDBA.ITEM_GROUPS (COMPANY, GROUP_ID, MODULE, GROUP_LEVEL, PARENT_GROUP_ID, DESCRIPTION) VALUES ('C1', 5, 'ST', 1, NULL, 'Dry goods')")
        Scalar("UPDATE DSDBA.ITEMS SET STOCK_ITEM = 'Y', AVERAGE_PRICE = 0.5 WHERE ITEM_ID = 'FLOUR'")
        Scalar("INSERT INTO DSDBA.MODULE_ITEMS (COMPANY, ITEM_ID, MODULE, DESCRIPTION, GROUP_ID, NOMINAL) VALUES ('C1', 'FLOUR', 'ST', 'Plain flour', 5, '4000')")
        gcRWS.Retrieve()

        Dim blnDone As Boolean = Run("New",
            Sub(frm)
                Tick(frm, "rbTransfer")
                Press(frm, "btnNext")
                Pick(frm, "cboTemplates", 30)
                Pick(frm, "cboMainLoc", "MAIN")
                Pick(frm, "cboLocFrom", "CELLAR")
                Pick(frm, "cboLocTo", "KITCHEN")
                Pick(frm, "cboDepts", "KIT")
                Press(frm, "btnNext")
                Pick(frm, "lstTransferGroups1", 5)
                Pick(frm, "lstTransferItems", "FLOUR")
                SetText(frm, "txtQtyTF", "10")
                ' Adds 10 flour, to move from CELLAR to KITCHEN.
                Press(frm, "cmdAddItem2")
                Press(frm, "btnNext")
                Press(frm, "btnFinish")
            End Sub, DialogAnswerer.Press(DialogResult.OK))

        Assert.That(blnDone, [Is].True, String.Join(" | ", Messages))
        Assert.That(Messages, Has.Some.Contains("Stock transfer KTFR1 has been added"), String.Join(" | ", Messages))
        Assert.That(Scalar("SELECT DOCUMENT_TYPE FROM DSDBA.DOCUMENTS WHERE DOCUMENT_NO = 'KTFR1'"), [Is].EqualTo("TF"))
        Assert.That(Scalar("SELECT EXT_COMMENTS FROM DSDBA.DOCUMENTS WHERE DOCUMENT_NO = 'KTFR1'"), Does.Contain("from CELLAR to KITCHEN"))
        ' The line is valued at the average price: 10 × 0.5 = 5.
        Assert.That(Scalar("SELECT QUANTITY * PRICE FROM DSDBA.DOCUMENT_ITEMS WHERE DOCUMENT_NO = 'KTFR1' AND ITEM_ID = 'FLOUR'"), [Is].EqualTo(5))

        Dim strSecond As String = Nothing      ' the next transfer: its remembered template is chosen before the locations are listed
        Run("New", Sub(frm)
                       Tick(frm, "rbTransfer")
                       Press(frm, "btnNext")
                       ' The second run stops on the essentials page with MAIN and KITCHEN already
                       ' filled in, and is then cancelled.
                       strSecond = Page(frm) & " " & Ctl(Of ComboBox)(frm, "cboMainLoc").SelectedValue & " " & Ctl(Of ComboBox)(frm, "cboLocTo").SelectedValue
                       Press(frm, "btnCancel")
                   End Sub, DialogAnswerer.Press(DialogResult.Yes))
        Assert.That(strSecond, [Is].EqualTo("gbWizEssentials MAIN KITCHEN"))
    End Sub

#End Region

End Class
