' Records goods received against a supplier's purchase order (GR) or goods returned against an
' earlier receipt (SR), on one form whose mode comes from DocumentType, which must be set before
' the form loads. Load restores the saved window geometry and binds the supplier combo. Picking a
' supplier fills the outstanding orders in GR mode, picking a PO loads that order, and Show loads
' lines into mcParentDoc and lists them with ShowItems. In SR mode Show goes through LoadReceipt,
' which finds a receipt and sets each line's DeliveredQty to what was already returned. Closing
' with DialogResult OK runs SaveDocument instead, which writes the new document, adjusts the PO's
' delivered quantities and shows the lines again.
Imports FenbeNix.Common
Imports FenbeNix.Net
Public Class frmStoresGR

    ''' <summary>
    ''' Key for the window settings: built in Load from the system key plus "\GR", and written back
    ''' in FormClosing.
    ''' </summary>
    Private mstrMyRegistryKey As String
    ''' <summary>
    ''' True only while the supplier combo is being bound, so the SelectedIndexChanged events raised
    ''' by binding exit before reading an account.
    ''' </summary>
    Private mblnLoading As Boolean

    ' For Supplier data
    Private mdtSuppliers As DataTable       ' The data table - copy of clsGlobals.gdtSuppliers

    ''' <summary>
    ''' Code of the selected supplier, or "" when none is selected. LoadReceipt uses it to filter
    ''' receipts by account.
    ''' </summary>
    Private mstrAccount As String

    ' Parent Document properties - PO or GRN
    Private mstrParentDocumentNo As String
    ''' <summary>
    ''' The PO in GR mode, or the goods receipt in SR mode. Grid row i shows DocumentItems(i), and
    ''' SaveDocument relies on that match.
    ''' </summary>
    Private mcParentDoc As clsDocument

    ' The document type return string
    Private mstrDocumentType As String


    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Each value falls back to a default when it has not been saved yet: 0 for Top and Left,
        ' and the designer size for Height and Width.
        mstrMyRegistryKey = clsFenbeNixCommonGlobals.gstrSystemKeys(2) & "\GR"
        ssCreateKeyInHKCU(mstrMyRegistryKey)
        If ssReadKeyInHKCU(mstrMyRegistryKey, "Max", Convert.ToString(False), False) = "True" Then
            WindowState = FormWindowState.Maximized
        Else
            Top = Convert.ToSingle(ssReadKeyInHKCU(mstrMyRegistryKey, "Top", "0", False))
            Left = Convert.ToSingle(ssReadKeyInHKCU(mstrMyRegistryKey, "Left", "0", False))
            Height = Convert.ToSingle(ssReadKeyInHKCU(mstrMyRegistryKey, "Height", Convert.ToString(Size.Height), False))
            Width = Convert.ToSingle(ssReadKeyInHKCU(mstrMyRegistryKey, "Width", Convert.ToString(Size.Width), False))
            WindowState = FormWindowState.Normal
        End If

        ' Assigning DataSource below raises cboSupplier_SelectedIndexChanged, and this flag makes
        ' that handler stop after clearing the screen.
        mblnLoading = True

        ' With no supplier table loaded, every input and OK are disabled and the user is warned.
        If gdtSuppliers Is Nothing Then
            cboSupplier.Enabled = False
            cboPO.Enabled = False
            txtGRN.Enabled = False
            btnShow.Enabled = False
            DisableOKButton()
            MessageBox.Show("Please connect to the system before using this screen.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            cboSupplier.Enabled = True
            cboPO.Enabled = True
            txtGRN.Enabled = True
            btnShow.Enabled = True
            EnableOKButton()
            ' Populate suppliers list box
            mdtSuppliers = gdtSuppliers.Copy
            cboSupplier.DataSource = mdtSuppliers
            ' CODE becomes SelectedValue, which cboSupplier_SelectedIndexChanged stores as
            ' mstrAccount.
            cboSupplier.ValueMember = "CODE"
            cboSupplier.DisplayMember = "DESCRIPTION"
        End If
        mblnLoading = False

        ' Any value other than "GR", including an unset property, selects return mode. Checking a
        ' radio button runs its CheckedChanged handler, which sets the labels and clears the
        ' screen.
        If mstrDocumentType = "GR" Then
            rbGR.Checked = True
            ' FOR TEST, Select rec'd from a supplier, jump to supplier ZEN001 if in test mode
            If gdl.TestMode Then ssControls.SetComboValueFromColumn(cboSupplier, 1, "ZEN001", False)
        Else
            rbSR.Checked = True
        End If

    End Sub

    Private Sub Me_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Save (the base form's OK button) writes the document and keeps the form open.
        If DialogResult = DialogResult.OK Then
            ' Cancelling the close keeps the form open after a save, so several documents can be
            ' entered in one session.
            e.Cancel = True
            SaveDocument()
            Exit Sub
        End If

        ' The geometry is written only when the form really closes. Position and size are saved
        ' only in the Normal state, so a maximized close keeps the last normal bounds for the next
        ' load.
        ssWriteKeyInHKCU(mstrMyRegistryKey, "Max", Convert.ToString(WindowState = FormWindowState.Maximized))
        If WindowState = FormWindowState.Normal Then
            ssWriteKeyInHKCU(mstrMyRegistryKey, "Top", Convert.ToString(Top))
            ssWriteKeyInHKCU(mstrMyRegistryKey, "Left", Convert.ToString(Left))
            ssWriteKeyInHKCU(mstrMyRegistryKey, "Height", Convert.ToString(Height))
            ssWriteKeyInHKCU(mstrMyRegistryKey, "Width", Convert.ToString(Width))
        End If
    End Sub


    Private Sub rbGR_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbGR.CheckedChanged
        If rbGR.Checked Then
            ' Receipt mode: the parent is picked from the outstanding-orders combo, and the
            ' columns read as ordered and delivered.
            lblSelectParentDoc.Text = "Select purchase order"
            colQtyOrd.HeaderText = "Ord Qty"
            colQtyDel.HeaderText = "Del Qty"
            cboPO.Visible = True
            txtGRN.Visible = False
            ClearScreen()
        End If
    End Sub

    Private Sub rbSR_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSR.CheckedChanged
        If rbSR.Checked Then
            ' Return mode: a receipt or PO number is typed in, and the same columns hold the
            ' received quantity and the quantity already returned (see LoadReceipt).
            lblSelectParentDoc.Text = "Enter PO or GRN number"
            colQtyOrd.HeaderText = "Rec Qty"
            colQtyDel.HeaderText = "Ret Qty"
            cboPO.Visible = False
            txtGRN.Visible = True
            ClearScreen()
        End If
    End Sub

    Private Sub cboSupplier_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSupplier.SelectedIndexChanged

        ' The account is reset before the loading check, so a change raised during binding leaves
        ' no supplier recorded.
        mstrAccount = ""

        ClearScreen()

        If mblnLoading Then Exit Sub

        ' Index 0 counts as no supplier, so only later rows set an account.
        If cboSupplier.SelectedIndex > 0 Then
            mstrAccount = cboSupplier.SelectedValue

            ' Populate the Order to be received
            If rbGR.Checked Then clsProactisPopulate.PopulateOutstandingOrdersCombo(gdl, cboPO, mstrAccount)
        End If

    End Sub

    Private Sub cboPO_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPO.SelectedIndexChanged

        ' A new Parent document is selected
        mstrParentDocumentNo = ""
        ' Clearing mcParentDoc first means a failed or empty selection leaves nothing for Show or
        ' Save to act on. ClearScreen comes through here too, because it sets the index to 0.
        mcParentDoc = Nothing
        dgvData.Rows.Clear()

        ' Load the selected document
        If cboPO.SelectedIndex > 0 Then
            mstrParentDocumentNo = cboPO.SelectedValue
            mcParentDoc = New clsDocument(Nothing, "")
            mcParentDoc.DatabaseLogon = gdl
            mcParentDoc.DocumentNumber = mstrParentDocumentNo
            ' Only the document is loaded here. Its lines are loaded when Show is clicked, and
            ' Show stays disabled if this load fails.
            If Not mcParentDoc.LoadFromDatabase(False, "") Then
                MessageBox.Show("Error loading PO: " & mcParentDoc.ErrorMessage, gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                btnShow.Enabled = False
            Else
                btnShow.Enabled = True
            End If
        End If
    End Sub

    Private Sub txtGRN_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGRN.TextChanged
        ' Rows shown for another number are removed so they cannot be saved under the new text.
        ' This also fires when LoadReceipt writes the found number back, before ShowItems refills
        ' the grid.
        dgvData.Rows.Clear()
    End Sub

    Private Sub btnShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShow.Click


        ' Selected parent document
        dgvData.Rows.Clear()

        ' Process goods received
        If rbGR.Checked Then


            ' Must have a supplier selected
            If cboSupplier.SelectedIndex <= 0 Then
                MessageBox.Show("You must select a supplier!", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)

            Else

                ' Lines are reloaded on every Show, so quantities changed by a save are shown
                ' fresh. A failed load adds no rows and shows no message.
                If mcParentDoc IsNot Nothing AndAlso mcParentDoc.LoadItemsFromDatabase(False, False, False) Then

                    ShowItems()

                End If

            End If

        Else
            ' Returning goods to a supplier; must have a supplier selected or a GR/P.O. number entered
            If cboSupplier.SelectedIndex <= 0 And txtGRN.Text = "" Then
                ' Either filter is enough: LoadReceipt combines whichever of supplier and number
                ' are present.
                MessageBox.Show("You must select a supplier and/or enter a goods receipt number!", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ElseIf LoadReceipt() Then
                ShowItems()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Lists mcParentDoc's lines: ordered (or received), delivered (or returned) and, in the yellow
    ''' editable cells, what is left.
    ''' </summary>
    Private Sub ShowItems()
        ' Load document data to screen
        Dim i As Short
        ' Row i is added for item i, so row indexes stay equal to item indexes.
        i = 0
        For Each cItem As clsDocItem In mcParentDoc.DocumentItems
            With dgvData
                .Rows.Add()

                .Rows(i).Cells(0).Value = cItem.ItemID
                .Rows(i).Cells(1).Value = cItem.ReplicaItemSeq
                .Rows(i).Cells(2).Value = cItem.Description
                .Rows(i).Cells(3).Value = cItem.Quantity
                .Rows(i).Cells(4).Value = cItem.DeliveredQty
                ' What is left. For example, ordered 10 and delivered 4 shows 6, the most that
                ' SaveDocument will accept for that row.
                .Rows(i).Cells(5).Value = cItem.Quantity - cItem.DeliveredQty
                .Rows(i).Cells(5).Style.BackColor = Color.LemonChiffon
            End With

            i += 1
        Next

        ' Make the grid look good.
        With dgvData
            ' Sorting is turned off because a sorted grid would break the row-index-to-item match
            ' that SaveDocument uses.
            For i = 0 To 5
                .Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
            Next i
            For i = 3 To 5
                ' Columns 3 to 5 hold the quantities and are right-aligned.
                .Columns(i).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next i
        End With

        ssControls.SetGridStyle(dgvData, 12, 21, 0, False, False, 0, 0)
    End Sub

    ''' <summary>
    ''' Loads into mcParentDoc the goods receipt to return from: the one numbered in txtGRN, or the
    ''' latest against the PO numbered there, or the selected supplier's latest. Each line's
    ''' DeliveredQty is set to the quantity already returned against it.
    ''' </summary>
    Private Function LoadReceipt() As Boolean
        Dim strSQL As String
        Dim objGRN As Object

        ' TOP 1 with the newest date first picks the latest matching receipt.
        strSQL = "SELECT TOP 1 DOCUMENT_NO FROM DSDBA.DOCUMENTS WHERE DOCUMENT_TYPE = 'GR'"
        ' Matching DOCUMENT_REFERENCE as well lets a PO number find receipts saved against it,
        ' because SaveDocument puts the parent number there.
        If txtGRN.Text <> "" Then strSQL &= " AND (DOCUMENT_NO = @No OR DOCUMENT_REFERENCE = @No)"
        If mstrAccount <> "" Then strSQL &= " AND ACCOUNT = @Account"
        strSQL &= " ORDER BY DOCUMENT_DATE DESC"

        Using cnn As New SqlClient.SqlConnection(gdl.ConnectString)
            cnn.Open()
            Dim cmd As New SqlClient.SqlCommand(strSQL, cnn)
            If txtGRN.Text <> "" Then cmd.Parameters.AddWithValue("@No", txtGRN.Text)
            If mstrAccount <> "" Then cmd.Parameters.AddWithValue("@Account", mstrAccount)
            objGRN = cmd.ExecuteScalar()
            ' ExecuteScalar returns Nothing when no row matches, and DBNull when the column is
            ' null.
            If objGRN Is Nothing OrElse IsDBNull(objGRN) Then
                MessageBox.Show("No goods receipt found.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If

            mcParentDoc = New clsDocument(Nothing, "")
            mcParentDoc.DatabaseLogon = gdl
            mcParentDoc.DocumentNumber = CStr(objGRN)
            If Not mcParentDoc.LoadFromDatabase(False, "") OrElse Not mcParentDoc.LoadItemsFromDatabase(False, False, False) Then
                MessageBox.Show("Error loading goods receipt: " & mcParentDoc.ErrorMessage, gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            ' Writing the exact number back means a later Show, including the refresh after a
            ' save, reloads this same receipt.
            txtGRN.Text = mcParentDoc.DocumentNumber

            ' Total already returned on this receipt line, summed over all SR documents that
            ' reference it. Each quantity is divided by the item's purchase unit factor, with 1
            ' when there is none. For example, 24 returned with factor 12 counts as 2.
            cmd = New SqlClient.SqlCommand("SELECT ISNULL(SUM(DI.QUANTITY / ISNULL(IU.CONV_FACTOR, 1)), 0) FROM DSDBA.DOCUMENT_ITEMS DI" &
                " LEFT OUTER JOIN DSDBA.ITEMS I ON I.COMPANY = DI.COMPANY AND I.ITEM_ID = DI.ITEM_ID" &
                " LEFT OUTER JOIN DSDBA.UNITS_OF_MEASURE IU ON IU.UOM_CODE = I.PURCH_UOM" &
                " INNER JOIN DSDBA.DOCUMENTS D ON D.DOCUMENT_NO = DI.DOCUMENT_NO WHERE D.DOCUMENT_TYPE = 'SR'" &
                " AND D.DOCUMENT_REFERENCE = @GRN AND DI.ITEM_ID = @ItemID AND DI.REPLICA_ITEM_SEQ = @RIS", cnn)
            cmd.Parameters.AddWithValue("@GRN", mcParentDoc.DocumentNumber)
            ' Parameters are created once and only their values change per line, so one command
            ' serves every item.
            cmd.Parameters.Add("@ItemID", SqlDbType.VarChar)
            cmd.Parameters.Add("@RIS", SqlDbType.Int)
            For Each cItem As clsDocItem In mcParentDoc.DocumentItems
                cmd.Parameters("@ItemID").Value = cItem.ItemID
                cmd.Parameters("@RIS").Value = cItem.ReplicaItemSeq
                ' DeliveredQty now means returned, so ShowItems shows received minus returned as
                ' what can still be returned.
                cItem.DeliveredQty = CDbl(cmd.ExecuteScalar())
            Next
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Save: a goods receipt ("GR") of the quantities entered against the PO shown, raising the PO
    ''' lines' delivered quantities, or a supplier return ("SR") against the receipt shown, lowering
    ''' them. A quantity must be from 0 to what is left; the new number is shown and the lines again.
    ''' </summary>
    Private Sub SaveDocument()
        Dim strType As String = If(rbGR.Checked, "GR", "SR")
        Dim cDoc As New clsDocument(Nothing, "")
        Dim cPO As New clsDocument(Nothing, "")
        Dim cItem As clsDocItem
        Dim objQty As Object
        Dim dblLeft As Double

        For Each dgvRow As DataGridViewRow In dgvData.Rows
            ' Row index maps to the parent item. This holds because ShowItems adds rows in item
            ' order and sorting is off.
            cItem = mcParentDoc.DocumentItems(dgvRow.Index)
            objQty = dgvRow.Cells(5).Value
            dblLeft = cItem.Quantity - cItem.DeliveredQty
            ' Each row must hold a number from 0 to what is left. For example, with 10 ordered and
            ' 4 delivered, 7 is rejected and nothing is saved.
            If Not IsNumeric(objQty) OrElse CDbl(objQty) < 0 OrElse CDbl(objQty) > dblLeft Then
                MessageBox.Show("The quantity for item " & cItem.ItemID & " must be from 0 to " & dblLeft & ".", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            ' Rows left at 0 add no line, so a document only carries the quantities actually
            ' entered.
            If CDbl(objQty) > 0 Then
                cDoc.DocumentItems.Add(New clsDocItem With {.ItemID = cItem.ItemID, .ReplicaItemSeq = cItem.ReplicaItemSeq,
                    .LineNo = cItem.LineNo, .Description = cItem.Description, .Quantity = CDbl(objQty), .UoMCode = cItem.UoMCode,
                    .Price = cItem.Price, .PricePerUomCode = cItem.PricePerUomCode})
            End If
        Next
        If cDoc.DocumentItems.Count = 0 Then
            MessageBox.Show("Show a document and enter quantities in the yellow cells first.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' The new document refers to its source through DOCUMENT_REFERENCE and is numbered from the
        ' sequence named after its type (GR1, SR1 ...).
        With cDoc
            .DatabaseLogon = gdl
            .Company = mcParentDoc.Company
            .DocumentType = strType
            .DocumentDate = Now
            .Ledger = mcParentDoc.Ledger
            .Account = mcParentDoc.Account
            .AccountTitle = mcParentDoc.AccountTitle
            .DocumentReference = mcParentDoc.DocumentNumber
            .DocumentNumber = .NewDocumentNumber(strType)
        End With
        ' An empty number means numbering failed, and the save is not attempted.
        If cDoc.DocumentNumber = "" OrElse Not cDoc.Save() Then
            MessageBox.Show("Error saving: " & cDoc.ErrorMessage, gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' The PO's delivered quantities: raised by a receipt, lowered by a return.
        If rbGR.Checked Then
            ' In receipt mode this is the same object as mcParentDoc, so its in-memory
            ' DeliveredQty values change too. The new document made above is discarded.
            cPO = mcParentDoc
        Else
            cPO.DatabaseLogon = gdl
            ' A receipt's DocumentReference holds its PO number, so the order is loaded through
            ' it.
            cPO.DocumentNumber = mcParentDoc.DocumentReference
            cPO.LoadItemsFromDatabase(False, False, False)
        End If
        For Each cLine As clsDocItem In cDoc.DocumentItems
            For Each cItem In cPO.DocumentItems
                If cItem.ItemID = cLine.ItemID AndAlso cItem.ReplicaItemSeq = cLine.ReplicaItemSeq Then
                    ' Lines are matched on item and replica sequence. For example, a return of 2
                    ' lowers the PO line's delivered quantity by 2.
                    cItem.DeliveredQty += If(rbGR.Checked, cLine.Quantity, -cLine.Quantity)
                    ' A failed line update is reported, but the loop goes on and the new document
                    ' stays saved.
                    If Not cItem.Save() Then MessageBox.Show("Error updating the order: " & cItem.ErrorMessage, gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Next
        Next

        MessageBox.Show(If(rbGR.Checked, "Goods receipt ", "Supplier return ") & cDoc.DocumentNumber & " saved.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Information)
        ' Shows the lines again with the updated quantities. In return mode this reloads the
        ' receipt numbered in txtGRN.
        btnShow_Click(Nothing, Nothing)
    End Sub

    Private Sub ClearScreen()
        Try
            ' Index 0 raises an exception when the combo has no items, and the handler then clears
            ' the selection with -1.
            cboPO.SelectedIndex = 0
        Catch
            cboPO.SelectedIndex = -1
        End Try
        ' Clearing the text also clears the grid through txtGRN_TextChanged.
        txtGRN.Text = ""
        dgvData.Rows.Clear()
    End Sub

    ' Recieve the document type - GR or SR
    WriteOnly Property DocumentType() As String
        Set(value As String)
            ' Read only in Load, so it has an effect only when set before the form is shown.
            Me.mstrDocumentType = value
        End Set
    End Property

End Class
