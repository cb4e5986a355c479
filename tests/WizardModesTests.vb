''' <summary>The other ways into and through the wizard: select a requisition, Edit, Copy, Add item,
''' unpriced and task requisitions, stores transfers; and the slips that gave wrong results.</summary>
<TestFixture>
Public Class WizardModesTests

    <SetUp>
    Public Sub FreshDataAndLogon()
        ' The add-in writes and reads its dates as dd/MM/yyyy, as its users do.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
        InsertReferenceData()
        Scalar("UPDATE DSDBA.PRW_SETTINGS SET REF_FOR_USER_REF = '2'")
        StartAndLogOn()
    End Sub

    <TearDown>
    Public Sub LogOff()
        If gdl IsNot Nothing Then DisconnectFromDatabase()
    End Sub

    ''' <summary>A saved requisition of template 10 (KIT, D1 / I1): requisitioner (reference 1), user's ref (reference 2),
    ''' supplier, date, then lines as (item, quantity, unit, price), delivered the next day, coded as the item.</summary>
    Private Shared Sub AddDocument(strDocNo As String, strRequisitioner As String, strUserRef As String, strAccount As String, dtDate As Date, ParamArray aLines() As Object)
        Scalar("INSERT INTO DSDBA.DOCUMENTS (DOCUMENT_NO, COMPANY, DOCUMENT_TYPE, STATUS, PROTOTYPE_NO, DOCUMENT_DATE, LEDGER, ACCOUNT, ACCOUNT_TITLE, DEPARTMENT, DEL_ADDRESS_ID, INV_ADDRESS_ID, REFERENCE_1, REFERENCE_2) VALUES (@p0, 'C1', 'RQ', 'UA', 10, @p1, 'P1', @p2, @p3, 'KIT', 'D1', 'I1', @p4, @p5)",
               strDocNo, dtDate, strAccount, strAccount & " title", strRequisitioner, strUserRef)
        For i As Integer = 0 To aLines.Length - 1 Step 4
            Scalar("INSERT INTO DSDBA.DOCUMENT_ITEMS (COMPANY, DOCUMENT_NO, ITEM_ID, REPLICA_ITEM_SEQ, LINE_NO, DESCRIPTION, QUANTITY, UOM_CODE, PRICE, DELIVERY_DATE, NOMINAL, ACCOUNT) VALUES ('C1', @p0, @p1, 0, @p2, @p7, @p3, @p4, @p5, @p6, (SELECT NOMINAL FROM DSDBA.MODULE_ITEMS WHERE ITEM_ID = @p8 AND MODULE = 'PU'), (SELECT NULLIF(ACCOUNT, '') FROM DSDBA.MODULE_ITEMS WHERE ITEM_ID = @p9 AND MODULE = 'PU'))",
                   strDocNo, aLines(i), i \ 4 + 1, aLines(i + 1), aLines(i + 2), aLines(i + 3), dtDate.AddDays(1), aLines(i), aLines(i), aLines(i))
        Next
    End Sub

    Private Shared mexScript As Exception

    ''' <summary>WizardDriver.Run for a mode that works on a saved document: the answers in turn, one of them Wizard(script).</summary>
    Private Shared Function RunOn(strMode As String, strDocumentNo As String, ParamArray answers() As Func(Of Form, Boolean)) As Boolean
        mexScript = Nothing
        Messages.Clear()
        Using dlg As New DialogAnswerer(answers)
            RunOn = ShowWizardForm(strMode, strDocumentNo)
            Messages.AddRange(dlg.Messages)
        End Using
        If mexScript IsNot Nothing Then Throw New Exception("Wizard script failed; messages: " & String.Join(" | ", Messages), mexScript)
    End Function

    ''' <summary>The answer that runs the script on the wizard once it shows.</summary>
    Private Shared Function Wizard(script As Action(Of frmWizard)) As Func(Of Form, Boolean)
        Return Function(frm As Form)
                   If TypeOf frm IsNot frmWizard Then Return False
                   frm.BeginInvoke(Sub()
                                       Try
                                           script(CType(frm, frmWizard))
                                       Catch ex As Exception
                                           mexScript = ex
                                           frm.DialogResult = DialogResult.Abort
                                       End Try
                                   End Sub)
                   Return True
               End Function
    End Function

    Private Shared Function Doc(strSQL As String, ParamArray objValues() As Object) As Object
        Return Scalar(strSQL, objValues)
    End Function

