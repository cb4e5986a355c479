''' <summary>
''' Edits the user options in a dialog: Load fills the controls from gcRWUO, and FormClosing writes
''' them back only when the dialog closes with OK and every check passes. Each failed check sets
''' e.Cancel and returns at once, so the form stays open and nothing is saved until the input is
''' fixed. The sublocation list depends on the chosen location, and cboLocation_SelectedIndexChanged
''' rebuilds it when the location changes. The mblnLoading flag stops that rebuild while the
''' location list itself is being filled.
''' </summary>
Public Class frmUserOptions
    ''' <summary>
    ''' True only while the location combo is being filled, so the selection events raised by that
    ''' fill do not rebuild the sublocation list.
    ''' </summary>
    Private mblnLoading As Boolean
    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        mblnLoading = True
        '------------------------------
        ' Populate location combo
        '------------------------------
        FenbeNix.Common.clsProactisPopulate.PopulateLocationCombo(gdl, cboLocation, False, False, Nothing, False, False)
        mblnLoading = False
        '------------------------------
        ' Show the current user options
        '------------------------------
        txtMyEmail.Text = gcRWUO.MyEmailAddress
        txtMyRequisitionerName.Text = gcRWUO.MyRequisitionerName
        txtTimeout.Text = gcRWUO.ConnectionTimeout
        chkExistingUser.Checked = gcRWUO.ExistingUser
        chkAutoConnect.Checked = gcRWUO.AutoConnect
        txtLastPersonalRequisitionRef.Text = gcRWUO.LastPersonalRequisitionRef
        ' NewWB is kept as the text "Y" or "N", and any value other than "Y" shows the box
        ' unchecked.
        chkAlwaysUseNewWorkbook.Checked = (gcRWUO.NewWB = "Y")
        txtDefaultZoomPort.Text = gcRWUO.ZoomPort
        txtDefaultZoomLand.Text = gcRWUO.ZoomLand
        txtTemplatesFolder.Text = gcRWUO.TemplatesFolder
        txtPrintOutputFolder.Text = gcRWUO.PrintOutputFolder
        txtRequisitionOutputFolder.Text = gcRWUO.RequisitionOutputFolder
        txtReportOutputFolder.Text = gcRWUO.ReportOutputFolder
        chkShowACinAccountCombos.Checked = gcRWUO.ShowACinAccountCombos
        ' Column 1 of each combo holds the stored value, and the matching row is selected.
        FenbeNix.Net.ssControls.SetComboValueFromColumn(cboLocation, 1, gcRWUO.MyLocation, False)
        FenbeNix.Net.ssControls.SetComboValueFromColumn(cboSubLocation, 1, gcRWUO.MySubLocation, False)

        '------------------------------
        'hide the font selector
        '------------------------------
        cboPreferredFont.Visible = False
        nudPreferredFontSize.Visible = False
    End Sub
 
    Private Sub Me_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing with any result other than OK discards all edits.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then
            Dim strMail As String = txtMyEmail.Text
            '------------------------------
            ' Validate email
            '------------------------------
            Select Case strMail
                ' A blank address can be saved only after the user confirms it, while a non-blank
                ' one must pass the email pattern test.
                Case ""
                    If MessageBox.Show("Are you sure you want to save a blank Email address?", gdl.AppAndVersion(2), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                        e.Cancel = True
                        Exit Sub
                    End If
                Case Else
                    If FenbeNix.Net.ssRegex.ssRegexTestEmailAddress(strMail, 1, False) = False Then
                        MessageBox.Show("The email address entered is invalid!", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        e.Cancel = True
                        Exit Sub
                    End If
            End Select

            '------------------------------
            ' Validate trader name
            '------------------------------
            If txtMyRequisitionerName.Text = "" Then
                ' Answering Yes accepts a blank trader name and continues with the other checks.
                If MessageBox.Show("Please ensure you enter your trader name!", gdl.AppAndVersion(2), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If

            '------------------------------
            ' Validate timeout
            '------------------------------
            If txtTimeout.Text = "" Then
                ' Yes continues, and a blank timeout keeps the one already set.
                If MessageBox.Show("Please enter a timeout value!", gdl.AppAndVersion(2), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                    txtTimeout.Focus()
                    e.Cancel = True
                    Exit Sub
                End If
            Else
                ' The timeout must be numeric and between 5 and 300 inclusive. For example, "abc"
                ' fails here, "4.5" fails the lower bound, and "300" passes.
                If IsNumeric(txtTimeout.Text) = False Then
                    MessageBox.Show("Your timeout value must be numeric.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    txtTimeout.Focus()
                    e.Cancel = True
                    Exit Sub
                ElseIf CDbl(txtTimeout.Text) < 5 Then
                    MessageBox.Show("Your timeout value must be 5 or greater.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    txtTimeout.Focus()
                    e.Cancel = True
                    Exit Sub
                ElseIf CDbl(txtTimeout.Text) > 300 Then
                    MessageBox.Show("Your timeout value must be 300 or less.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    txtTimeout.Focus()
                    e.Cancel = True
                    Exit Sub
                End If
            End If

            '------------------------------
            ' Check location
            '------------------------------
            If cboLocation.SelectedIndex <= 0 Then
                MessageBox.Show("You must set your preferred stock location.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                e.Cancel = True
                Exit Sub
            End If

            '------------------------------
            ' Check sublocation
            '------------------------------
            If cboSubLocation.SelectedIndex <= 0 Then
                MessageBox.Show("You must set your preferred stock sublocation.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                e.Cancel = True
                Exit Sub
            End If


            '------------------------------
            ' Save options to registry
            '------------------------------
            gcRWUO.MyEmailAddress = strMail
            gcRWUO.MyRequisitionerName = txtMyRequisitionerName.Text
            If txtTimeout.Text <> "" Then gcRWUO.ConnectionTimeout = txtTimeout.Text
            gcRWUO.LastPersonalRequisitionRef = txtLastPersonalRequisitionRef.Text
            gcRWUO.ExistingUser = chkExistingUser.Checked
            gcRWUO.AutoConnect = chkAutoConnect.Checked
            If chkAlwaysUseNewWorkbook.Checked = True Then
                gcRWUO.NewWB = "Y"
            Else
                gcRWUO.NewWB = "N"
            End If
            gcRWUO.ZoomPort = txtDefaultZoomPort.Text
            gcRWUO.ZoomLand = txtDefaultZoomLand.Text
            gcRWUO.TemplatesFolder = txtTemplatesFolder.Text
            gcRWUO.PrintOutputFolder = txtPrintOutputFolder.Text
            gcRWUO.RequisitionOutputFolder = txtRequisitionOutputFolder.Text
            gcRWUO.ReportOutputFolder = txtReportOutputFolder.Text
            gcRWUO.ShowACinAccountCombos = chkShowACinAccountCombos.Checked
            ' SelectedValue is stored rather than the shown text, matching the column 1 lookup
            ' used on load.
            gcRWUO.MyLocation = cboLocation.SelectedValue
            gcRWUO.MySubLocation = cboSubLocation.SelectedValue

            gcRWUO.SaveToRegistry()

        Else
        End If
    End Sub

    Private Sub cboLocation_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLocation.SelectedIndexChanged
        ' This skips the events raised while the location list is being filled, and skips the case
        ' where no real location is chosen.
        If mblnLoading = True OrElse cboLocation.SelectedIndex <= 0 Then Exit Sub
        If cboLocation.SelectedIndex = 0 Then
            cboSubLocation.SelectedIndex = 0
        Else
            ' The sublocation list is rebuilt for the newly selected location's value, so the user
            ' must pick a sublocation again.
            FenbeNix.Common.clsProactisPopulate.PopulateSubLocationsCombo(gdl, False, cboLocation.SelectedValue, False, cboSubLocation, Nothing, False, False, False, False, False)
        End If
    End Sub

    Private Sub btnTemplatesFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTemplatesFolder.Click
        ' The current text is passed as the starting folder, and the returned name replaces the
        ' field's contents.
        txtTemplatesFolder.Text = FenbeNix.Common.ssFileServicesCommon.ssBrowseForFolderName("Choose folder where templates are stored", txtTemplatesFolder.Text, "", False)
    End Sub

    Private Sub btnPrintOutputFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintOutputFolder.Click
        ' Works like the templates button, but for the folder where printed documents are saved.
        txtPrintOutputFolder.Text = FenbeNix.Common.ssFileServicesCommon.ssBrowseForFolderName("Choose folder to save contracts, invoices, etc", txtPrintOutputFolder.Text, "", False)
    End Sub

    Private Sub btnRequisitionOutputFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRequisitionOutputFolder.Click
        ' Works like the templates button, but for the folder where requisition spreadsheets are
        ' saved.
        txtRequisitionOutputFolder.Text = FenbeNix.Common.ssFileServicesCommon.ssBrowseForFolderName("Choose folder to save requisition spreadsheets", txtRequisitionOutputFolder.Text, "", False)
    End Sub

    Private Sub btnReportOutputFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReportOutputFolder.Click
        ' Works like the templates button, but for the folder where report spreadsheets are saved.
        txtReportOutputFolder.Text = FenbeNix.Common.ssFileServicesCommon.ssBrowseForFolderName("Choose folder to save report spreadsheets", txtReportOutputFolder.Text, "", False)
    End Sub
 
End Class
