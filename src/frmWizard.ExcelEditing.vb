Partial Public Class frmWizard
    Inherits FenbeNix.Net.frmMasterWizardForm

    Private Sub EditItemInExcel()
        ' Any failure below, including a non-numeric line number or an unreadable date, ends at
        ' the NotFound message, which puts back the row and total it started from.
        On Error GoTo NotFound

        'Almost exactly the inverse of Sub AddItemToExcel
        Dim strEditLineNo As String, lngEditLineNo As Integer, lngItemRowNo As Integer
        Dim intOldRow As Integer = mintRow, dblOldTotal As Double = mdblRunningTotal
        Dim xlApp As Microsoft.Office.Interop.Excel.Application

        xlApp = Globals.ThisAddIn.Application

        If Me.btnEditItem.Text = "Edit" Then
            ' mintRow is the next free row, so a value of 9 or less means there are no lines yet.
            If mintRow <= gcFirstItemLine Then Exit Sub

            strEditLineNo = InputBox("Enter the Line number of the item you want to edit (as shown in column A)", gdl.AppAndVersion(2), mintRow - gcFirstItemLine)
            If strEditLineNo = "" Then Exit Sub
            lngEditLineNo = Convert.ToInt16(strEditLineNo)

            'Check that the row is not blank
            lngItemRowNo = gintHeaderRow
            ' Column A holds the line numbers. The scan stops at the first blank row, so it finds
            ' the row just past the last line.
            While xlApp.Cells(lngItemRowNo, mgcLineNo).Text <> ""
                lngItemRowNo = lngItemRowNo + 1
            End While

            If lngEditLineNo < 1 OrElse lngItemRowNo <= lngEditLineNo + gintHeaderRow Then
                MessageBox.Show("There is nothing to edit on Line " & lngEditLineNo, gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            mintRow = lngEditLineNo + gintHeaderRow

            UnLockWorksheet()

            'Update the running total
            mdblRunningTotal -= xlApp.Cells(mintRow, mgcValue).Value
            xlApp.Cells(4, 11) = mdblRunningTotal
            Me.txtRunTot.Text = Format(mdblRunningTotal, "£0.00")

            ' The flag is raised only while the combo is set. The readback is then run explicitly.
            mblnPopping = True
            ssControls.SetComboValueFromColumn(Me.cboItems, 1, xlApp.Cells(mintRow, mgcItemID).Text, False)
            mblnPopping = False
            Call cboItemsReadBack()

            If gcRWS.CatalogueNoMandatory = "Y" Then
                'Make sure that Item is readback is run
            Else
                Me.txtDescription.Text = xlApp.Cells(mintRow, mgcDescription).Text
            End If
            Me.txtQty.Text = xlApp.Cells(mintRow, mgcQty).Text

            ssControls.SetComboValueFromColumn(Me.cboUoM1, 1, xlApp.Cells(mintRow, mgcUoMCode).Text, False)

            ' The value, not the shown text: a finished sheet shows prices with the currency sign.
            Me.txtPrice.Text = xlApp.Cells(mintRow, mgcPrice).Value

            If gcRWS.AllowPriceUom = "Y" Then
                ssControls.SetComboValueFromColumn(Me.cboUoM2, 1, xlApp.Cells(mintRow, mgcPPUoMCode).Text, False)
                mstrOldUoM(2) = Me.cboUoM2.SelectedValue
            End If
            ' A unit change then converts from the line's own units, as on a new line.
            mstrOldUoM(1) = Me.cboUoM1.SelectedValue

            ' A line without its own delivery date leaves the date box as it is.
            If xlApp.Cells(mintRow, mgcDelyDate).Text <> "" Then Me.dtpItemDelDate.Value = Convert.ToDateTime(xlApp.Cells(mintRow, mgcDelyDate).Text)
            Me.txtItemComments.Text = xlApp.Cells(mintRow, mgcExtComments).Text
            Me.txtItemRef.Text = xlApp.Cells(mintRow, mgcReference).Text
            Me.txtNominal.Text = xlApp.Cells(mintRow, mgcNominal).Text
            Me.txt1Acc.Text = xlApp.Cells(mintRow, mgcAccount).Text
            Me.txt2Acc.Text = xlApp.Cells(mintRow, mgc2Account).Text

            LockWorksheet()

            ' mintRow now points at the edited line, not the next free row. Adding, deleting and
            ' changing the item stay disabled until Update.
            Me.cboItems.Enabled = False
            Me.btnAddItem.Enabled = False
            Me.btnDeleteItem.Enabled = False
            Me.btnEditItem.Text = "Update"
        Else
            Call AddItemToExcel(True)
            'Update the item count and drop out of edit mode
            lngItemRowNo = gintHeaderRow
            While xlApp.Cells(lngItemRowNo, mgcLineNo).Text <> ""
                lngItemRowNo = lngItemRowNo + 1
            End While
            gintItemCount = lngItemRowNo - gcFirstItemLine
            mintRow = lngItemRowNo
            Me.btnAddItem.Enabled = True
            Me.btnDeleteItem.Enabled = True
            Me.btnEditItem.Text = "Edit"

        End If

        xlApp = Nothing

        Exit Sub
NotFound:
        ' A line that failed to load stays as it was: the next free row, the running total and the
        ' sheet's lock are put back.
        mblnPopping = False
        If Me.btnEditItem.Text = "Edit" Then
            mintRow = intOldRow
            mdblRunningTotal = dblOldTotal
            Me.txtRunTot.Text = Format(mdblRunningTotal, "£0.00")
            UnLockWorksheet()
            Globals.ThisAddIn.Application.Cells(4, 11) = mdblRunningTotal
            LockWorksheet()
        End If
        MessageBox.Show("Can't retrieve item for editing. The item on this line might not be in the items drop-down for some reason.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub
    Private Sub DeleteItemFromExcel()
        Dim strDeleteLineNo As String, lngDeleteLineNo As Integer, lngItemRowNo As Integer, lngBlankRowNo As Integer, i As Integer
        Dim xlApp As Microsoft.Office.Interop.Excel.Application

        If MessageBox.Show("This will delete an item from the requisition. Are you sure?", gdl.AppAndVersion(2), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            ' Same next-free-row rule as in EditItemInExcel. An entry that is not a line number
            ' is refused below, as a line with nothing on it.
            If mintRow <= gcFirstItemLine Then Exit Sub
            strDeleteLineNo = InputBox("Enter the Line number of the item you want to remove from the requisition (as shown in column A)", gdl.AppAndVersion(2), mintRow - gcFirstItemLine)

            If strDeleteLineNo = "" Then Exit Sub

            If Not Integer.TryParse(strDeleteLineNo, lngDeleteLineNo) Then lngDeleteLineNo = 0

            xlApp = Globals.ThisAddIn.Application
            'Check that the row is not blank
            lngItemRowNo = gintHeaderRow
            While xlApp.Cells(lngItemRowNo, mgcLineNo).Text <> ""
                lngItemRowNo = lngItemRowNo + 1
            End While

            If lngDeleteLineNo < 1 OrElse lngItemRowNo <= lngDeleteLineNo + gintHeaderRow Then
                MessageBox.Show("There is nothing to delete on Line " & strDeleteLineNo, gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            UnLockWorksheet()

            'Update the running total
            If rbTransfer.Checked = False Then
                mdblRunningTotal -= xlApp.Cells(lngDeleteLineNo + gintHeaderRow, mgcValue).Value
                xlApp.Cells(4, 11) = mdblRunningTotal
                Me.txtRunTot.Text = Format(mdblRunningTotal, "£0.00")
            End If

            xlApp.Rows(lngDeleteLineNo + gintHeaderRow).Select()
            ' Rows below move up, so every later line drops one row and is renumbered below.
            xlApp.Selection.Delete(shift:=Microsoft.Office.Interop.Excel.XlDirection.xlUp)
            xlApp.Cells(lngDeleteLineNo + gintHeaderRow, mgcLineNo).Select()

            If rbTransfer.Checked = False Then
                If Me.chkDefItem.Checked = True Then Me.chkDefItem.Checked = False
                Me.cboItems.Focus()
                ssControls.SelectComboBoxContents(cboItems)
            End If

            ' renumber rows (from the first item row; row 8 holds the headings)
            lngBlankRowNo = gcFirstItemLine
            i = 1
            While xlApp.Cells(lngBlankRowNo, mgcLineNo).Text <> ""
                xlApp.Cells(lngBlankRowNo, mgcLineNo) = i
                lngBlankRowNo = lngBlankRowNo + 1
                i = i + 1
            End While

            xlApp = Nothing

            LockWorksheet()

            ' Keeps mintRow on the next free row now that there is one line fewer.
            mintRow -= 1

            'Update the item count
            gintItemCount -= 1
            Me.txtQty.Text = ""
            Me.txtQtyTF.Text = ""

        End If

    End Sub

    Public Property FormMode() As String
        Get
            Return mstrFormMode
        End Get
        Set(ByVal value As String)
            mstrFormMode = value
        End Set
    End Property
    Public Property DocumentNo() As String
        Get
            Return mstrDocumentNo
        End Get
        Set(ByVal value As String)
            mstrDocumentNo = value
        End Set
    End Property

    Public Property AllDone() As Boolean
        Get
            Return mblnAllDone
        End Get
        Set(ByVal value As Boolean)
            mblnAllDone = value
        End Set
    End Property
End Class
