' Drives the requisition wizard form's load and close, plus a button that saves one database
' attachment to disk. Load restores the window placement from a per-user registry key and resets
' the wizard's step flags, totals and controls. It then prepares the Excel workbook according to
' mstrFormMode, so that mode must be set before the form is shown. Closing runs the finish or
' cancel routine and, unless the close is called off, writes the placement back under the same key
' that Load built.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.IO
Imports FenbeNix.Common
Imports FenbeNix.Net

Partial Public Class frmWizard
    Inherits FenbeNix.Net.frmMasterWizardForm

    ''' <summary>
    ''' Looks up one attachment by fixed document number, item, replica sequence and description,
    ''' then writes its bytes to a file of that name in the My Documents folder.
    ''' </summary>
    Private Sub cmdGetAttachment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGetAttachment.Click
        Dim sOleObjectPath As String
        ' The write below joins this folder and the filename directly, with no separator added
        ' between them.
        sOleObjectPath = ssFolderMyDocuments(True)

        Dim sOleObjectFilename As String
        sOleObjectFilename = "Ref 4 Item Details (Row 9).docx"

        Dim theDoc As New clsDocItemObject
        theDoc.ConnectString = gdl.ConnectString
        theDoc.DocumentNo = "XREQ5647"
        theDoc.ItemId = "CAT-0011666"
        theDoc.ReplicaItemSeq = 0
        theDoc.Description = sOleObjectFilename
        ' A failed lookup only shows a warning; execution still reaches the byte check, and
        ' nothing is written when OleObject is Nothing.
        If theDoc.Retrieve = False Then
            MessageBox.Show("Error getting document attachment:" & vbNewLine & theDoc.ErrorMessage, gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
        Dim bytAttachment() As Byte
        bytAttachment = theDoc.OleObject
        If bytAttachment Is Nothing Then
        Else
            ' FileMode.Create replaces any existing file with the same name.
            Dim fs As New System.IO.FileStream(sOleObjectPath & sOleObjectFilename, IO.FileMode.Create)
            fs.Write(bytAttachment, 0, bytAttachment.Length)
            fs.Close()
        End If
        theDoc = Nothing
    End Sub

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Called by FormLoad
        Dim rowIndex As Short
        Dim strTorP As String

        ' This key is read throughout Load and written again in FormClosing, so both handlers work
        ' on the same stored settings.
        mstrMyRegistryKey = gstrSystemKeys(2) & "\" & "Wizard"

        ' The key is created first so the reads below find it; any value not yet stored falls back
        ' to the default passed with it.
        ssCreateKeyInHKCU(mstrMyRegistryKey)

        ' The wizard's size the first time it opens: a stored size replaces it below.
        Me.Width = 360
        Me.Height = 480

        ' FormClosing stores "Max" through Convert.ToString of a Boolean, so an exact match with
        ' "True" means the wizard was last closed maximized.
        If ssReadKeyInHKCU(mstrMyRegistryKey, "Max", Convert.ToString(False), False) = "True" Then
            Me.WindowState = FormWindowState.Maximized
        Else
            Me.Top = Convert.ToSingle(ssReadKeyInHKCU(mstrMyRegistryKey, "Top", "0", False))
            Me.Left = Convert.ToSingle(ssReadKeyInHKCU(mstrMyRegistryKey, "Left", "0", False))
            ' Height and Width default to the 480 and 360 just set, so on a first open the form
            ' keeps that size while Top and Left default to 0.
            Me.Height = Convert.ToSingle(ssReadKeyInHKCU(mstrMyRegistryKey, "Height", Convert.ToString(Me.Size.Height), False))
            Me.Width = Convert.ToSingle(ssReadKeyInHKCU(mstrMyRegistryKey, "Width", Convert.ToString(Me.Size.Width), False))

            Me.WindowState = FormWindowState.Normal
        End If

        ' Every step from mgcInfo to mgcComplete is flagged as not yet visited; rowIndex is reused
        ' further down to hold the stored action code.
        For rowIndex = mgcInfo To mgcComplete
            mblnFirstLoad(rowIndex) = True
        Next rowIndex
        ' Set initial step number for wizard
        ' - used to control microhelp, visibility
        ' - and wizard journey
        gintWizStep = mgcInfo
        SetMicroHelp()
        SetVisibility()

        ' Any exception in the setup below shows one warning and leaves the form open with
        ' whatever had been set before the failure.
        Try
            Me.DisableBackButton()
            Me.EnableNextButton()
            Me.DisableFinishButton()

            txtRequisitioner.Text = gcRWUO.MyRequisitionerName
            txtRequisitioner.ReadOnly = True

            ' Turn off all add options
            chkSuppItems.Checked = Convert.ToBoolean(ssReadKeyInHKCU(mstrMyRegistryKey, "Supp Items", "False", False))

            chkOneItemGroup.Checked = False
            ' Large format printing and stock checking default to on, while supplementary items
            ' above default to off.
            chkLgeFormat.Checked = Convert.ToBoolean(ssReadKeyInHKCU(mstrMyRegistryKey, "Large Format Print", "True", False))
            chkCheckStk.Checked = Convert.ToBoolean(ssReadKeyInHKCU(mstrMyRegistryKey, "Check Stock", "True", False))

            cboItemGroups.Enabled = False
            cboItemGroups.SelectedIndex = -1

            clsTaltavelPopulate.PopulateApprovedStatusComboWithCodes(cboItemStatus, False)
            ' Selecting index 0 needs the combo to hold at least one status after population; an
            ' empty list throws and ends in the Catch below.
            cboItemStatus.SelectedIndex = 0

            rbFindName.Checked = True
            dtpItemDelDate.Checked = False

            mblnRefsPopped = False
            gblnFinished = False

            mintRow = gcFirstItemLine

            ' No items loaded in doc so far
            gintItemCount = 0
            mdblRunningTotal = 0

            ' Get all the suppliers from the library for displaying in the Finder screen
            mdtSuppliers = gdtSuppliers.Copy
            ' Remove first space
            mdtSuppliers.Rows.RemoveAt(0)

            With Globals.Ribbons.ribMain
                .btnSave.Enabled = False
            End With

            With Globals.ThisAddIn.Application
                ' "Requisition Number" is 18 characters long, so this is a prefix match on the
                ' active workbook's name.
                If .Workbooks.Count > 0 Then
                    ' Any open requisition workbook is saved and closed first, so the wizard
                    ' always starts in a different workbook; adding an item works on it instead.
                    If Strings.Left(.ActiveWorkbook.Name, 18) = "Requisition Number" And mstrFormMode <> "AddItem" Then
                        .ActiveWorkbook.Save()
                        .ActiveWorkbook.Close()
                    End If
                End If

                ' When closing that workbook left none open, a new one is created so the Cells
                ' reads below have a sheet to work on.
                If .Workbooks.Count = 0 Then
                    NewWorkbook("Sheet1")
                End If

                Select Case mstrFormMode
                    Case "New", "Copy"
                        ' The next number is one higher than the user's last personal reference
                        ' (the one Options and the search dialog show), so a last 41 gives 42.
                        gintMyReqNo = gcRWUO.LastPersonalRequisitionRef + 1
                End Select

                ' Adding an item amends the open requisition sheet, saved in place on Finish.
                gblnAmending = (mstrFormMode = "AddItem")

                Select Case mstrFormMode
                    Case "AddItem"
                        rbPriced.Checked = True
                        ' AddItem reads the open sheet back: the number from K5, the department
                        ' from E3 and the comments from G7. The ledger is the text in H2 before
                        ' its first colon, so "4000:Stores" gives "4000". Non-numeric text in K5
                        ' makes Convert.ToInt16 throw.
                        gintMyReqNo = Convert.ToInt16(.Cells(5, 11).Text)
                        cDoc = New clsDocument(Nothing, "")
                        cDoc.Ledger = Split(.Cells(2, 8).Text, ":")(0)
                        cDoc.Department = .Cells(3, 5).Text
                        cDoc.ExtComments = .Cells(7, 7).Text
                    Case "New"
                        ' A stored Action of 1, 2 or 3 picks the priced, unpriced or transfer
                        ' option; any other value leaves all three as they were.
                        rowIndex = Convert.ToInt16(ssReadKeyInHKCU(mstrMyRegistryKey, "Action", "1", False))
                        Select Case rowIndex
                            Case 1 : rbPriced.Checked = True
                            Case 2 : rbUnpriced.Checked = True
                            Case 3 : rbTransfer.Checked = True
                        End Select
                        rbUnpriced.Enabled = True
                        ' Tasks and transfers are offered only when the matching system setting is
                        ' exactly "Y".
                        chkTask.Enabled = (gcRWS.UseTasks = "Y")
                        cboTasks.Visible = (gcRWS.UseTasks = "Y")
                        rbTransfer.Enabled = (gcRWS.UseTransfers = "Y")
                    Case "Edit", "Copy"
                        rbPriced.Checked = True
                        rbUnpriced.Enabled = False
                        rbTransfer.Enabled = False
                        chkTask.Enabled = False
                        cboTasks.Visible = False

                        AddSheetWithName("Purchase Requisition")
                        SetStandardFont("A")
                        PreFormatSheet()

                        cDoc = New clsDocument(Nothing, "")
                        cDoc.DatabaseLogon = gdl
                        cDoc.Company = gdl.CompanyCode

                        cDoc.DocumentNumber = mstrDocumentNo

                        ' The sheet is filled only when the document loads from the database;
                        ' otherwise it stays pre-formatted but empty.
                        If cDoc.LoadFromDatabase(False, "") Then
                            ' Loading and post-formatting run between unlocking and locking, so
                            ' the worksheet ends up locked again after being written.
                            UnLockWorksheet()
                            LoadDocument()
                            PostFormatSheet(True)
                            LockWorksheet()

                            ' For Copy this replaces the number computed from the last personal
                            ' reference with the one the loaded sheet holds in K5.
                            gintMyReqNo = Convert.ToInt16(.Cells(5, 11).Text)    ' For achiving when refreshing facility pops up in conversion

                            mblnCopyingWithRefs = False
                            ' A case-insensitive "TRUE" in F6 marks the document as carrying
                            ' references; the template or prototype list is then filled according
                            ' to mcPT's "T" or "P".
                            If .Cells(6, 3).Text.ToUpper = "TRUE" Then
                                mblnCopyingWithRefs = True
                                strTorP = mcPT.TemplatePrototype
                                Select Case strTorP
                                    Case "T" : rbTemplates.Checked = True
                                    Case "P" : rbPrototypes.Checked = True
                                End Select
                                PopulatePrototypes(strTorP)
                                If mstrFormMode = "New" Then
                                    If cboTemplates.SelectedIndex <= 0 Then
                                        MessageBox.Show(mstrFormMode & "ing a requisition with references isn't possible, as no template has been saved as 'last used'," & vbNewLine & "Please set up this requisition from scratch.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    End If
                                Else
                                    ' The template combo entry whose column 0 matches the loaded
                                    ' document's prototype is selected.
                                    SetComboValueFromColumn(cboTemplates, 0, cDoc.Prototype, False)
                                End If
                            End If
                        End If
                End Select
            End With

            ' New stuff for comments combo
            txtItemComments.Text = "Comments"
            txtItemRef.Text = "Ref"

        Catch ex As Exception
            MessageBox.Show("Error starting Wizard:" & vbNewLine & ex.Message, gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub

    ''' <summary>
    ''' The window placement is saved only when the close goes ahead.
    ''' </summary>
    Private Sub Me_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        mblnAllDone = False
        ' With OK, a False result from FinishRoutine cancels the close and returns before anything
        ' is written to the registry.
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            mblnAllDone = FinishRoutine()
            If Not mblnAllDone Then
                e.Cancel = True
                Exit Sub
            End If
        Else
            ' Any result other than OK takes the cancel path; a close it calls off keeps the form open.
            CloseRoutine()
            If Me.DialogResult = System.Windows.Forms.DialogResult.None Then e.Cancel = True : Exit Sub
        End If

        With Globals.ThisAddIn.Application
            .StatusBar = "Ready"
        End With

        ' "Max" is always written, but position and size are written only in the Normal state, so
        ' a maximized or minimized close keeps the last normal bounds for the next Load.
        ssWriteKeyInHKCU(mstrMyRegistryKey, "Max", Convert.ToString(Me.WindowState = FormWindowState.Maximized))

        If Me.WindowState = FormWindowState.Normal Then
            ssWriteKeyInHKCU(mstrMyRegistryKey, "Top", Convert.ToString(Me.Top))
            ssWriteKeyInHKCU(mstrMyRegistryKey, "Left", Convert.ToString(Me.Left))
            ssWriteKeyInHKCU(mstrMyRegistryKey, "Height", Convert.ToString(Me.Height))
            ssWriteKeyInHKCU(mstrMyRegistryKey, "Width", Convert.ToString(Me.Width))
        End If

    End Sub

End Class
