Imports FenbeNix.Common
Imports FenbeNix.Net
Public Class frmStoresGR

    Private mstrMyRegistryKey As String
    Private mblnLoading As Boolean

    ' For Supplier data
    Private mdtSuppliers As DataTable       ' The data table - copy of clsGlobals.gdtSuppliers

    Private mstrAccount As String

    ' Parent Document properties - PO or GRN
    Private mstrParentDocumentNo As String
    Private mcParentDoc As clsDocument

    ' The document type return string
    Private mstrDocumentType As String


    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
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

        mblnLoading = True

        ' With no supplier table the selection controls and OK stay disabled.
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
            ' DataSource is set while mblnLoading is True, so the SelectedIndexChanged it raises
            ' exits before loading any orders.
            cboSupplier.DataSource = mdtSuppliers
            cboSupplier.ValueMember = "CODE"
            cboSupplier.DisplayMember = "DESCRIPTION"
        End If
        mblnLoading = False

        ' DocumentType must be set before the form loads. Any value other than "GR", including
        ' none, opens in return mode.
        If mstrDocumentType = "GR" Then
            rbGR.Checked = True
            ' FOR TEST, Select rec'd from a supplier, jump to supplier ZEN001 if in test mode
            If gdl.TestMode Then ssControls.SetComboValueFromColumn(cboSupplier, 1, "ZEN001", False)
        Else
            rbSR.Checked = True
        End If

    End Sub

    Private Sub Me_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Max is always saved, but position and size only in the normal state, so maximised or
        ' minimised bounds never replace the restored layout.
        ssWriteKeyInHKCU(mstrMyRegistryKey, "Max", Convert.ToString(WindowState = FormWindowState.Maximized))
        If WindowState = FormWindowState.Normal Then
            ssWriteKeyInHKCU(mstrMyRegistryKey, "Top", Convert.ToString(Top))
            ssWriteKeyInHKCU(mstrMyRegistryKey, "Left", Convert.ToString(Left))
            ssWriteKeyInHKCU(mstrMyRegistryKey, "Height", Convert.ToString(Height))
            ssWriteKeyInHKCU(mstrMyRegistryKey, "Width", Convert.ToString(Width))
        End If
    End Sub


    ''' <summary>
    ''' CheckedChanged fires on both buttons when the choice flips; only the newly checked one
    ''' switches the parent-document input and clears the screen.
    ''' </summary>
    Private Sub rbGR_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbGR.CheckedChanged
        If rbGR.Checked Then
            lblSelectParentDoc.Text = "Select purchase order"
            cboPO.Visible = True
            txtGRN.Visible = False
            ClearScreen()
        End If
    End Sub

    Private Sub rbSR_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSR.CheckedChanged
        If rbSR.Checked Then
            lblSelectParentDoc.Text = "Enter PO or GRN number"
            cboPO.Visible = False
            txtGRN.Visible = True
            ClearScreen()
        End If
    End Sub

    Private Sub cboSupplier_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSupplier.SelectedIndexChanged

        mstrAccount = ""

        ClearScreen()

        ' ClearScreen runs before this check, so binding the supplier list during load still
        ' clears the screen but loads no orders.
        If mblnLoading Then Exit Sub

        ' Index 0 counts as no supplier chosen, so only index 1 and above set the account and load
        ' that supplier's outstanding orders.
        If cboSupplier.SelectedIndex > 0 Then
            mstrAccount = cboSupplier.SelectedValue

            ' Populate the Order to be received
            If rbGR.Checked Then clsProactisPopulate.PopulateOutstandingOrdersCombo(gdl, cboPO, mstrAccount)
        End If

    End Sub

    Private Sub cboPO_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPO.SelectedIndexChanged

        ' A new Parent document is selected
        mstrParentDocumentNo = ""
        dgvData.Rows.Clear()

        ' Load the selected document
        If cboPO.SelectedIndex > 0 Then
            mstrParentDocumentNo = cboPO.SelectedValue
            ' A fresh document is built for each selection, and Show is enabled only when it
            ' loads.
            mcParentDoc = New clsDocument(Nothing, "")
            mcParentDoc.DatabaseLogon = gdl
            mcParentDoc.DocumentNumber = mstrParentDocumentNo
            If Not mcParentDoc.LoadFromDatabase(False, "") Then
                MessageBox.Show("Error loading PO: " & mcParentDoc.ErrorMessage, gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                btnShow.Enabled = False
            Else
                btnShow.Enabled = True
            End If
        End If
    End Sub

    Private Sub txtGRN_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGRN.TextChanged
        ' Any edit to the number clears the grid so old lines never sit beside a different number.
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

                ' With no PO loaded, or if its items fail to load, the grid stays empty and no
                ' message is shown.
                If mcParentDoc IsNot Nothing AndAlso mcParentDoc.LoadItemsFromDatabase(False, False, False) Then

                    ' Load document data to screen
                    Dim i As Short
                    i = 0
                    For Each cItem As clsDocItem In mcParentDoc.DocumentItems
                        With dgvData
                            .Rows.Add()

                            ' Cell indexes follow the designer's column order: item ID, hidden
                            ' RIS, description, ordered, delivered, quantity. Rows(i) matches the
                            ' new row only because the grid was cleared first.
                            .Rows(i).Cells(0).Value = cItem.ItemID
                            .Rows(i).Cells(1).Value = cItem.ReplicaItemSeq
                            .Rows(i).Cells(2).Value = cItem.Description
                            .Rows(i).Cells(3).Value = cItem.Quantity
                            .Rows(i).Cells(4).Value = cItem.DeliveredQty
                            ' Outstanding quantity is prefilled into the editable Quantity column:
                            ' 10 ordered and 4 delivered gives 6. It goes negative if delivered
                            ' exceeds ordered.
                            .Rows(i).Cells(5).Value = cItem.Quantity - cItem.DeliveredQty
                            .Rows(i).Cells(5).Style.BackColor = Color.LemonChiffon
                        End With

                        i += 1
                    Next

                    ' Make the grid look good.
                    With dgvData
                        For i = 0 To 5
                            .Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
                        Next i
                        ' Columns 3 to 5 hold quantities and are right aligned.
                        For i = 3 To 5
                            .Columns(i).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                            .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        Next i
                    End With

                    ssControls.SetGridStyle(dgvData, 12, 21, 0, False, False, 0, 0)

                End If

            End If

        Else
            ' Returning goods to a supplier; must have a supplier selected or a GR/P.O. number entered
            If cboSupplier.SelectedIndex <= 0 And txtGRN.Text = "" Then
                MessageBox.Show("You must select a supplier and/or enter a goods receipt number!", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
            End If

        End If

    End Sub

    Private Sub ClearScreen()
        Try
            ' Selecting index 0 throws when the combo has no items, so the fallback leaves nothing
            ' selected instead.
            cboPO.SelectedIndex = 0
        Catch
            cboPO.SelectedIndex = -1
        End Try
        txtGRN.Text = ""
        dgvData.Rows.Clear()
    End Sub

    ' Recieve the document type - GR or SR
    WriteOnly Property DocumentType() As String
        Set(value As String)
            Me.mstrDocumentType = value
        End Set
    End Property

End Class
