' Stand-in for the maker's framework (FenbeNix.Common): shared search and address dialogs.
Namespace FenbeNix.Common

    Public Module clsCommonForms

        ''' <summary>Runs strSQL (finished SQL text) and lets the user pick a row; Nothing when cancelled or nothing matched.</summary>
        Public Function ShowSearchListDoubleForm(dl As clsDatabaseLogon, strTitle As String, strMessage As String, strColumns() As String, strSQL As String, bln6 As Boolean, str7 As String, bln8 As Boolean, obj9 As Object) As clsSearchResult
            Return ShowSearchList(ssDataAccess.GetTable(dl.ConnectString, strSQL), strTitle, strMessage, strColumns)
        End Function

        ''' <summary>Lets the user pick an active purchase item of the logon's company; returns its ITEM_ID, "" when cancelled.</summary>
        Public Function ShowSelectItemForm(dl As clsDatabaseLogon, strRegistryKey As String, strLicence As String, bln4 As Boolean, bln5 As Boolean, str6 As String, str7 As String, str8 As String, bln9 As Boolean, bln10 As Boolean, bln11 As Boolean, obj12 As Object, str13 As String) As String
            Dim strSQL As String = "SELECT I.ITEM_ID, MI.DESCRIPTION FROM DSDBA.ITEMS I" &
                " INNER JOIN DSDBA.MODULE_ITEMS MI ON I.COMPANY = MI.COMPANY AND I.ITEM_ID = MI.ITEM_ID" &
                " WHERE I.COMPANY = @Company AND I.STATUS = 'A' AND MI.MODULE = 'PU' ORDER BY I.ITEM_ID"
            Dim rslt As clsSearchResult = ShowSearchList(ssDataAccess.GetTable(dl.ConnectString, strSQL, "@Company", dl.CompanyCode),
                                                         "Select Item", "Type part of a reference or description to narrow the list.", {"Item", "Description"})
            Return If(rslt Is Nothing, "", rslt.strCode)
        End Function

        ''' <summary>Asks for an address; returns it filled in (blank when cancelled, so callers can still read it).</summary>
        Public Function ShowCommonAddressForm(dl As clsDatabaseLogon, str2 As String, str3 As String, str4 As String, strMode As String, bln6 As Boolean, obj7 As Object, str8 As String) As clsAddress
            Dim cAddress As New clsAddress With {.DatabaseLogon = dl}
            Using frm As New frmAddressEntry
                frm.FormCaption = "Enter Address"
                frm.FormComment = "Enter the address to use for this requisition."
                frm.CommentsButtonAlwaysHidden = True
                frm.AcceptButtonIsOK()
                If frm.ShowDialog() = DialogResult.OK Then frm.CopyTo(cAddress)
            End Using
            Return cAddress
        End Function

        Private Function ShowSearchList(dt As DataTable, strTitle As String, strMessage As String, strColumns() As String) As clsSearchResult
            If dt.Rows.Count = 0 Then
                MessageBox.Show("Nothing was found to choose from.", strTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return Nothing
            End If
            Using frm As New frmSearchList(dt, strColumns)
                frm.FormCaption = strTitle
                frm.FormComment = strMessage
                frm.CommentsButtonAlwaysHidden = True
                frm.AcceptButtonIsOK()
                If frm.ShowDialog() <> DialogResult.OK Then Return Nothing
                Return frm.Result
            End Using
        End Function

    End Module

    ''' <summary>A filter box (txtFilter) over a list (lvwResults) of the rows of a table; OK takes the selected row.</summary>
    Friend Class frmSearchList
        Inherits FenbeNix.Net.frmMasterDialog

        Private ReadOnly mdt As DataTable
        Private ReadOnly txtFilter As New TextBox With {.Name = "txtFilter", .Location = New Point(60, 54), .Width = 250}
        Private ReadOnly lvwResults As New ListView With {.Name = "lvwResults", .View = View.Details, .FullRowSelect = True, .MultiSelect = False,
            .HideSelection = False, .Location = New Point(12, 82), .Size = New Size(456, 270),
            .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right}
        Friend Result As clsSearchResult

        Public Sub New(dt As DataTable, strColumns() As String)
            mdt = dt
            ClientSize = New Size(480, 400)
            Dim lblFilter As New Label With {.Text = "Find:", .AutoSize = True, .Location = New Point(12, 57)}
            Controls.AddRange(New Control() {lblFilter, txtFilter, lvwResults})
            For Each ctl As Control In New Control() {lblFilter, txtFilter, lvwResults}
                Controls.SetChildIndex(ctl, 0)
            Next
            For intColumn As Integer = 0 To dt.Columns.Count - 1
                Dim strHeading As String = If(strColumns IsNot Nothing AndAlso intColumn <= UBound(strColumns), strColumns(intColumn), dt.Columns(intColumn).ColumnName)
                lvwResults.Columns.Add(strHeading, If(intColumn = 0, 120, 300))
            Next
            AddHandler txtFilter.TextChanged, Sub() FillList()
            AddHandler lvwResults.SelectedIndexChanged, Sub() If lvwResults.SelectedItems.Count > 0 Then EnableOKButton() Else DisableOKButton()
            AddHandler lvwResults.DoubleClick, Sub() If lvwResults.SelectedItems.Count > 0 Then CloseWith(DialogResult.OK)
            AddHandler FormClosing, AddressOf Me_FormClosing
            FillList()
        End Sub

        ''' <summary>Lists the rows holding the filter text in any column.</summary>
        Private Sub FillList()
            Dim strFilter As String = txtFilter.Text.Trim
            lvwResults.BeginUpdate()
            lvwResults.Items.Clear()
            For Each dr As DataRow In mdt.Rows
                Dim strValues() As String = dr.ItemArray.Select(Function(o) ssDataAccess.Text(o)).ToArray
                If strFilter = "" OrElse strValues.Any(Function(s) s.IndexOf(strFilter, StringComparison.OrdinalIgnoreCase) >= 0) Then
                    lvwResults.Items.Add(New ListViewItem(strValues))
                End If
            Next
            lvwResults.EndUpdate()
            DisableOKButton()
        End Sub

        Private Sub Me_FormClosing(sender As Object, e As FormClosingEventArgs)
            If DialogResult <> DialogResult.OK Then Exit Sub
            If lvwResults.SelectedItems.Count = 0 Then
                e.Cancel = True
                Exit Sub
            End If
            Dim lvi As ListViewItem = lvwResults.SelectedItems(0)
            Result = New clsSearchResult With {.strCode = lvi.Text, .strDescription = If(lvi.SubItems.Count > 1, lvi.SubItems(1).Text, "")}
        End Sub

    End Class

    ''' <summary>Address fields (txtDescription, txtAddressName, txtAddress1 ... txtCountry).</summary>
    Friend Class frmAddressEntry
        Inherits FenbeNix.Net.frmMasterDialog

        Private Shared ReadOnly mstrFields() As String = {"Description", "AddressName", "Address1", "Address2", "Address3", "PostTown", "County", "Postcode", "Country"}
        Private Shared ReadOnly mstrLabels() As String = {"Description:", "Name:", "Address 1:", "Address 2:", "Address 3:", "Town:", "County:", "Postcode:", "Country:"}
        Private ReadOnly mtxtFields As New Dictionary(Of String, TextBox)

        Public Sub New()
            ClientSize = New Size(420, 54 + mstrFields.Length * 26 + 50)
            For intIndex As Integer = 0 To mstrFields.Length - 1
                Dim lbl As New Label With {.Text = mstrLabels(intIndex), .AutoSize = True, .Location = New Point(12, 57 + intIndex * 26)}
                Dim txt As New TextBox With {.Name = "txt" & mstrFields(intIndex), .Location = New Point(100, 54 + intIndex * 26), .Width = 300, .MaxLength = 80}
                mtxtFields(mstrFields(intIndex)) = txt
                Controls.Add(lbl)
                Controls.Add(txt)
                Controls.SetChildIndex(lbl, 0)
                Controls.SetChildIndex(txt, 0)
            Next
        End Sub

        Friend Sub CopyTo(cAddress As clsAddress)
            For Each strField As String In mstrFields
                CallByName(cAddress, strField, CallType.Let, mtxtFields(strField).Text.Trim)
            Next
        End Sub

    End Class

End Namespace