#Region "Select Requisition"

    <Test>
    Public Sub SelectDialogFindsByRequisitionerUserRefAndSupplierAndListsTheLines()
        AddDocument("KREQ1", "Anne Smith", "7", "ZEN001", Date.Today, "FLOUR", 24, "BOX", 1.5, "EGGS", 3, "EA", 0.25)
        AddDocument("KREQ2", "Anne Smith", "8", "ZEN001", Date.Today)
        AddDocument("KREQ3", "Bob Jones", "7", "ZEN001", Date.Today)
        AddDocument("KREQ4", "Anne Smith", "7", "ACM001", Date.Today)
        AddDocument("KREQ5", "Anne Smith", "7", "ZEN001", Date.Today.AddMonths(-3))
        Dim astrFound() As String = Nothing
        Dim astrLines() As String = Nothing

        Using dlg As New DialogAnswerer(
            Function(frm As Form)
                If Not TypeOf frm Is frmSelectReq Then Return False
                frm.BeginInvoke(
                    Sub()
                        frm.Controls.Find("txtRequisitioner", True)(0).Text = "Anne Smith"
                        frm.Controls.Find("txtUserReference", True)(0).Text = "7"
                        ssControls.SetComboValueFromColumn(CType(frm.Controls.Find("cboSupplier", True)(0), ComboBox), 1, "ZEN001", False)
                        frm.Controls.Find("txtDatesFrom", True)(0).Text = Format(Date.Today.AddDays(-7), "dd/MM/yyyy")
                        CType(frm.Controls.Find("btnSearch", True)(0), Button).PerformClick()
                        Dim lvw = CType(frm.Controls.Find("lvwDocuments", True)(0), ListView)
                        astrFound = lvw.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray
                        If astrFound.Length > 0 Then lvw.Items(0).Selected = True
                        astrLines = CType(frm.Controls.Find("lvwDocItems", True)(0), ListView).Items.Cast(Of ListViewItem).Select(Function(i) i.Text & " " & CDbl(i.SubItems(1).Text) & " " & i.SubItems(2).Text).ToArray
                        CType(frm.Controls.Find("btnOK", True)(0), Button).PerformClick()
                    End Sub)
                Return True
            End Function)
            Assert.That(ShowSelectReq("Edit"), [Is].EqualTo("KREQ1"), String.Join("|", dlg.Messages))
        End Using
        Assert.That(astrFound, [Is].EqualTo({"KREQ1"}))
        Assert.That(astrLines, [Is].EqualTo({"EGGS 3 Each", "FLOUR 2 Box of 12"}))
    End Sub

#End Region

#Region "Edit and Copy"

    ''' <summary>Also the slips: K5 (user's ref) overwritten by reference 5, ValidItem's arguments, the line's unit read
    ''' back from column 21 instead of 20 (eggs by the box here, though the item is bought by each).</summary>
    <Test>
    Public Sub EditChangesAQuantityInTheSameDocument()
        AddDocument("KREQ1", "Anne Smith", "7", "ZEN001", Date.Today, "EGGS", 24, "BOX", 3)
        Dim strPage As String = Nothing
        Dim blnDone As Boolean = RunOn("Edit", "KREQ1", Type(Format(Date.Today.AddDays(2), "dd/MM/yyyy")), Wizard(
            Sub(frm)
                Press(frm, "btnNext")
                strPage = Page(frm)
                Tick(frm, "chkGenOnly", False)
                Press(frm, "btnEditItem")
                SetText(frm, "txtQty", "3")
                Press(frm, "btnEditItem")
                Press(frm, "btnNext")
                Press(frm, "btnFinish")
            End Sub), Type("1"), DialogAnswerer.Press(DialogResult.Yes), DialogAnswerer.Press(DialogResult.OK))

        Assert.That(blnDone, [Is].True, String.Join(" | ", Messages))
        Assert.That(strPage, [Is].EqualTo("gbWizItems"))
        Assert.That(Messages, Has.Some.Contains("KREQ1 has been updated"), String.Join(" | ", Messages))
        Assert.That(Doc("SELECT COUNT(*) FROM DSDBA.DOCUMENTS"), [Is].EqualTo(1))
        Assert.That(Doc("SELECT QUANTITY FROM DSDBA.DOCUMENT_ITEMS WHERE DOCUMENT_NO = 'KREQ1'"), [Is].EqualTo(36))
        Assert.That(gintMyReqNo, [Is].EqualTo(7))
    End Sub

    <Test>
    Public Sub CopyMakesANewDocumentWithTheLines()
        AddDocument("KREQ1", "Anne Smith", "7", "ZEN001", Date.Today, "EGGS", 24, "BOX", 3)
        Dim blnDone As Boolean = RunOn("Copy", "KREQ1", Type("Copied"), Type(Format(Date.Today.AddDays(2), "dd/MM/yyyy")), Wizard(
            Sub(frm)
                Press(frm, "btnNext")
                Press(frm, "btnNext")
                Press(frm, "btnFinish")
            End Sub), DialogAnswerer.Press(DialogResult.Yes), DialogAnswerer.Press(DialogResult.OK))

        Assert.That(blnDone, [Is].True, String.Join(" | ", Messages))
        Dim strNew As String = CStr(Doc("SELECT MAX(DOCUMENT_NO) FROM DSDBA.DOCUMENTS WHERE DOCUMENT_NO <> 'KREQ1'"))
        Assert.That(Messages, Has.Some.Contains(strNew & " has been added"), String.Join(" | ", Messages))
        Assert.That(Doc("SELECT EXT_COMMENTS FROM DSDBA.DOCUMENTS WHERE DOCUMENT_NO = @p0", strNew), [Is].EqualTo("Copied"))
        Assert.That(Doc("SELECT QUANTITY FROM DSDBA.DOCUMENT_ITEMS WHERE DOCUMENT_NO = @p0 AND ITEM_ID = 'EGGS' AND UOM_CODE = 'BOX'", strNew), [Is].EqualTo(24))
        Assert.That(Doc("SELECT QUANTITY FROM DSDBA.DOCUMENT_ITEMS WHERE DOCUMENT_NO = 'KREQ1'"), [Is].EqualTo(24))
    End Sub

#End Region

End Class
