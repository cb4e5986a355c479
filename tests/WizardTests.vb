Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>The requisition wizard: a new priced requisition from the ribbon's path to a saved workbook, and the rules it rests on.</summary>
<TestFixture>
Public Class WizardTests

    ''' <summary>
    ''' Each test starts from fresh reference data and a new logon. No setting is changed before
    ''' logon here.
    ''' </summary>
    <SetUp>
    Public Sub FreshDataAndLogon()
        InsertReferenceData()
        StartAndLogOn()
    End Sub

    <TearDown>
    Public Sub LogOff()
        ' Disconnects only when a connection exists, so teardown does not act on a session that
        ' was never opened.
        If gdl IsNot Nothing Then DisconnectFromDatabase()
    End Sub

    <Test>
    Public Sub NewPricedRequisitionIsWrittenAndSaved()
        Dim strTotal As String = Nothing
        ' The answers are used in order: Choose picks EGGS in the search dialog and Type("1")
        ' names the line to edit. Yes confirms the delete, Type("2") names the line to delete, and
        ' No is the answer given at Finish.
        Dim blnDone As Boolean = Run("New",
            Sub(frm)
                ToItems(frm)
                AddItem(frm, "FLOUR", "2")                  ' 2 boxes at 18.00
                Press(frm, "btnSearch")                     ' EGGS chosen in the search dialog
                SetText(frm, "txtQty", "12")
                Press(frm, "btnAddItem")                    ' 12 at 0.25
                Press(frm, "btnEditItem")                   ' line 1 ...
                SetText(frm, "txtQty", "3")
                Press(frm, "btnEditItem")                   ' ... now 3 boxes
                Press(frm, "btnDeleteItem")                 ' line 2 goes
                ' The total is read before Next: 3 boxes at 18 = 54, now that the eggs line is
                ' gone.
                strTotal = Ctl(Of TextBox)(frm, "txtRunTot").Text
                Press(frm, "btnNext")
                Tick(frm, "chkShowPrintOptions")
                Press(frm, "btnFinish")                     ' No: leave it in Excel
            End Sub,
            Choose("EGGS"), Type("1"), DialogAnswerer.Press(DialogResult.Yes), Type("2"), DialogAnswerer.Press(DialogResult.No))

        ' Only two message boxes appear in the whole run.
        Assert.That(Messages, Has.Count.EqualTo(2), String.Join(" | ", Messages))
        Assert.That(blnDone, [Is].True)
        Assert.That(strTotal, [Is].EqualTo("£54.00"))
        ' The header cells hold the ledger and supplier, the department, the delivery and invoice
        ' addresses, and a delivery date one day ahead. Column 11 below them holds the total 54
        ' and then 2.
        With Sheet
            Assert.That(.Name, [Is].EqualTo("Purchase Requisition"))
            Assert.That(.Cells(2, 8).Text, [Is].EqualTo("P1: ZEN001"))
            Assert.That(.Cells(3, 5).Text, [Is].EqualTo("KIT"))
            Assert.That(.Cells(5, 5).Text & .Cells(6, 5).Text, [Is].EqualTo("D1I1"))
            Assert.That(.Cells(3, 11).Text, [Is].EqualTo(Format(Date.Today.AddDays(1), "dd/MM/yyyy")))
            Assert.That(.Cells(4, 11).Value, [Is].EqualTo(54))
            Assert.That(.Cells(5, 11).Value, [Is].EqualTo(2))
            Assert.That({ .Cells(9, 1).Text, .Cells(9, 2).Text, .Cells(9, 4).Text, .Cells(9, 8).Value}, [Is].EqualTo({"1", "FLOUR", "3", 54}))
            Assert.That(.Cells(10, 1).Text, [Is].Empty)
            Assert.That(.Cells.SpecialCells(Excel.XlCellType.xlCellTypeLastCell).Row, [Is].EqualTo(9))
        End With
        Dim wb As Excel.Workbook = Globals.ThisAddIn.Application.ActiveWorkbook
        Assert.That(File.Exists(wb.FullName), [Is].True)
        ' The workbook must be in the output folder and named from requisition number 2. A3 paper
        ' and a print dialog entry are expected after ticking chkShowPrintOptions.
        Assert.That(Path.GetDirectoryName(wb.FullName) & Path.DirectorySeparatorChar, [Is].EqualTo(gcRWUO.RequisitionOutputFolder))
        Assert.That(wb.Name, Does.StartWith("Requisition Number 2"))
        Assert.That(Sheet.PageSetup.PaperSize, [Is].EqualTo(Excel.XlPaperSize.xlPaperA3))
        Assert.That(Globals.ThisAddIn.Application.PrintLog, Has.Some.StartsWith("xlDialogPrint"))
        Assert.That(Globals.Ribbons.ribMain.btnSave.Enabled, [Is].True)
        Assert.That(gcRWUO.LastPersonalRequisitionRef, [Is].EqualTo(2))

        ' After the file is deleted, the ribbon's Save must write it again.
        File.Delete(wb.FullName)
        Globals.Ribbons.ribMain.btnSave.PerformClick()
        Assert.That(File.Exists(wb.FullName), [Is].True)
    End Sub

    <Test>
    Public Sub CancelAnsweredNoKeepsTheWizardAndYesDiscardsTheSheet()
        Dim blnOpenAfterNo As Boolean
        Dim strPageAfterNext As String = Nothing
        Dim blnDone As Boolean = Run("New",
            Sub(frm)
                ToItems(frm)
                AddItem(frm, "FLOUR", "2")
                ' Later runs the remaining steps after 1500 ms, outside this callback, so they act
                ' on the wizard once the No answer has returned.
                Press(frm, "btnCancel")                     ' No
                DialogAnswerer.Later(Sub()
                                         blnOpenAfterNo = frm.Visible
                                         Press(frm, "btnNext")       ' carries on from the items page
                                         strPageAfterNext = Page(frm) & " " & Sheet.Cells(9, 2).Text
                                         Press(frm, "btnCancel")     ' Yes
                                     End Sub, 1500)
            End Sub,
            DialogAnswerer.Press(DialogResult.No), DialogAnswerer.Press(DialogResult.Yes))

        ' Both Cancel presses ask the same question.
        Assert.That(Messages, Has.Count.EqualTo(2).And.All.StartsWith("Are you sure you want to cancel this requisition?"))
        Assert.That(blnOpenAfterNo, [Is].True)
        Assert.That(strPageAfterNext, [Is].EqualTo("gbWizComplete FLOUR"))
        ' Answering Yes discards everything: Run reports False and the requisition sheet is gone.
        Assert.That(blnDone, [Is].False)
        Assert.That(IsPurchaseReqPresent(), [Is].False)
    End Sub

    <Test>
    Public Sub CancelWithAnotherSheetActiveKeepsTheSheetsAndTurnsAlertsBackOn()
        Run("New",
            Sub(frm)
                ToItems(frm)
                ' Adding a worksheet makes it the active one, so the requisition sheet is not
                ' active when Cancel is pressed.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add()
                Press(frm, "btnCancel")
            End Sub, DialogAnswerer.Press(DialogResult.Yes))

        Assert.That(IsPurchaseReqPresent(), [Is].True)
        ' Excel alerts must be on again after the cancel.
        Assert.That(Globals.ThisAddIn.Application.DisplayAlerts, [Is].True)
    End Sub

    ''' <summary>Lines that can't be edited or deleted: the sheet, the total and the next line stay as they were.</summary>
    <Test>
    Public Sub EditOrDeleteOfALineThatCannotBeTakenLeavesTheRequisitionAsItWas()
        Dim strAfter As New List(Of String)
        Run("New",
            Sub(frm)
                ToItems(frm)
                Dim dtpLineDate As DateTimePicker = Ctl(Of DateTimePicker)(frm, "dtpItemDelDate")
                dtpLineDate.Checked = True
                ' The 25th of next month cannot be read month-first, since there is no month 25.
                dtpLineDate.Value = New Date(Date.Today.Year, Date.Today.Month, 25).AddMonths(1)
                AddItem(frm, "FLOUR", "2")                  ' 36.00, delivered on the 25th
                Dim ciSheet As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
                ' The culture is swapped only around the Edit press and restored straight after,
                ' so later steps read dates as before.
                Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")   ' the line's date is unreadable month-first
                Press(frm, "btnEditItem")
                Threading.Thread.CurrentThread.CurrentCulture = ciSheet
                ' The eggs line is added without a date.
                dtpLineDate.Checked = False
                AddItem(frm, "EGGS", "4")                   ' 4 at 0.25
                ' £37.00 is 36 for the two flour boxes plus 4 at 0.25. The button still reads
                ' "Edit", so the failed edit left no line open.
                strAfter.Add(Ctl(Of TextBox)(frm, "txtRunTot").Text & " " & Sheet.Cells(9, 2).Text & " " & Sheet.Cells(10, 2).Text & " " & Ctl(Of Button)(frm, "btnEditItem").Text)
                ' Each delete is confirmed with Yes and then given a line, "two" and then "0", and
                ' both are refused.
                Press(frm, "btnDeleteItem")                 ' "two"
                Press(frm, "btnDeleteItem")                 ' 0, the headings' row
                ' Row 8 holds the headings, and it and both lines survive.
                strAfter.Add(Sheet.Cells(8, 2).Text & " " & Sheet.Cells(9, 2).Text & " " & Sheet.Cells(10, 2).Text)
                Press(frm, "btnCancel")
            End Sub,
            Type("1"), DialogAnswerer.Press(DialogResult.OK),
            DialogAnswerer.Press(DialogResult.Yes), Type("two"), DialogAnswerer.Press(DialogResult.OK),
            DialogAnswerer.Press(DialogResult.Yes), Type("0"), DialogAnswerer.Press(DialogResult.OK),
            DialogAnswerer.Press(DialogResult.Yes))

        ' Confirmation prompts are filtered out, leaving the three refusals in order.
        Assert.That(Messages.Where(Function(m) Not m.StartsWith("This will delete") AndAlso Not m.StartsWith("Are you sure")), [Is].EqualTo({
            "Can't retrieve item for editing. The item on this line might not be in the items drop-down for some reason.",
            "There is nothing to delete on Line two",
            "There is nothing to delete on Line 0"}), String.Join(" | ", Messages) & " / " & String.Join(" / ", strAfter))
        Assert.That(strAfter, [Is].EqualTo({"£37.00 FLOUR EGGS Edit", "Item FLOUR EGGS"}))
    End Sub

    <Test>
    Public Sub SupplierItemsOfStatusListedAreOffered()
        ' Item options are switched on and no account item is preferred.
        Scalar("UPDATE DSDBA.PRW_SETTINGS SET USE_ITEM_OPTIONS = 'Y'")
        Scalar("UPDATE DSDBA.ACCOUNT_ITEMS SET PREFERENCE = NULL")
        gcRWS.Retrieve()
        Dim astrItems() As String = Nothing
        Run("New",
            Sub(frm)
                Tick(frm, "chkSuppItems")                   ' the supplier page's choices, made ahead
                Pick(frm, "cboItemStatus", "LISTED")
                ToItems(frm)
                ' The CODE column is read straight from the items box's DataTable.
                astrItems = CType(Ctl(Of ComboBox)(frm, "cboItems").DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("CODE"))).ToArray
                Press(frm, "btnCancel")
            End Sub, DialogAnswerer.Press(DialogResult.Yes))

        ' A blank first row is followed by EGGS alone.
        Assert.That(astrItems, [Is].EqualTo({"", "EGGS"}), String.Join(" | ", Messages))
    End Sub

    <Test>
    Public Sub StepChecksStopWithTheirMessages()
        Dim strAccount As String = Nothing, strPage As String = Nothing
        Run("New",
            Sub(frm)
                ToSupplier(frm)
                ' Next without a supplier gives the first message. The name search for "Zenith"
                ' then fills in ZEN001, which is checked below from the sheet.
                Press(frm, "btnNext")                       ' no supplier
                Tick(frm, "rbFindName")
                SetText(frm, "txtFindAC", "Zenith")
                Press(frm, "btnBack")                       ' back to essentials with the supplier chosen ...
                Press(frm, "btnNext")
                strPage = Page(frm)                         ' ... and on to the supplier page again
                Pick(frm, "cboDelAdd", "D1")
                Pick(frm, "cboInvAdd", "I1")
                ' Yesterday is refused and today is accepted.
                Ctl(Of DateTimePicker)(frm, "dtpDocDelDate").Value = Date.Today.AddDays(-1)
                Press(frm, "btnNext")                       ' date before today
                Ctl(Of DateTimePicker)(frm, "dtpDocDelDate").Value = Date.Today
                Press(frm, "btnNext")
                Tick(frm, "chkGenOnly", False)
                Press(frm, "btnNext")                       ' no items
                Pick(frm, "cboItems", "FLOUR")
                ' 101 characters is one more than the 100 allowed.
                SetText(frm, "txtDescription", New String("x"c, 101))
                SetText(frm, "txtQty", "1")
                Press(frm, "btnAddItem")                    ' description too long
                strAccount = Sheet.Cells(2, 8).Text
                Press(frm, "btnCancel")
            End Sub,
            DialogAnswerer.Press(DialogResult.OK), DialogAnswerer.Press(DialogResult.OK), DialogAnswerer.Press(DialogResult.OK),
            DialogAnswerer.Press(DialogResult.OK), DialogAnswerer.Press(DialogResult.Yes))

        ' The first four messages, one for each refused step, in order.
        Assert.That(Messages.Take(4), [Is].EqualTo({
            "You must select a supplier.",
            "Your delivery date cannot be in the past!" & vbCrLf & "Please make the delivery date today or later.",
            "You must add at least one item to this requisition!",
            "Description can only be 100 characters long."}))
        Assert.That(strAccount, [Is].EqualTo("P1: ZEN001"))
        Assert.That(strPage, [Is].EqualTo("gbWizSupplier"))
    End Sub

    <Test>
    Public Sub ItemCodingIsCompletedFromMasksAndCheckedBeforeAdding()
        ' KIT01 exists and allows input, so the mask m01 can complete to it for department KIT.
        Scalar("INSERT INTO SQSDBA.M_NOMINAL (COMPANYCODE, NOMINAL, TITLE, INPUTALLOWED, LEDGER) VALUES ('C1', 'KIT01', 'Kitchen costs', 'Y', NULL)")
        Scalar("INSERT INTO DSDBA.ITEMS (COMPANY, ITEM_ID, STATUS, STOCK_ITEM, GENERIC_ITEM, PURCH_UOM) VALUES ('C1', 'SALT', 'A', 'N', 'N', 'EA'), ('C1', 'OIL', 'A', 'N', 'N', 'EA'), ('C1', 'ODD', 'A', 'N', 'N', 'EA')")
        ' Three items with nominal masks m01, 40nn and 9999, each priced at 1.
        Scalar("INSERT INTO DSDBA.MODULE_ITEMS (COMPANY, ITEM_ID, MODULE, DESCRIPTION, NOMINAL, STANDARD_PRICE) VALUES ('C1', 'SALT', 'PU', 'Salt', 'm01', 1), ('C1', 'OIL', 'PU', 'Oil', '40nn', 1), ('C1', 'ODD', 'PU', 'Odd', '9999', 1)")
        Dim strNominals As New List(Of String)
        ' Choose("4000") answers the search list opened for OIL's mask.
        Run("New",
            Sub(frm)
                ToItems(frm)
                Pick(frm, "cboItems", "SALT")               ' m = department
                strNominals.Add(Ctl(Of TextBox)(frm, "txtNominal").Text)
                Pick(frm, "cboItems", "OIL")                ' n = any run: chosen from the search list
                strNominals.Add(Ctl(Of TextBox)(frm, "txtNominal").Text)
                Pick(frm, "cboItems", "ODD")                ' no such nominal: item cleared
                strNominals.Add(Ctl(Of TextBox)(frm, "txtNominal").Text & "|" & Ctl(Of ComboBox)(frm, "cboItems").SelectedIndex)
                ' Each coding is refused in turn, matching the five messages: 4999 invalid, 4900
                ' non-posting, 4000 with ZEN001 unnecessary, 4100 missing its account, and 4100
                ' with OLD001 non-posting.
                For Each astrCoding In {({"FLOUR", "4999", ""}), ({"FLOUR", "4900", ""}), ({"FLOUR", "4000", "ZEN001"}), ({"EGGS", "4100", ""}), ({"EGGS", "4100", "OLD001"})}
                    Pick(frm, "cboItems", astrCoding(0))
                    SetText(frm, "txtNominal", astrCoding(1))
                    SetText(frm, "txt1Acc", astrCoding(2))
                    SetText(frm, "txtQty", "1")
                    Press(frm, "btnAddItem")
                Next
                strNominals.Add(Sheet.Cells(9, 1).Text)
                Press(frm, "btnCancel")
            End Sub,
            Choose("4000"), DialogAnswerer.Press(DialogResult.OK))

        ' SALT gives KIT01 and OIL gives 4000. ODD leaves the nominal empty with the item box back
        ' at index 0, and row 9 gets no line.
        Assert.That(strNominals, [Is].EqualTo({"KIT01", "4000", "|0", ""}))
        Assert.That(Messages(0), Does.StartWith("Your item can't be added because the" & vbNewLine & "expense code" & vbNewLine))
        Assert.That(Messages.Skip(1).Take(5).Select(Function(m) m.Split(vbNewLine.ToCharArray)(0)), [Is].EqualTo({
            "Your item can't be added because of an Invalid Nominal",
            "Your item can't be added because of a Non-posting Nominal",
            "Your item can't be added because of an Unnecessary Account",
            "Your item can't be added because of a Missing Account",
            "Your item can't be added because of a Non-posting Account"}))
    End Sub

    <Test>
    Public Sub ChangingTheUnitConvertsQuantityAndPrice()
        ' A KG unit, plus an EGGS item for company C2 bought in KG.
        Scalar("INSERT INTO DSDBA.UNITS_OF_MEASURE (UOM_CODE, SYMBOL, DESCRIPTION, GROUP_CODE, CONV_FACTOR) VALUES ('KG', 'kg', 'Kilogram', 'WT', 1)")
        Scalar("INSERT INTO DSDBA.ITEMS (COMPANY, ITEM_ID, STATUS, STOCK_ITEM, GENERIC_ITEM, PURCH_UOM) VALUES ('C2', 'EGGS', 'A', 'N', 'N', 'KG')")   ' another company's
        Dim strAfter As New List(Of String)
        Run("New",
            Sub(frm)
                ToItems(frm)
                Pick(frm, "cboItems", "FLOUR")
                SetText(frm, "txtQty", "2")
                ' 2 boxes become 24 eaches and 18 becomes 1.5 (18 / 12); going back to BOX gives 2
                ' @ 18 again.
                Pick(frm, "cboUoM1", "EA")                  ' boxes of 12 to each
                strAfter.Add(Ctl(Of TextBox)(frm, "txtQty").Text & " @ " & Ctl(Of TextBox)(frm, "txtPrice").Text)
                Pick(frm, "cboUoM1", "BOX")                 ' and back
                strAfter.Add(Ctl(Of TextBox)(frm, "txtQty").Text & " @ " & Ctl(Of TextBox)(frm, "txtPrice").Text)
                ' EGGS keeps the typed 2 but takes its own 0.25, not the C2 row's KG unit.
                Pick(frm, "cboItems", "EGGS")               ' another item starts from its own unit and price
                strAfter.Add(Ctl(Of TextBox)(frm, "txtQty").Text & " @ " & Ctl(Of TextBox)(frm, "txtPrice").Text)
                Pick(frm, "cboItems", "FLOUR")
                Pick(frm, "cboUoM1", "EA")
                Press(frm, "btnAddItem")
                ' 24 Each at 1.5 gives 36 on the sheet.
                strAfter.Add(Sheet.Cells(9, 4).Text & " " & Sheet.Cells(9, 5).Text & " = " & Sheet.Cells(9, 8).Text)
                Press(frm, "btnEditItem")                   ' the line's unit changed while editing
                Pick(frm, "cboUoM1", "BOX")
                strAfter.Add(Ctl(Of TextBox)(frm, "txtQty").Text & " @ " & Ctl(Of TextBox)(frm, "txtPrice").Text)
                Press(frm, "btnCancel")
            End Sub,
            Type("1"), DialogAnswerer.Press(DialogResult.Yes))

        Assert.That(strAfter, [Is].EqualTo({"24 @ 1.5", "2 @ 18", "2 @ 0.25", "24 Each = 36", "2 @ 18"}))
    End Sub

End Class
