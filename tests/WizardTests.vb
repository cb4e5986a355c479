Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>The requisition wizard: a new priced requisition from the ribbon's path to a saved workbook, and the rules it rests on.</summary>
<TestFixture>
Public Class WizardTests

    <SetUp>
    Public Sub FreshDataAndLogon()
        InsertReferenceData()
        StartAndLogOn()
    End Sub

    <TearDown>
    Public Sub LogOff()
        If gdl IsNot Nothing Then DisconnectFromDatabase()
    End Sub

    <Test>
    Public Sub NewPricedRequisitionIsWrittenAndSaved()
        Dim strTotal As String = Nothing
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
                strTotal = Ctl(Of TextBox)(frm, "txtRunTot").Text
                Press(frm, "btnNext")
                Press(frm, "btnFinish")                     ' No: leave it in Excel
            End Sub,
            Choose("EGGS"), Type("1"), DialogAnswerer.Press(DialogResult.Yes), Type("2"), DialogAnswerer.Press(DialogResult.No))

        Assert.That(Messages, Has.Count.EqualTo(2), String.Join(" | ", Messages))
        Assert.That(blnDone, [Is].True)
        Assert.That(strTotal, [Is].EqualTo("£54.00"))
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
        End With
        Dim wb As Excel.Workbook = Globals.ThisAddIn.Application.ActiveWorkbook
        Assert.That(File.Exists(wb.FullName), [Is].True)
        Assert.That(Path.GetDirectoryName(wb.FullName) & Path.DirectorySeparatorChar, [Is].EqualTo(gcRWUO.RequisitionOutputFolder))
        Assert.That(wb.Name, Does.StartWith("Requisition Number 2"))
        Assert.That(Globals.Ribbons.ribMain.btnSave.Enabled, [Is].True)
        Assert.That(gcRWUO.LastPersonalRequisitionRef, [Is].EqualTo(2))
    End Sub

End Class
