' Stand-in for the maker's framework (FenbeNix.Net): helpers for combos, list boxes, text boxes and grids.
Namespace FenbeNix.Net

    Public Module ssControls

#Region "Combos"

        ''' <summary>Text of column intColumn of a bound item (DataRowView), or the item's text when the item is not a row.</summary>
        Private Function ColumnText(ctl As ListControl, objItem As Object, intColumn As Integer) As String
            Dim drv As DataRowView = TryCast(objItem, DataRowView)
            If drv Is Nothing Then Return ctl.GetItemText(objItem)
            If intColumn < 0 OrElse intColumn >= drv.Row.Table.Columns.Count Then Return ""
            Dim objValue As Object = drv.Row(intColumn)
            Return If(objValue Is DBNull.Value OrElse objValue Is Nothing, "", CStr(objValue))
        End Function

        ''' <summary>Selects the first item whose bound column intColumn (index into the bound table's columns)
        ''' equals objValue (trimmed text comparison); returns False and leaves the selection when none does.</summary>
        Public Function SetComboValueFromColumn(cbo As ComboBox, intColumn As Integer, objValue As Object, blnCaseSensitive As Boolean) As Boolean
            Dim strValue As String = If(objValue Is Nothing OrElse objValue Is DBNull.Value, "", CStr(objValue)).Trim
            For intIndex As Integer = 0 To cbo.Items.Count - 1
                If String.Compare(ColumnText(cbo, cbo.Items(intIndex), intColumn).Trim, strValue, Not blnCaseSensitive) = 0 Then
                    cbo.SelectedIndex = intIndex
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>Selects the first item whose displayed text equals strText (case-insensitive); returns False when none does.</summary>
        Public Function SetComboText(cbo As ComboBox, strText As String, bln1 As Boolean, bln2 As Boolean, bln3 As Boolean, bln4 As Boolean, str5 As String) As Boolean
            Dim intIndex As Integer = cbo.FindStringExact(If(strText, ""))
            If intIndex < 0 Then Return False
            cbo.SelectedIndex = intIndex
            Return True
        End Function

        Public Sub SelectComboBoxContents(cbo As ComboBox)
            cbo.Focus()
            If cbo.DropDownStyle <> ComboBoxStyle.DropDownList Then cbo.SelectAll()
        End Sub

#End Region

#Region "Text boxes"

        Public Sub SelectTextBoxContents(txt As TextBox, str As String)
            txt.SelectionStart = 0
            txt.SelectionLength = txt.TextLength
        End Sub

        ''' <summary>True when the text box holds a number (blank allowed only with blnAllowBlank, negative only with
        ''' blnAllowNegative, decimals not with blnWholeNumber); otherwise warns naming the field and selects the text.</summary>
        Public Function CheckValidNumberInTextBox(txt As TextBox, strFieldName As String, strCaption As String, blnAllowBlank As Boolean, blnAllowNegative As Boolean, blnWholeNumber As Boolean) As Boolean
            Dim strText As String = txt.Text.Trim
            Dim dblValue As Double
            Dim blnOK As Boolean
            If strText = "" Then
                blnOK = blnAllowBlank
            Else
                blnOK = Double.TryParse(strText, dblValue) AndAlso (blnAllowNegative OrElse dblValue >= 0) AndAlso (Not blnWholeNumber OrElse dblValue = Math.Truncate(dblValue))
            End If
            If Not blnOK Then
                MessageBox.Show(strFieldName.Replace("&", "").TrimEnd(":"c, " "c) & " must be a valid " & If(blnWholeNumber, "whole number", "number") & ".", strCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txt.Focus()
                SelectTextBoxContents(txt, "")
            End If
            Return blnOK
        End Function

#End Region

#Region "Grids"

        ''' <summary>Standard grid look: row header width, row height, alternating row colour, no user-added or deleted rows.</summary>
        Public Sub SetGridStyle(dgv As DataGridView, intRowHeaderWidth As Integer, intRowHeight As Integer, int3 As Integer, blnAllowAdd As Boolean, blnAllowDelete As Boolean, int6 As Integer, int7 As Integer)
            With dgv
                If intRowHeaderWidth > 0 Then .RowHeadersWidth = Math.Max(4, intRowHeaderWidth)
                If intRowHeight > 0 Then
                    .RowTemplate.Height = intRowHeight
                    For Each dgr As DataGridViewRow In .Rows
                        dgr.Height = intRowHeight
                    Next
                End If
                .AllowUserToAddRows = blnAllowAdd
                .AllowUserToDeleteRows = blnAllowDelete
                .AlternatingRowsDefaultCellStyle.BackColor = Color.FromArgb(240, 245, 255)
            End With
        End Sub

        ''' <summary>Number of rows whose check-box column intCheckColumn is ticked.</summary>
        Public Function GetSelectedInGrid(dgv As DataGridView, intCheckColumn As Integer, intReturnColumn As Integer, str As String) As Integer
            Dim intCount As Integer = 0
            For Each dgr As DataGridViewRow In dgv.Rows
                If dgr.IsNewRow Then Continue For
                Dim objValue As Object = dgr.Cells(intCheckColumn).Value
                If objValue IsNot Nothing AndAlso objValue IsNot DBNull.Value AndAlso CBool(objValue) Then intCount += 1
            Next
            Return intCount
        End Function

#End Region

#Region "List boxes"

        ''' <summary>Texts of the checked items (an empty array when none).</summary>
        Public Function GetCheckedListBoxArray(clb As CheckedListBox, bln As Boolean) As String()
            Return clb.CheckedItems.Cast(Of Object).Select(Function(o) clb.GetItemText(o)).ToArray
        End Function

        Public Function GetCheckedListBoxCount(clb As CheckedListBox) As Integer
            Return clb.CheckedItems.Count
        End Function

        ''' <summary>Number of selected items.</summary>
        Public Function GetListBoxCount(lst As ListBox) As Integer
            Return lst.SelectedIndices.Count
        End Function

        ''' <summary>Selects the first item whose displayed text equals strItem (case-insensitive), or else
        ''' whose value (ValueMember) does, so a code or a title both find their row.</summary>
        Public Sub SelectParticularItemInListBox(lst As ListBox, strItem As String)
            Dim intIndex As Integer = lst.FindStringExact(If(strItem, ""))
            If intIndex < 0 AndAlso lst.ValueMember <> "" Then
                SelectParticularValueInListBox(lst, strItem, lst.ValueMember)
            ElseIf intIndex >= 0 Then
                SelectOnly(lst, intIndex)
            End If
        End Sub

        ''' <summary>Selects the first row whose column strColumn (e.g. "CODE") equals strValue.</summary>
        Public Sub SelectParticularValueInListBox(lst As ListBox, strValue As String, strColumn As String)
            For intIndex As Integer = 0 To lst.Items.Count - 1
                Dim drv As DataRowView = TryCast(lst.Items(intIndex), DataRowView)
                Dim strText As String = If(drv IsNot Nothing AndAlso drv.Row.Table.Columns.Contains(strColumn), Convert.ToString(drv(strColumn)), lst.GetItemText(lst.Items(intIndex)))
                If String.Compare(strText.Trim, If(strValue, "").Trim, True) = 0 Then
                    SelectOnly(lst, intIndex)
                    Exit Sub
                End If
            Next
        End Sub

        Private Sub SelectOnly(lst As ListBox, intIndex As Integer)
            If lst.SelectionMode = SelectionMode.MultiSimple OrElse lst.SelectionMode = SelectionMode.MultiExtended Then lst.ClearSelected()
            lst.SelectedIndex = intIndex
            lst.TopIndex = Math.Max(0, intIndex - 2)
        End Sub

        ''' <summary>Selects every item (multi-select lists) or clears the selection.</summary>
        Public Sub SelectAllOrNoneInListBox(lst As ListBox, blnAll As Boolean)
            If Not blnAll OrElse lst.SelectionMode = SelectionMode.One OrElse lst.SelectionMode = SelectionMode.None Then
                lst.ClearSelected()
                If lst.SelectionMode = SelectionMode.One Then lst.SelectedIndex = -1
                Exit Sub
            End If
            lst.BeginUpdate()
            For intIndex As Integer = 0 To lst.Items.Count - 1
                lst.SetSelected(intIndex, True)
            Next
            lst.EndUpdate()
        End Sub

#End Region

    End Module

End Namespace
