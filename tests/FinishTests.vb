''' <summary>The wizard's endings (add to the database, route to buyer) and the Word documents attached to a requisition.</summary>
<TestFixture>
Public Class FinishTests

    ''' <summary>
    ''' The ref is built into the file names the tests expect for requisition RQ71: the header
    ''' document and the item document for row 2.
    ''' </summary>
    Private Const mcRef As Integer = 71
    Private ReadOnly mstrHeaderDoc As String = "Ref " & mcRef & " Header Comments.docx"
    Private ReadOnly mstrItemDoc As String = "Ref " & mcRef & " Item Details (Row 2).docx"

    <SetUp>
    Public Sub FreshDataAndLogon()
        InsertReferenceData()
        StartAndLogOn()
        ' Ref files left by an earlier test would appear in the OLE list or be counted as
        ' attachments, so each test starts with none in the folder.
        For Each strFile As String In Directory.GetFiles(Folder, "Ref *.docx")
            File.Delete(strFile)
        Next
    End Sub

    <TearDown>
    Public Sub LogOff()
        ' Disconnect only when a connection exists, so a test that failed before logging on does
        ' not fail again here.
        If gdl IsNot Nothing Then DisconnectFromDatabase()
    End Sub

    Private Shared Function Folder() As String
        Return ssOpSysServices.ssFolderAppDataMelviza("Requisitions")
    End Function

    ''' <summary>A new priced requisition of 2 boxes of flour at 18.00 from ZEN001, left on the last page.</summary>
    Private Shared Sub TwoBoxesOfFlour(frm As frmWizard)
        ToItems(frm)
        AddItem(frm, "FLOUR", "2")
        Press(frm, "btnNext")
    End Sub

    ''' <summary>Ticks one file in the OLE list, sets its Delete box and presses Select (Cancel if Select stays disabled).</summary>
    Private Shared Function TickOne(strName As String, blnDelete As Boolean) As Func(Of Form, Boolean)
        Return Function(frm As Form)
                   Dim lst = CType(frm.Controls.Find("lstWordfiles", True)(0), CheckedListBox)
                   lst.SetItemChecked(lst.Items.IndexOf(strName), True)   ' as the space bar does: no selection change
                   CType(frm.Controls.Find("chkDelete", True)(0), CheckBox).Checked = blnDelete
                   Dim btnOK As Button = CType(frm.Controls.Find("btnOK", True)(0), Button)
                   ' If Select stays disabled, the dialog is cancelled rather than left open, so
                   ' the test cannot hang waiting on it.
                   If btnOK.Enabled Then btnOK.PerformClick() Else frm.DialogResult = DialogResult.Cancel
                   Return True
               End Function
    End Function

    <Test>
    Public Sub FinishYesAddsTheRequisitionToTheDatabase()
        ' The REFERENCE_2 assertion below depends on this setting. It expects the user's own
        ' requisition number to be stored there.
        gcRWS.RefForUserRef = "2"
        Dim blnDone As Boolean = Run("New", Sub(frm)
                                                TwoBoxesOfFlour(frm)
                                                Press(frm, "btnFinish")
                                            End Sub, DialogAnswerer.Press(DialogResult.Yes))

        Assert.That(blnDone, [Is].True)
        Assert.That(Messages, Has.Some.Contains("Requisition KREQ1 has been added"))
        ' The net value 36.00 is 2 boxes at 18.00 each.
        Assert.That(Scalar("SELECT DOCUMENT_TYPE + '|' + CAST(PROTOTYPE_NO AS VARCHAR) + '|' + DEPARTMENT + '|' + LEDGER + '|' + ACCOUNT + '|' +" &
                           " DEL_ADDRESS_ID + '|' + INV_ADDRESS_ID + '|' + CAST(HOME_NET_VALUE AS VARCHAR) FROM DSDBA.DOCUMENTS WHERE DOCUMENT_NO = 'KREQ1'"),
                    [Is].EqualTo("RQ|10|KIT|P1|ZEN001|D1|I1|36.00"))
        ' The line is stored in the item's base unit: 2 boxes become 24 at 1.50 each, which still
        ' totals 36.00, so one box here holds 12.
        Assert.That(Scalar("SELECT ITEM_ID + '|' + UOM_CODE + '|' + CAST(QUANTITY AS VARCHAR) + '|' + CAST(PRICE AS VARCHAR) + '|' + NOMINAL" &
                           " FROM DSDBA.DOCUMENT_ITEMS WHERE DOCUMENT_NO = 'KREQ1' AND LINE_NO = 1"), [Is].EqualTo("FLOUR|BOX|24.0000|1.50000000|4000"))
        Assert.That(Scalar("SELECT REFERENCE_2 FROM DSDBA.DOCUMENTS WHERE DOCUMENT_NO = 'KREQ1'"), [Is].EqualTo(CStr(gintMyReqNo)), "the user's ref, read back by Edit")
        ' The new document number must be written back both to the sheet (row 2, column 12) and
        ' into the saved workbook file.
        Assert.That(Sheet.Cells(2, 12).Text, [Is].EqualTo("KREQ1"))
        Assert.That(File.ReadAllText(Globals.ThisAddIn.Application.ActiveWorkbook.FullName), Does.Contain("KREQ1"))
    End Sub

    <Test>
    Public Sub RouteToBuyerMailsTheWorkbookAndSaveStillSavesIt()
        ' A fresh outbox folder per run means Single below finds only the mail this test sent, and
        ' fails if there is none or more than one.
        Dim strOutbox As String = Path.Combine(Path.GetTempPath, "outbox-" & Guid.NewGuid.ToString("N"))
        Environment.SetEnvironmentVariable("EXCEL_OUTBOX", strOutbox)
        gcRWS.PurchEmail = "buyers@example.com"
        gcRWUO.MyEmailAddress = "anne@example.com"
        Dim blnDone As Boolean = Run("New", Sub(frm)
                                                TwoBoxesOfFlour(frm)
                                                Tick(frm, "chkRouteToBuyer")
                                                Press(frm, "btnFinish")
                                            End Sub, DialogAnswerer.Press(DialogResult.OK))

        Assert.That(blnDone, [Is].True)
        Dim strMail As String = File.ReadAllText(Directory.GetFiles(strOutbox, "*.eml").Single)
        Assert.That(strMail, Does.Contain("From: anne@example.com").And.Contain("To: buyers@example.com").And.Contain("filename=""Requisition Number "))
        Dim strFile As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
        ' The workbook file is deleted first, so the File.Exists check can only pass if pressing
        ' Save wrote it again after routing.
        File.Delete(strFile)
        Globals.Ribbons.ribMain.btnSave.PerformClick()
        Assert.That(File.Exists(strFile), [Is].True)
    End Sub

    <Test>
    Public Sub RouteToBuyerWithoutPurchasingEmailKeepsTheWizardOpen()
        gcRWS.PurchEmail = ""
        Dim wiz As frmWizard = Nothing
        Dim blnStillOpen As Boolean
        ' The dialog answers are listed in the order the dialogs are expected. The wizard's
        ' visibility is read in the deferred action, just before Cancel is pressed, so it records
        ' the state after the missing-email message.
        Run("New", Sub(frm)
                       wiz = frm
                       TwoBoxesOfFlour(frm)
                       Tick(frm, "chkRouteToBuyer")
                       Press(frm, "btnFinish")
                   End Sub,
            DialogAnswerer.Press(DialogResult.OK),
            Function(frm As Form)
                frm.DialogResult = DialogResult.OK
                DialogAnswerer.Later(Sub()
                                         blnStillOpen = wiz.Visible
                                         Press(wiz, "btnCancel")
                                     End Sub)
                Return True
            End Function,
            DialogAnswerer.Press(DialogResult.Yes))

        Assert.That(Messages, Has.Some.StartsWith("Cannot email requisitions to buyers as no email address is set!"))
        Assert.That(blnStillOpen, [Is].True)
    End Sub

    <Test>
    Public Sub WordDocumentsAttachToTheHeaderAndToTheirLine()
        Scalar("INSERT INTO DSDBA.DOCUMENTS (DOCUMENT_NO, COMPANY, DOCUMENT_TYPE, STATUS, DOCUMENT_DATE) VALUES ('RQ71', 'C1', 'RQ', 'UA', GETDATE())")
        Scalar("INSERT INTO DSDBA.DOCUMENT_ITEMS (COMPANY, DOCUMENT_NO, ITEM_ID, REPLICA_ITEM_SEQ, LINE_NO, DESCRIPTION, QUANTITY, UOM_CODE)" &
               " VALUES ('C1', 'RQ71', 'FLOUR', 0, 1, 'Flour', 1, 'EA'), ('C1', 'RQ71', 'SUGAR', 0, 2, 'Sugar', 1, 'EA')")
        CreateWordDocument(True, mcRef, 0)
        CreateWordDocument(False, mcRef, 2)
        CreateWordDocument(False, mcRef, 3)

        Using dlg As New DialogAnswerer()
            ' Both successful attaches must run without any message; only the row-3 attach may
            ' report an error.
            AttachOLEDocument("RQ71", {mstrHeaderDoc}, 0)
            AttachOLEDocument("RQ71", {mstrItemDoc}, 2)
            Assert.That(dlg.Messages, [Is].Empty)
            AttachOLEDocument("RQ71", {"Ref " & mcRef & " Item Details (Row 3).docx"}, 3)   ' the requisition has no line 3
            Assert.That(dlg.Messages, [Is].EqualTo({"Error getting document item:" & vbCrLf & "Line 3 of document RQ71 not found."}))
        End Using
        ' The count of 1 shows the failed row-3 attach added no item object, and the OBJECTS flags
        ' must be set on the header and on the SUGAR line only.
        Assert.That(CInt(Scalar("SELECT COUNT(*) FROM DSDBA.DOCUMENT_ITEM_OBJECTS")), [Is].EqualTo(1))
        Assert.That(Scalar("SELECT OBJECTS FROM DSDBA.DOCUMENTS WHERE DOCUMENT_NO = 'RQ71'"), [Is].EqualTo("Y"))
        Assert.That(Scalar("SELECT OLE_OBJECT FROM DSDBA.DOCUMENT_OBJECTS WHERE DOCUMENT_NO = 'RQ71' AND DESCRIPTION = @p0", mstrHeaderDoc),
                    [Is].EqualTo(File.ReadAllBytes(Path.Combine(Folder, mstrHeaderDoc))))
        Assert.That(Scalar("SELECT ITEM_ID FROM DSDBA.DOCUMENT_ITEMS WHERE OBJECTS = 'Y'"), [Is].EqualTo("SUGAR"))
        Assert.That(Scalar("SELECT OLE_OBJECT FROM DSDBA.DOCUMENT_ITEM_OBJECTS WHERE DOCUMENT_NO = 'RQ71' AND ITEM_ID = 'SUGAR'"),
                    [Is].EqualTo(File.ReadAllBytes(Path.Combine(Folder, mstrItemDoc))))
    End Sub

    <Test>
    Public Sub OleListDeletesTheUntickedFilesOnlyWhenAsked()
        CreateWordDocument(True, mcRef, 0)
        CreateWordDocument(False, mcRef, 2)
        CreateWordDocument(True, 710, 0)                  ' another requisition's, not listed

        ' First pass: the header is ticked and Delete is cleared, so the unticked item file must
        ' survive.
        Using New DialogAnswerer(TickOne(mstrHeaderDoc, False))
            Assert.That(ShowOLEList("RQ71", mcRef.ToString), [Is].EqualTo({mstrHeaderDoc}))
        End Using
        Assert.That(File.Exists(Path.Combine(Folder, mstrItemDoc)), [Is].True)

        ' Second pass: Delete is set, so only the unticked item file goes. The ticked header
        ' stays, and so does the ref-710 file, whose name starts with "Ref 71" but belongs to
        ' another requisition.
        Using New DialogAnswerer(TickOne(mstrHeaderDoc, True))
            Assert.That(ShowOLEList("RQ71", mcRef.ToString), [Is].EqualTo({mstrHeaderDoc}))
        End Using
        Assert.That(File.Exists(Path.Combine(Folder, mstrItemDoc)), [Is].False)
        Assert.That(File.Exists(Path.Combine(Folder, mstrHeaderDoc)), [Is].True)
        Assert.That(File.Exists(Path.Combine(Folder, "Ref 710 Header Comments.docx")), [Is].True)
    End Sub

End Class
