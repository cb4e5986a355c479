' Maintains the user list from the DSDBA.PRW_USERS table through a grid and an add/update panel.
' Load restores the window placement from a per-user registry key, fills the user group combo and
' then the grid, and FormClosing writes the placement back. Double-clicking a logon copies that
' row into the panel and switches it to update mode by changing the button caption, which
' btnAdd_Click reads; ClearItemArea switches it back. The TakeActionNow handler checks every grid
' row, then saves or deletes each one through clsPRWUser and reloads the grid. mintEditRow links
' the double-click and the button, and it holds a valid row only while the panel is in update
' mode.
#Region " Imports "

Imports FenbeNix.Common
Imports FenbeNix.Net

Imports System.Data.SqlClient

#End Region

''' <summary>
''' Grid columns by index: 0 logon, 1 user group, 2 full name, 3 email address, 4 logged-on value, 5
''' reset logged-on tick, 6 delete tick; the tick columns are read as 1 when ticked.
''' </summary>
Public Class frmMaintainUsers

#Region " Form-level Variables "

    ''' <summary>
    ''' Built in Load and used again in FormClosing, so Load must run first or the placement is
    ''' written under an empty key.
    ''' </summary>
    Private mstrMyRegistryKey As String

    ''' <summary>
    ''' Grid row shown in the panel during an update; a Short, so CShort overflows beyond 32767
    ''' rows.
    ''' </summary>
    Private mintEditRow As Short

#End Region

