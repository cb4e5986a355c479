' Lists requisitions that have stored attachments, are cross-referenced to exactly one purchase
' order and are not yet recorded in DSDBA.PRW_FIXED, and copies a chosen requisition's attachments
' onto that order. Load restores window placement and filter choices from a per-user registry key.
' The radio buttons and the unpriced box refill the template combo. Picking a template loads mcPT
' and its reference headings, and picking a heading decides whether the value is typed or chosen.
' btnSearch_Click saves the filters, validates them and fills lvwDocuments. The base form's
' TakeActionNow event runs FixRequisition, which reruns the search so fixed requisitions drop out
' of the list.
Option Explicit On

Imports System.Data.SqlClient
Imports FenbeNix
Imports FenbeNix.Common
Imports FenbeNix.Common.clsFenbeNixCommonGlobals
Imports FenbeNix.Net
Imports FenbeNix.Net.ssRegistryServices
Imports FenbeNix.Net.ssDatesAndTimes
Imports FenbeNix.Net.ssOpSysServices

Public Class frmOLEFix

    ''' <summary>
    ''' HKCU subkey under which every setting of this form is read and written; it is built in
    ''' Me_Load before any other handler uses it.
    ''' </summary>
    Private mstrMyRegistryKey As String
    Private mstrPath As String
    Private mstrTempFileName As String
    ''' <summary>
    ''' Prototype of the chosen template, shared by the criteria lookups and the search filter; it
    ''' stays Nothing until a template past index 0 is picked.
    ''' </summary>
    Private mcPT As clsPrototype

    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mstrMyRegistryKey = gstrSystemKeys(2) & "\OLE Fix"
        ssCreateKeyInHKCU(mstrMyRegistryKey)

        ' The flag is written as CStr of a Boolean, so it reads back as "True" or "False".
        If ssReadKeyInHKCU(mstrMyRegistryKey, "Max", CStr(False), False) = "True" Then
            Me.WindowState = FormWindowState.Maximized
        Else
            ' Bounds are restored only for a normal window, matching Me_FormClosing, which writes
            ' them only in that state; height and width fall back to the designer size.
            Me.Top = CSng(ssReadKeyInHKCU(mstrMyRegistryKey, "Top", "0", False))
            Me.Left = CSng(ssReadKeyInHKCU(mstrMyRegistryKey, "Left", "0", False))
            Me.Height = CSng(ssReadKeyInHKCU(mstrMyRegistryKey, "Height", CStr(Me.Size.Height), False))
            Me.Width = CSng(ssReadKeyInHKCU(mstrMyRegistryKey, "Width", CStr(Me.Size.Width), False))
            Me.WindowState = FormWindowState.Normal
        End If

        ' Checking a radio button fires its CheckedChanged handler, so this fills the template
        ' combo; a stored value other than T or P leaves both buttons unchecked.
        Select Case ssReadKeyInHKCU(mstrMyRegistryKey, "TorP RQ", "T", False)
            Case "T"
                rbTemplates.Checked = True
            Case "P"
                rbPrototypes.Checked = True
        End Select

        ' Set after the radio buttons so that, if this changes the box, its handler refills the
        ' combo with the right T/P choice and the unpriced filter together.
        chkUnPriced.Checked = CBool(ssReadKeyInHKCU(mstrMyRegistryKey, "UnPriced", "False", False))

        ' Dates are stored as text and later reparsed with IsDate and CDate under the current
        ' culture, so the defaults are written in its short date form.
        txtDateFrom.Text = ssReadKeyInHKCU(mstrMyRegistryKey, "Date From", Format(ssFirstOfThisMonth(Date.Today), "d"), False)
        txtDateTo.Text = ssReadKeyInHKCU(mstrMyRegistryKey, "Date To", Format(Date.Today, "d"), False)

        mstrTempFileName = ssFolderAppDataMelviza("Requisitions") & "TempWordFile.docx"

        ' The action button stays off until a search succeeds or one row is selected.
        Me.DisableOKButton()

        lblFix.Visible = False
        ' Search is enabled later by ticking All requisitions or by entering or choosing a
        ' reference value.
        btnSearch.Enabled = False
    End Sub

    Private Sub Me_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Max is always written, but bounds only in the normal state, so closing while maximized
        ' or minimized keeps the last normal bounds.
        ssWriteKeyInHKCU(mstrMyRegistryKey, "Max", CStr(Me.WindowState = FormWindowState.Maximized))

        If WindowState = FormWindowState.Normal Then
            ssWriteKeyInHKCU(mstrMyRegistryKey, "Top", CStr(Me.Top))
            ssWriteKeyInHKCU(mstrMyRegistryKey, "Left", CStr(Me.Left))
            ssWriteKeyInHKCU(mstrMyRegistryKey, "Height", CStr(Me.Height))
            ssWriteKeyInHKCU(mstrMyRegistryKey, "Width", CStr(Me.Width))
        End If
    End Sub

    ''' <summary>
    ''' Switching radios fires both handlers; each acts only for the button being checked, so the
    ''' combo is filled once per switch.
    ''' </summary>
    Private Sub rbTemplates_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbTemplates.CheckedChanged
        If rbTemplates.Checked = True Then
            PopulatePrototypes()
        End If
    End Sub

    Private Sub rbPrototypes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbPrototypes.CheckedChanged
        If rbPrototypes.Checked = True Then
            PopulatePrototypes()
        End If
    End Sub

    ''' <summary>
    ''' Both states refill, since the box sets the show-all argument in PopulatePrototypes.
    ''' </summary>
    Private Sub chkUnPriced_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUnPriced.CheckedChanged

        PopulatePrototypes()

    End Sub

    Private Sub cboTemplate_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTemplates.SelectedIndexChanged

        ' Index 0 and no selection are ignored, so mcPT keeps whatever prototype was loaded
        ' before.
        If cboTemplates.SelectedIndex <= 0 Then
            Exit Sub
        End If

        ' mcPT is replaced before Retrieve, so after a failed retrieve it is not Nothing and the
        ' search's template check still passes.
        mcPT = New clsPrototype
        mcPT.ConnectString = clsGlobals.gdl.ConnectString
        mcPT.PrototypeNo = CInt(cboTemplates.SelectedValue)

        If Not mcPT.Retrieve() Then
            MessageBox.Show("Error retrieving prototype:" & vbNewLine & mcPT.ErrorMessage, clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            ' Reference criteria are offered only when AllowAdvancedSearch is "Y". Clearing the
            ' items sets SelectedIndex to -1, so the value passed is 0 and a null heading appears
            ' as "REFERENCE 0".
            If clsGlobals.gcRWS.AllowAdvancedSearch = "Y" Then
                cboCriteria.Items.Clear()
                PopulateReferenceHeadings(mcPT.PrototypeNo, mcPT.DocumentLabel, cboCriteria.SelectedIndex + 1)
            End If
        End If

    End Sub

    Private Sub chkAllReqs_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAllReqs.CheckedChanged
        ' Unticking does not turn Search off again; only later changes to the value inputs do.
        If chkAllReqs.Checked Then
            btnSearch.Enabled = True
        End If

        ' With All requisitions ticked, template and reference filters are locked because the
        ' search ignores them.
        cboTemplates.Enabled = Not chkAllReqs.Checked
        cboRefValue.Enabled = Not chkAllReqs.Checked
        cboCriteria.Enabled = Not chkAllReqs.Checked

    End Sub

    Private Sub cboCriteria_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCriteria.SelectedIndexChanged

        ' No selection (a template change clears the list) also clears both value inputs.
        If cboCriteria.SelectedIndex < 0 Then
            cboRefValue.SelectedIndex = -1
            txtRefValue.Text = ""
            Exit Sub
        End If

        ' The list position maps to a reference number: the third heading (index 2) selects
        ' REFERENCE_3. cboCriteria is only filled after a template pick, so mcPT is set here.
        PopulateReferences(mcPT.PrototypeNo, mcPT.DocumentLabel, cboCriteria.SelectedIndex + 1)

    End Sub

    Private Sub txtRefValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRefValue.TextChanged

        ' Search follows the typed value: an empty box turns it off.
        If txtRefValue.Text = "" Then
            btnSearch.Enabled = False
        Else
            btnSearch.Enabled = True
        End If

    End Sub

    Private Sub cboRefValue_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboRefValue.SelectedIndexChanged
        ' For a chosen value, Search is on only while an item is selected.
        If cboRefValue.SelectedIndex < 0 Then
            btnSearch.Enabled = False
        Else
            btnSearch.Enabled = True
        End If
    End Sub

    Private Sub lvwDocuments_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvwDocuments.SelectedIndexChanged
        ' Fixing is offered only for a single selected row.
        If lvwDocuments.SelectedItems.Count = 1 Then
            Me.EnableActionButton()
            lblFix.Visible = True
        Else
            Me.DisableActionButton()
            lblFix.Visible = False
        End If
    End Sub

    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearch.Click
        Dim strSQL As String
        Dim cnnSearch As New sqlclient.SqlConnection
        Dim dtFrom As Date, dtTo As Date

        ' The action stays off until this search completes without error.
        Me.DisableActionButton()

        ' Filters are saved before validation, so even a rejected search remembers them for the
        ' next load.
        If rbTemplates.Checked = True Then
            ssWriteKeyInHKCU(mstrMyRegistryKey, "TorP RQ", "T")
        Else
            ssWriteKeyInHKCU(mstrMyRegistryKey, "TorP RQ", "P")
        End If

        ssWriteKeyInHKCU(mstrMyRegistryKey, "UnPriced", chkUnPriced.Checked.ToString)

        ssWriteKeyInHKCU(mstrMyRegistryKey, "Date From", txtDateFrom.Text)
        ssWriteKeyInHKCU(mstrMyRegistryKey, "Date To", txtDateTo.Text)


        ' Each mode stores its own template choice, which PopulatePrototypes restores when that
        ' mode is shown again.
        If chkUnPriced.Checked Then
            ssWriteKeyInHKCU(mstrMyRegistryKey, "UnPriced Template", CStr(cboTemplates.SelectedValue))
        Else
            ssWriteKeyInHKCU(mstrMyRegistryKey, "Priced Template", CStr(cboTemplates.SelectedValue))
        End If

        ' A search by template needs one chosen, for example after All requisitions is ticked and
        ' unticked.
        If Not chkAllReqs.Checked AndAlso mcPT Is Nothing Then
            MessageBox.Show("You must select a requisition type!", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cboTemplates.Focus()
            Exit Sub
        End If

        If Not IsDate(txtDateFrom.Text) Then
            MessageBox.Show("The FROM date is invalid.", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtDateFrom.Focus()
            Exit Sub
        End If

        If Not IsDate(txtDateTo.Text) Then
            MessageBox.Show("The TO date is invalid.", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtDateTo.Focus()
            Exit Sub
        End If

        ' DateValue compares date parts only; a To date of the 1st against a From date of the 15th
        ' of the same month is rejected.
        If DateValue(txtDateTo.Text) < DateValue(txtDateFrom.Text) Then
            MessageBox.Show("The date range is invalid.", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        dtFrom = CDate(txtDateFrom.Text)
        dtTo = CDate(txtDateTo.Text)

        ' The third column is the purchase order that shares a MATCH_NO with the requisition in
        ' DOCUMENT_XREF. The count condition below requires exactly one such order, so this scalar
        ' subquery returns a single value.
        strSQL = "SELECT D.DOCUMENT_NO," & vbNewLine
        strSQL += " ISNULL(D.ACCOUNT_TITLE,'NOT SET')," & vbNewLine
        strSQL += " (SELECT DOCUMENT_NO" & vbNewLine
        strSQL += " FROM DSDBA.DOCUMENT_XREF" & vbNewLine
        strSQL += " WHERE MATCH_NO IN" & vbNewLine
        strSQL += " (SELECT MATCH_NO" & vbNewLine
        strSQL += " FROM DSDBA.DOCUMENT_XREF" & vbNewLine
        strSQL += " WHERE DOCUMENT_NO = D.DOCUMENT_NO)" & vbNewLine
        strSQL += " AND DOCUMENT_TYPE = 'PO')" & vbNewLine
        strSQL += " FROM DSDBA.DOCUMENTS D" & vbNewLine
        strSQL += " INNER JOIN DSDBA.DOCUMENT_OBJECTS DO" & vbNewLine
        strSQL += " ON D.DOCUMENT_NO = DO.DOCUMENT_NO" & vbNewLine
        strSQL += " WHERE D.DOCUMENT_TYPE = 'RQ'" & vbNewLine
        strSQL += " AND D.STATUS <> 'ZZ'" & vbNewLine
        strSQL += " AND DO.OLE_OBJECT IS NOT NULL" & vbNewLine
        ' Requisitions that FixRequisition has recorded are excluded, which is how a fixed
        ' requisition leaves the list on the rerun.
        strSQL += " AND D.DOCUMENT_NO NOT IN " & vbNewLine
        strSQL += " (SELECT DOCUMENT_NO" & vbNewLine
        strSQL += " FROM DSDBA.PRW_FIXED)" & vbNewLine
        strSQL += " AND (SELECT COUNT(DOCUMENT_NO)" & vbNewLine
        strSQL += " FROM DSDBA.DOCUMENT_XREF" & vbNewLine
        strSQL += " WHERE MATCH_NO IN" & vbNewLine
        strSQL += " (SELECT MATCH_NO" & vbNewLine
        strSQL += " FROM DSDBA.DOCUMENT_XREF" & vbNewLine
        strSQL += " WHERE DOCUMENT_NO = D.DOCUMENT_NO)" & vbNewLine
        strSQL += " AND DOCUMENT_TYPE = 'PO') = 1" & vbNewLine

        ' A visible text box means a typed value, matched as a substring: "123" finds "A1234".
        ' Otherwise the combo's text must match the column exactly.
        If Not chkAllReqs.Checked Then
            strSQL += " AND D.PROTOTYPE_NO = '" & mcPT.PrototypeNo & "'" & vbNewLine
            If txtRefValue.Visible Then
                strSQL += " AND D.REFERENCE_" & cboCriteria.SelectedIndex + 1 & " LIKE '%' + @RefValue + '%'" & vbNewLine
            Else
                strSQL += " AND D.REFERENCE_" & cboCriteria.SelectedIndex + 1 & " = @RefValue" & vbNewLine
            End If
        End If

        strSQL += " AND D.DOCUMENT_DATE >= '" & ssSQLDateString(dtFrom) & "'" & vbNewLine
        strSQL += " AND D.DOCUMENT_DATE <= '" & ssSQLDateString2359(dtTo) & "'"

        ' The list is cleared before the query runs, so an error leaves it empty.
        lvwDocuments.Items.Clear()

        cnnSearch.ConnectionString = clsGlobals.gdl.ConnectString
        cnnSearch.Open()

        Try
            Dim dtcmdSearch As New SqlCommand(strSQL, cnnSearch)
            Dim dtadpSearch As New SqlDataAdapter
            Dim dtsSearch As New DataSet("dsLookup")
            Dim dtrow As DataRow

            ' The parameter is added under the same condition that put @RefValue into the SQL
            ' text.
            If Not chkAllReqs.Checked Then
                If txtRefValue.Visible Then
                    dtcmdSearch.Parameters.AddWithValue("@RefValue", txtRefValue.Text)
                Else
                    dtcmdSearch.Parameters.AddWithValue("@RefValue", cboRefValue.Text)
                End If
            End If

            dtadpSearch.SelectCommand = dtcmdSearch
            dtadpSearch.Fill(dtsSearch, "Lookup")

            ' Row i becomes list item i because the list was cleared above. SubItems(0) is the
            ' item text, so the title is SubItems(1) and the order number SubItems(2), which
            ' FixRequisition reads.
            For i As Integer = 0 To dtsSearch.Tables(0).Rows.Count - 1
                dtrow = dtsSearch.Tables(0).Rows(i)

                With dtrow

                    lvwDocuments.Items.Add(.Item(0))
                    lvwDocuments.Items(i).SubItems.Add(.Item(1))
                    lvwDocuments.Items(i).SubItems.Add(.Item(2))

                End With

            Next

            ' The action is enabled even when no rows were found; FixRequisition then reports that
            ' nothing is selected.
            Me.EnableActionButton()
            lblFix.Visible = True

        Catch ex As Exception
            MessageBox.Show("Error searching:" & vbNewLine & ex.Message, clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        ' The connection is closed after both success and a caught error.
        cnnSearch.Close()
    End Sub

    Private Sub PopulatePrototypes()
        Dim strTorP As String
        Dim lngPrototypesFound As Integer
        Dim blnShowAll As Boolean

        ' Ticking Unpriced clears the show-all flag that goes to the combo filler.
        blnShowAll = Not chkUnPriced.Checked

        If rbTemplates.Checked Then
            strTorP = "T"
        Else
            strTorP = "P"
        End If

        ' The return value is the number of prototypes placed in the combo; zero stops before any
        ' saved choice is restored.
        lngPrototypesFound = clsTaltavelPopulate.PopulateUserPrototypesCombo(clsGlobals.gdl, cboTemplates, "PU", "RQ", strTorP, False, Nothing, "", "", "", False, True, blnShowAll, False)

        If lngPrototypesFound = 0 Then
            MessageBox.Show("You don't have access to any Requisition templates. Cannot Continue.", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        Else
            ' The template remembered for the current mode is reselected, with "<Select Template>"
            ' as the fallback.
            If chkUnPriced.Checked Then
                ssControls.SetComboValueFromColumn(cboTemplates, 0, ssReadKeyInHKCU(mstrMyRegistryKey, "UnPriced Template", "<Select Template>", False), False)
            Else
                ssControls.SetComboValueFromColumn(cboTemplates, 0, ssReadKeyInHKCU(mstrMyRegistryKey, "Priced Template", "<Select Template>", False), False)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills cboCriteria with one heading per TEXT_FIELDS row for the label, ordered by FIELD_NAME.
    ''' A null heading shows as "REFERENCE " plus intRef, and every such row gets the same number.
    ''' </summary>
    Private Sub PopulateReferenceHeadings(ByVal intProto As Integer, ByVal strLabel As String, ByVal intRef As Integer)
        Dim strSQL As String
        Dim cnn As New sqlclient.SqlConnection
        Dim i As Integer

        cnn.ConnectionString = clsGlobals.gdl.ConnectString
        cnn.Open()

        strSQL = "SELECT ISNULL(HEADING, 'REFERENCE " & intRef.ToString & "')" & vbNewLine
        strSQL += " FROM DSDBA.TEXT_FIELDS" & vbNewLine
        strSQL += " WHERE DOCUMENT_LABEL = @DocumentLabel" & vbNewLine
        strSQL += " ORDER BY FIELD_NAME"


        Dim dtcmdSearch As New sqlclient.SqlCommand(strSQL, cnn)
        Dim dtadpSearch As New sqlclient.SqlDataAdapter
        Dim dtsSearch As New DataSet("dsLookup")
        Dim dtrow As DataRow

        ' A null label is sent as an empty string, so the parameter always has a value.
        dtcmdSearch.Parameters.AddWithValue("@DocumentLabel", If(strLabel, ""))

        dtadpSearch.SelectCommand = dtcmdSearch
        dtadpSearch.Fill(dtsSearch, "Lookup")

        For i = 0 To dtsSearch.Tables(0).Rows.Count - 1

            dtrow = dtsSearch.Tables(0).Rows(i)

            cboCriteria.Items.Add(dtrow.Item(0))
        Next

        dtadpSearch = Nothing
        dtsSearch = Nothing
        cnn.Close()

    End Sub

    ''' <summary>
    ''' Decides how a reference value is entered, based on the TEXT_FIELDS display type of
    ''' REFERENCE_n for the label. A lookup type loads its values, a Yes/No type gets two fixed
    ''' items, and anything else uses the text box. A second query on DSDBA.UDI then shows the input
    ''' and label.
    ''' </summary>
    Private Sub PopulateReferences(ByVal intProto As Integer, ByVal strLabel As String, ByVal intRef As Integer)
        Dim strSQL As String
        Dim cnn As New sqlclient.SqlConnection
        Dim i As Integer
        Dim strRefDataType As String

        cnn.ConnectionString = clsGlobals.gdl.ConnectString
        cnn.Open()

        strSQL = "SELECT DISPLAY_TYPE," & vbNewLine
        strSQL += " ISNULL(HEADING, 'REFERENCE " & intRef.ToString & "')" & vbNewLine
        strSQL += " FROM DSDBA.TEXT_FIELDS" & vbNewLine
        strSQL += " WHERE DOCUMENT_LABEL = @DocumentLabel" & vbNewLine
        strSQL += " AND FIELD_NAME = 'REFERENCE_" & intRef.ToString & "'"


        Dim dtcmdSearch As New sqlclient.SqlCommand(strSQL, cnn)
        Dim dtadpSearch As New sqlclient.SqlDataAdapter
        Dim dtsSearch As New DataSet("dsLookup1")
        Dim dtrow As DataRow

        dtcmdSearch.Parameters.AddWithValue("@DocumentLabel", If(strLabel, ""))

        dtadpSearch.SelectCommand = dtcmdSearch
        dtadpSearch.Fill(dtsSearch, "Lookup1")

        Dim dtcmdSearch2 As sqlclient.SqlCommand
        Dim dtadpSearch2 As sqlclient.SqlDataAdapter
        Dim dtsSearch2 As DataSet
        Dim dtrow2 As DataRow

        ' Without a TEXT_FIELDS row, both inputs are shown. Because the search checks
        ' txtRefValue.Visible, such a value is matched as a substring of the typed text.
        If dtsSearch.Tables(0).Rows.Count = 0 Then
            strRefDataType = ""
            cboRefValue.Visible = True
            txtRefValue.Visible = True
            lblRefValue.Text = "Reference " & intRef.ToString
        Else
            dtrow = dtsSearch.Tables(0).Rows(0)

            strRefDataType = CStr(dtrow.Item(0))

            Select Case strRefDataType
                ' LB fields take their choices from TEXT_FIELD_LOOKUPS, sorted, after the combo is
                ' emptied.
                Case "LB"
                    cboRefValue.Visible = True
                    txtRefValue.Visible = False
                    lblRefValue.Text = CStr(dtrow.Item(1))

                    strSQL = "SELECT VALUE FROM DSDBA.TEXT_FIELD_LOOKUPS" & vbNewLine
                    strSQL += " WHERE DOCUMENT_LABEL = @DocumentLabel" & vbNewLine
                    strSQL += " AND FIELD_NAME = 'REFERENCE_" & intRef.ToString & "'" & vbNewLine
                    strSQL += " ORDER BY VALUE" & vbNewLine

                    dtcmdSearch2 = New sqlclient.SqlCommand(strSQL, cnn)
                    dtadpSearch2 = New sqlclient.SqlDataAdapter
                    dtsSearch2 = New DataSet("dsLookup2")

                    dtcmdSearch2.Parameters.AddWithValue("@DocumentLabel", If(strLabel, ""))

                    dtadpSearch2.SelectCommand = dtcmdSearch2
                    dtadpSearch2.Fill(dtsSearch2, "Lookup2")

                    cboRefValue.Items.Clear()
                    For i = 0 To dtsSearch2.Tables(0).Rows.Count - 1
                        dtrow2 = dtsSearch2.Tables(0).Rows(i)
                        cboRefValue.Items.Add(dtrow2.Item(0))
                    Next
                ' CB fields offer only "No" and "Yes", matched exactly against the column.
                Case "CB"
                    cboRefValue.Visible = True
                    txtRefValue.Visible = False
                    lblRefValue.Text = CStr(dtrow.Item(1))

                    cboRefValue.Items.Clear()
                    cboRefValue.Items.Add("No")
                    cboRefValue.Items.Add("Yes")

                Case Else
                    cboRefValue.Visible = False
                    txtRefValue.Visible = True
                    lblRefValue.Text = CStr(dtrow.Item(1))

            End Select
        End If


        ' intProto is an Integer, so it is placed into the SQL as digits.
        strSQL = "SELECT ACCESS_ALLOWED FROM DSDBA.UDI" & vbNewLine
        strSQL += " WHERE FIELD_NAME = 'REFERENCE_" & intRef.ToString & "'" & vbNewLine
        strSQL += " AND PROTOTYPE_NO = " & intProto & vbNewLine
        strSQL += " AND INPUT_METHOD = 'STANDARD'" & vbNewLine


        dtcmdSearch2 = New sqlclient.SqlCommand(strSQL, cnn)
        dtadpSearch2 = New sqlclient.SqlDataAdapter
        dtsSearch2 = New DataSet("dsLookup2")

        dtadpSearch2.SelectCommand = dtcmdSearch2
        dtadpSearch2.Fill(dtsSearch2, "Lookup2")

        ' Both branches show the input that suits the display type, along with its label. A
        ' matching UDI row also resets that input's background to the system window colour.
        If dtsSearch2.Tables(0).Rows.Count = 0 Then
            Select Case strRefDataType
                Case "LB"
                    cboRefValue.Visible = True
                Case "CB"
                    cboRefValue.Visible = True
                Case Else
                    txtRefValue.Visible = True
            End Select
            lblRefValue.Visible = True
        Else
            dtrow2 = dtsSearch2.Tables(0).Rows(0)

            Select Case strRefDataType
                Case "LB"
                    cboRefValue.Visible = True
                    cboRefValue.BackColor = Drawing.Color.FromKnownColor(Drawing.KnownColor.Window)
                Case "CB"
                    cboRefValue.Visible = True
                    cboRefValue.BackColor = Drawing.Color.FromKnownColor(Drawing.KnownColor.Window)
                Case Else
                    txtRefValue.Visible = True
                    txtRefValue.BackColor = Drawing.Color.FromKnownColor(Drawing.KnownColor.Window)
            End Select
            lblRefValue.Visible = True
        End If

        dtadpSearch = Nothing
        dtsSearch = Nothing
        dtadpSearch2 = Nothing
        dtsSearch2 = Nothing
        cnn.Close()

    End Sub

    ''' <summary>
    ''' The base form raises this for its action button, which the selection and search handlers
    ''' turn on and off.
    ''' </summary>
    Private Sub Me_TakeActionNow() Handles MyBase.TakeActionNow
        FixRequisition()
    End Sub

    ''' <summary>
    ''' Makes the header attachments of each selected requisition's purchase order the same as the
    ''' requisition's and records the requisition in DSDBA.PRW_FIXED, then reruns the search with
    ''' the current filters. btnSearch_Click does not use sender or e, so Nothing is passed.
    ''' </summary>
    Private Sub FixRequisition()
        Dim strRQ As String, strPO As String
        Dim lstDescriptions As New List(Of String)
        Dim cDO As Pro.clsDocumentObject

        ' Checked here as well, since the action is enabled after any search, even one that
        ' returned no rows.
        If lvwDocuments.SelectedItems.Count = 0 Then
            MessageBox.Show("Select a requisition to fix.", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        For Each lvwItem As ListViewItem In lvwDocuments.SelectedItems
            strRQ = lvwItem.Text
            ' The order number comes from the third list column, filled by the search's XREF
            ' subquery.
            strPO = lvwItem.SubItems(2).Text
            ' Each requisition gets its own connection, disposed at the end of its pass even when
            ' an Exit Sub leaves early.
            Using cnn As New SqlConnection(clsGlobals.gdl.ConnectString)
                cnn.Open()
                lstDescriptions.Clear()
                Dim cmd As New SqlCommand("SELECT DESCRIPTION FROM DSDBA.DOCUMENT_OBJECTS WHERE DOCUMENT_NO = @RQ", cnn)
                cmd.Parameters.AddWithValue("@RQ", strRQ)
                ' Descriptions are collected and the reader is closed before the copy. cnn runs
                ' the DELETE and INSERT later, and an open reader on it would block them.
                Using rdr As SqlDataReader = cmd.ExecuteReader()
                    While rdr.Read()
                        lstDescriptions.Add(rdr.GetString(0))
                    End While
                End Using

                ' Each of the requisition's attachments is copied, bytes and all, onto the order.
                For Each strDescription As String In lstDescriptions
                    cDO = New Pro.clsDocumentObject With {.ConnectString = clsGlobals.gdl.ConnectString, .DocumentNo = strRQ, .Description = strDescription}
                    ' DocumentNo moves to the order only when Retrieve succeeds. The check below
                    ' therefore catches a failed retrieve and a failed save alike, and reports
                    ' cDO.ErrorMessage.
                    If cDO.Retrieve() Then cDO.DocumentNo = strPO
                    If cDO.DocumentNo <> strPO OrElse Not cDO.Save() Then
                        MessageBox.Show("Error copying '" & strDescription & "' of " & strRQ & ": " & cDO.ErrorMessage, clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        ' Leaving here skips the PRW_FIXED record and the rerun. Requisitions
                        ' finished in earlier passes stay recorded, and the current one stays
                        ' listed.
                        Exit Sub
                    End If
                Next

                ' The order keeps no attachment the requisition lacks.
                cmd = New SqlCommand("DELETE FROM DSDBA.DOCUMENT_OBJECTS WHERE DOCUMENT_NO = @PO" &
                    " AND DESCRIPTION NOT IN (SELECT DESCRIPTION FROM DSDBA.DOCUMENT_OBJECTS WHERE DOCUMENT_NO = @RQ)", cnn)
                cmd.Parameters.AddWithValue("@PO", strPO)
                cmd.Parameters.AddWithValue("@RQ", strRQ)
                ' Example: the requisition has A and B, and the order had A and C. After the copy,
                ' this removes C, because C is not among the requisition's descriptions.
                cmd.ExecuteNonQuery()

                ' The order is marked as having attachments, as modOLE marks a document it attaches to.
                Dim cPD As New Pro.clsProactisDocument With {.ConnectString = clsGlobals.gdl.ConnectString, .Company = clsGlobals.gdl.CompanyCode, .DocumentNo = strPO}
                ' Same pattern as the copy: the flag is set only after a successful Retrieve, so a
                ' failed load shows up as Objects not being "Y".
                If cPD.Retrieve(False, "") Then cPD.Objects = "Y"
                If cPD.Objects <> "Y" OrElse Not cPD.Save() Then
                    MessageBox.Show("Error marking " & strPO & " as having attachments: " & cPD.ErrorMessage, clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If

                ' This row makes the search's NOT IN filter exclude the requisition from now on.
                cmd = New SqlCommand("INSERT INTO DSDBA.PRW_FIXED (DOCUMENT_NO, PO_DOCUMENT_NO, FIXED_AT) VALUES (@RQ, @PO, @FixedAt)", cnn)
                cmd.Parameters.AddWithValue("@RQ", strRQ)
                cmd.Parameters.AddWithValue("@PO", strPO)
                ' The time comes from the local clock.
                cmd.Parameters.AddWithValue("@FixedAt", Now)
                cmd.ExecuteNonQuery()
            End Using
        Next

        MessageBox.Show("Documents fixed.", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Information)

        ' The rerun saves the filters again and checks them again, then refills the list without
        ' the fixed requisitions.
        btnSearch_Click(Nothing, Nothing)

    End Sub

End Class