#Region " Form Code "

    Private Sub frmMaintainUsers_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '// Set up the registry key for this form and populate the location and size, or max it
        mstrMyRegistryKey = gstrSystemKeys(2) & "\Users"
        ' The key is created before it is read, so a first run gets the defaults below.
        ssCreateKeyInHKCU(mstrMyRegistryKey)
        ' FormClosing writes CStr of a Boolean, so comparing with CStr(True) matches exactly what
        ' was stored.
        If ssReadKeyInHKCU(mstrMyRegistryKey, "Max", CStr(False), False) = CStr(True) Then
            Me.WindowState = FormWindowState.Maximized
        Else
            ' Stored text goes through CSng then CInt, so a value such as "120.6" becomes 121. Top
            ' and Left default to 0, while Height and Width default to the current size, which
            ' keeps the designer size on a first run.
            Me.Top = CInt(CSng(ssReadKeyInHKCU(mstrMyRegistryKey, "Top", "0", False)))
            Me.Left = CInt(CSng(ssReadKeyInHKCU(mstrMyRegistryKey, "Left", "0", False)))
            Me.Height = CInt(CSng(ssReadKeyInHKCU(mstrMyRegistryKey, "Height", CStr(Me.Size.Height), False)))
            Me.Width = CInt(CSng(ssReadKeyInHKCU(mstrMyRegistryKey, "Width", CStr(Me.Size.Width), False)))
            Me.WindowState = FormWindowState.Normal
        End If

        ' The combo is filled before the grid, because the double-click matches grid group values
        ' against it.
        PopulateUserGroupCombo(gdl, cboUserGroup, True, False, False)
        PopulateUsersGrid()

        '// Set the help file to the correct screen
        WebHelpURL = "http://www.vendor.example/Help/ReqWizard/Main/MaintainUsers.htm"

    End Sub

    Private Sub frmMaintainUsers_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        '// Save the window position and size
        ssWriteKeyInHKCU(mstrMyRegistryKey, "Max", CStr(Me.WindowState = FormWindowState.Maximized))
        ' Bounds are saved only in the normal state. A maximized or minimized close keeps the last
        ' normal bounds, and a minimized close also stores Max as False.
        If Me.WindowState = FormWindowState.Normal Then
            ssWriteKeyInHKCU(mstrMyRegistryKey, "Top", CStr(Me.Top))
            ssWriteKeyInHKCU(mstrMyRegistryKey, "Left", CStr(Me.Left))
            ssWriteKeyInHKCU(mstrMyRegistryKey, "Height", CStr(Me.Height))
            ssWriteKeyInHKCU(mstrMyRegistryKey, "Width", CStr(Me.Width))
        End If

    End Sub

    Private Sub dgvUsers_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvUsers.DoubleClick

        '// First check they have clicked on the first column, no point in popping out if not
        ' Only the logon column opens the edit area. Full name, email and the check boxes are
        ' edited in the grid itself.
        If dgvUsers.CurrentCell.ColumnIndex > 0 Then Exit Sub

        ' The combo is matched on column 1 of its items against the grid's group value. Blank name
        ' or email cells clear the boxes, so values from an earlier edit do not linger.
        With dgvUsers
            '// Populate the edit area from the grid
            mintEditRow = CShort(.CurrentRow.Index)
            txtUserName.Text = CStr(.Rows(mintEditRow).Cells(0).Value)
            SetComboValueFromColumn(cboUserGroup, 1, .Rows(mintEditRow).Cells(1).Value.ToString, False)
            If .Rows(mintEditRow).Cells(2).Value IsNot Nothing AndAlso Len(.Rows(mintEditRow).Cells(2).Value.ToString) > 0 Then txtFullName.Text = CStr(.Rows(mintEditRow).Cells(2).Value) Else txtFullName.Text = ""
            If .Rows(mintEditRow).Cells(3).Value IsNot Nothing AndAlso Len(.Rows(mintEditRow).Cells(3).Value.ToString) > 0 Then txtEmailAddress.Text = CStr(.Rows(mintEditRow).Cells(3).Value) Else txtEmailAddress.Text = ""
        End With

        ' The caption "Update" is the mode flag for btnAdd_Click. The logon is locked, so the save
        ' goes to the logon that was loaded.
        btnAdd.Text = "Update"
        gbUser.Text = "Update User (or cancel update)"
        txtUserName.Enabled = False
        btnCancelAdd.Enabled = True

    End Sub

    ''' <summary>
    ''' Runs in three passes: confirm the number of rows ticked for deletion, check every row, then
    ''' write every row. Nothing is written unless the first two passes complete.
    ''' </summary>
    Private Sub frmMaintainUsers_TakeActionNow() Handles Me.TakeActionNow

        Dim intLoop As Short

        '/////////////////////////////////////////////////////////////////////

        '// Data validation stage
        Dim lngSelected As Short = GetSelectedInGrid(dgvUsers, 6, 0, "")

        '// Tell them if they are going to be deleting multiple users
        If lngSelected > 0 Then
            ' With 3 rows ticked, the prompt reads "You have marked 3 users for deletion";
            ' answering No abandons the whole save.
            If MessageBox.Show("You have marked " & lngSelected & " users for deletion. Are you sure?", gdl.AppAndVersion(2), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Exit Sub
        End If

        With dgvUsers

            '/////////////////////////////////////////////////////////////////////

            '// Data validation stage
            For intLoop = 0 To CShort(.Rows.Count - 1)
                ' A row ticked in Delete? is deleted, not written, so its blanks do not matter.
                If .Rows(intLoop).Cells(6).Value = 1 Then Continue For
                '// Username
                If .Rows(intLoop).Cells(0).Value Is Nothing Then
                    ' A blank logon or group stops the save; rows are numbered from 1 as shown.
                    MessageBox.Show("Cannot save because you have left the first column blank on row " & intLoop + 1 & " !", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ' Stops at the first bad row. Because no row has been written yet, the
                    ' database is untouched.
                    Exit Sub
                End If
                ' Nothing and an empty string are separate cases in a grid cell, so both are
                ' tested for the logon and for the group.
                If .Rows(intLoop).Cells(0).Value = "" Then
                    MessageBox.Show("Cannot save because you have left the first column blank on row " & intLoop + 1 & " !", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
                '// Usergroup
                If .Rows(intLoop).Cells(1).Value Is Nothing Then
                    MessageBox.Show("Cannot save because you have left the second column blank on row " & intLoop + 1 & " !", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
                If .Rows(intLoop).Cells(1).Value = "" Then
                    MessageBox.Show("Cannot save because you have left the second column blank on row " & intLoop + 1 & " !", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
            Next intLoop

        End With

        With dgvUsers

            '/////////////////////////////////////////////////////////////////////

            '// Then we must be happy so let's save all the data
            Dim cUser As Common.clsPRWUser
            Dim intCountSaved As Short = 0
            Dim intCountDeleted As Short = 0
            Dim intCountFailed As Short = 0
            Dim strMessage As String

            ' Every row is written, whether it was changed or not, so unchanged users are saved
            ' again.
            For intLoop = 0 To CShort(.Rows.Count - 1)

                ' A fresh object for each row stops an optional full name or email from the
                ' previous row carrying over, since those are set only when present.
                cUser = New Common.clsPRWUser
                cUser.ConnectString = gdl.ConnectString
                '// Username
                cUser.Username = CStr(.Rows(intLoop).Cells(0).Value)
                '// Usergroup
                cUser.Usergroup = CStr(.Rows(intLoop).Cells(1).Value)
                '// Full Name
                If .Rows(intLoop).Cells(2).Value IsNot Nothing AndAlso Len(.Rows(intLoop).Cells(2).Value.ToString) > 0 Then cUser.FullName = CStr(.Rows(intLoop).Cells(2).Value)
                '// Email Address
                If .Rows(intLoop).Cells(3).Value IsNot Nothing AndAlso Len(.Rows(intLoop).Cells(3).Value.ToString) > 0 Then cUser.EmailAddress = CStr(.Rows(intLoop).Cells(3).Value)
                '// Reset logged on?
                If .Rows(intLoop).Cells(5).Value = 1 Then
                    ' A ticked reset stores "NONE", which PopulateUsersGrid then shows as a blank
                    ' cell.
                    cUser.LoggedOnAt = "NONE"
                Else
                    ' Without the reset tick the shown value is kept, and a blank cell is stored
                    ' as "NONE"; so a row shown blank stays "NONE".
                    If .Rows(intLoop).Cells(4).Value.ToString <> "" Then
                        cUser.LoggedOnAt = CStr(.Rows(intLoop).Cells(4).Value)
                    Else
                        cUser.LoggedOnAt = "NONE"
                    End If
                End If

                '// Save or delete
                If .Rows(intLoop).Cells(6).Value = 1 Then
                    ' A failed delete or save is counted and the loop carries on, so one failure
                    ' does not stop the other rows.
                    If cUser.Delete Then
                        intCountDeleted = CShort(intCountDeleted + 1)
                    Else
                        intCountFailed = CShort(intCountFailed + 1)
                    End If
                Else
                    If cUser.Save Then
                        intCountSaved = CShort(intCountSaved + 1)
                    Else
                        intCountFailed = CShort(intCountFailed + 1)
                    End If
                End If

            Next intLoop

            '// Then repopulate so you can see the changes
            PopulateUsersGrid()

            '/////////////////////////////////////////////////////////////////////

            strMessage = "User List saved successfully, updated as follows:"
            ' The saved count always appears, even when it is 0, while the deleted and failure
            ' lines appear only when above 0. Example: 5 saved, 1 deleted and 0 failed gives the
            ' saved and deleted lines only.
            strMessage &= vbNewLine & "Users saved to system: " & intCountSaved

            '// If nothing could be deleted then don't bother you with it
            If intCountDeleted > 0 Then strMessage &= vbNewLine & "Users deleted: " & intCountDeleted
            If intCountFailed > 0 Then strMessage &= vbNewLine & "Update failures: " & intCountFailed
            MessageBox.Show(strMessage, gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Information)

        End With

    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click

        Dim blnAdding As Boolean

        ' The caption set by the double-click or by ClearItemArea decides whether this is an add
        ' or an update.
        If btnAdd.Text = "Add" Then
            blnAdding = True
        Else
            blnAdding = False
        End If

        '// Validate the entry
        If ValidateUser(blnAdding) = False Then Exit Sub

        '// Then we must be happy so let's save some data first
        Dim cUser As clsPRWUser
        Dim intNextGridRow As Short
        cUser = New clsPRWUser
        ' In update mode no Retrieve is done, so the user is written with the panel's values only.
        cUser.ConnectString = gdl.ConnectString
        cUser.Username = txtUserName.Text
        cUser.Usergroup = CStr(cboUserGroup.SelectedValue)
        cUser.FullName = txtFullName.Text
        '// If no email address then don't set the email address column at all
        If txtEmailAddress.Text <> "" Then cUser.EmailAddress = txtEmailAddress.Text
        If cUser.Save Then
            MessageBox.Show("User added successfully.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' On failure the panel keeps its values, so the entry can be corrected and tried
            ' again.
            MessageBox.Show("User not added: " & cUser.ErrorMessage & "!", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Error)
            cUser = Nothing
            Exit Sub
        End If

        '// Then you can add the lookup to the grid and reset the add area.
        If blnAdding = True Then
            With dgvUsers
                ' The row count before Add is the new row's index: with 10 rows, the new row is
                ' 10.
                intNextGridRow = CShort(.Rows.Count)
                .Rows.Add()
                .Rows(intNextGridRow).Cells(0).Value = cUser.Username
                .Rows(intNextGridRow).Cells(1).Value = cUser.Usergroup
                .Rows(intNextGridRow).Cells(2).Value = cUser.FullName
                .Rows(intNextGridRow).Cells(3).Value = cUser.EmailAddress
                ' A blank logged-on value and 0 in both tick columns mean a later TakeActionNow
                ' stores "NONE" and saves rather than deletes.
                .Rows(intNextGridRow).Cells(4).Value = ""
                .Rows(intNextGridRow).Cells(5).Value = 0
                .Rows(intNextGridRow).Cells(6).Value = 0
            End With
        Else
            '// Update the grid row with the data that has been saved
            With dgvUsers
                ' Only the four edited cells are patched; the logged-on value and the ticks in the
                ' row are left as they were.
                .Rows(mintEditRow).Cells(0).Value = txtUserName.Text
                .Rows(mintEditRow).Cells(1).Value = cboUserGroup.SelectedValue
                .Rows(mintEditRow).Cells(2).Value = txtFullName.Text
                .Rows(mintEditRow).Cells(3).Value = txtEmailAddress.Text
            End With
        End If

        cUser = Nothing

        ' Returns the panel to add mode after either path.
        ClearItemArea()

    End Sub

    Private Sub btnCancelAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelAdd.Click
        ClearItemArea()
    End Sub

#End Region

#Region " Routines And Functions "

    ''' <summary>
    ''' The grid is rebuilt from scratch, so any unsaved edits in the grid are lost. For that reason
    ''' TakeActionNow calls this only after writing.
    ''' </summary>
    Private Sub PopulateUsersGrid()

        '// Populate grid with the current users that are set up in the PRW_USERS table as a lookup
        Dim sqlclsDBConn As New SqlClient.SqlConnection
        sqlclsDBConn.ConnectionString = gdl.ConnectString
        sqlclsDBConn.Open()
        Dim strSQL As String
        strSQL = "SELECT *" & vbNewLine
        strSQL &= " FROM DSDBA.PRW_USERS" & vbNewLine
        strSQL &= " ORDER BY USERNAME"
        Dim intLoop As Integer
        Dim cmdLookup As New SqlCommand(strSQL, sqlclsDBConn)
        Dim dadLookup As New SqlDataAdapter
        Dim dstLookup As New DataSet("dsLookup")
        dadLookup.SelectCommand = cmdLookup
        dadLookup.Fill(dstLookup, "Lookup")
        ' The grid is emptied first, so grid row intLoop lines up with data row intLoop.
        dgvUsers.Rows.Clear()
        Dim drLookupRow As DataRow
        For intLoop = 0 To dstLookup.Tables(0).Rows.Count - 1
            drLookupRow = dstLookup.Tables(0).Rows(intLoop)
            With dgvUsers
                .Rows.Add()
                .Rows(intLoop).Cells(0).Value = drLookupRow("USERNAME")
                .Rows(intLoop).Cells(1).Value = drLookupRow("USERGROUP")
                ' Null name or email cells are left empty, and the Nothing checks elsewhere allow
                ' for that.
                If Not drLookupRow.IsNull("FULL_NAME") Then
                    .Rows(intLoop).Cells(2).Value = drLookupRow("FULL_NAME")
                End If
                If Not drLookupRow.IsNull("EMAIL_ADDRESS") Then
                    .Rows(intLoop).Cells(3).Value = drLookupRow("EMAIL_ADDRESS")
                End If
                '// Show nothing where the user is not logged on ('NONE'). The checkbox
                '// then sets the 'NONE' flag (or not) when saving
                If drLookupRow.IsNull("LOGGED_ON_AT") Then
                    ' Both a null value and "NONE" show as blank, so a saved row turns a null into
                    ' "NONE".
                    .Rows(intLoop).Cells(4).Value = DBNull.Value
                ElseIf drLookupRow("LOGGED_ON_AT") = "NONE" Then
                    .Rows(intLoop).Cells(4).Value = DBNull.Value
                Else
                    .Rows(intLoop).Cells(4).Value = drLookupRow("LOGGED_ON_AT")
                End If
                ' The tick columns start at 0 because the save compares them with 1.
                .Rows(intLoop).Cells(5).Value = 0
                .Rows(intLoop).Cells(6).Value = 0
            End With
        Next intLoop
        dadLookup = Nothing
        dstLookup = Nothing
        sqlclsDBConn.Close()
        '// Add the grid styling.
        SetGridStyle(dgvUsers, 12, 21, 0, False, False, 0, 0)

    End Sub

    Private Function ValidateUser(ByVal blnAdding As Boolean) As Boolean

        ' Starts as False; each failing check shows a message, focuses its control and exits, so
        ' only passing every check returns True.
        ValidateUser = False

        '// Existing user validation
        If blnAdding = True Then
            ' The logon is checked only when adding, because in update mode the box is locked to
            ' an existing user.
            If txtUserName.Text = "" Then
                MessageBox.Show("You must enter a user logon.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtUserName.Focus()
                Exit Function
            Else
                Dim cUser As clsPRWUser
                cUser = New clsPRWUser
                cUser.ConnectString = gdl.ConnectString
                cUser.Username = txtUserName.Text
                ' A successful Retrieve means the logon is already taken, so the add is refused.
                If cUser.Retrieve Then
                    MessageBox.Show("The user logon you entered is already in use!", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    txtUserName.Focus()
                    cUser = Nothing
                    Exit Function
                End If
                cUser = Nothing
            End If
        End If

        ' Index 0, which ClearItemArea selects, counts as no group chosen.
        If cboUserGroup.SelectedIndex < 1 Then
            MessageBox.Show("You must select a user group.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cboUserGroup.Focus()
            Exit Function
        End If

        If txtFullName.Text = "" Then
            MessageBox.Show("You must enter the user's full name.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtFullName.Focus()
            Exit Function
        End If

        ' The email is optional; only a non-empty entry is tested by the regex check.
        If txtEmailAddress.Text <> "" Then
            If ssRegexTestEmailAddress(txtEmailAddress.Text, 1, False) = False Then
                MessageBox.Show("The email address you have entered is not a valid email address!", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                txtEmailAddress.Focus()
                Exit Function
            End If
        End If

        ValidateUser = True

    End Function

    ''' <summary>
    ''' mintEditRow is not reset here; it is read again only after the next double-click sets it.
    ''' </summary>
    Private Sub ClearItemArea()

        btnAdd.Text = "Add"
        gbUser.Text = "Add User"
        txtUserName.Enabled = True
        txtUserName.Text = ""
        cboUserGroup.SelectedIndex = 0
        txtFullName.Text = ""
        txtEmailAddress.Text = ""
        txtUserName.Focus()
        btnCancelAdd.Enabled = False

    End Sub

#End Region

End Class
