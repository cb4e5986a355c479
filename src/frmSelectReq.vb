' Lets the user search requisition documents and pick one, whose number the caller then reads from
' SelectedDocument. The search can filter by requisitioner, user reference, template, requisition
' number, supplier and date range, plus one further reference field when advanced search is
' allowed. Load restores the window geometry and the last filter values from a per-user registry
' key; the search saves the filters back, and closing saves the geometry. Choosing a template
' retrieves it into mcPT, whose document label later prefixes the requisition number and selects
' the reference field setup. Picking a result row loads its items and enables OK; double-clicking
' closes with OK, and any other close empties the selection.
Imports System.Data.SqlClient

Imports FenbeNix.Net
Imports FenbeNix.Common

Public Class frmSelectReq

  ''' <summary>
  ''' Registry subkey under HKCU that holds this form's geometry and remembered filters. It is built
  ''' in Me_Load, so every read and write of it depends on Load having run first.
  ''' </summary>
  Private mstrMyRegistryKey As String
  Private mstrFormMode As String
  ''' <summary>
  ''' Document number of the chosen row, returned through SelectedDocument. FormClosing empties it
  ''' unless the dialog ends with OK.
  ''' </summary>
  Private mstrSelectedDocument As String

  Private mblnLoading As Boolean

  ''' <summary>
  ''' Template retrieved by the last non-placeholder choice in cboTemplates. It stays Nothing until
  ''' then, which cboRef_SelectedIndexChanged checks before using it; btnSearch reads its
  ''' DocumentLabel only while a template is selected.
  ''' </summary>
  Private mcPT As clsPrototype

#Region " W i n d o w s   C o n t r o l s "

  Private Sub Me_Load( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs) _
    Handles MyBase.Load

    'Get values from registry (if any)
    'If they exist, resize and relocate form
    '---------------------------------------
    mstrMyRegistryKey = clsFenbeNixCommonGlobals.gstrSystemKeys(2) & "\Search"
    Call ssCreateKeyInHKCU(mstrMyRegistryKey)
    ' The flag is stored as the text of a Boolean, so only the exact text "True" maximizes.
    ' Otherwise Top and Left fall back to 0 and the size falls back to the designer size.
    If ssReadKeyInHKCU(mstrMyRegistryKey, "Max", Convert.ToString(False), False) = "True" Then
      Me.WindowState = FormWindowState.Maximized
    Else
      Me.Top = Convert.ToSingle(ssReadKeyInHKCU(mstrMyRegistryKey, "Top", "0", False))
      Me.Left = Convert.ToSingle(ssReadKeyInHKCU(mstrMyRegistryKey, "Left", "0", False))
      Me.Height = Convert.ToSingle(ssReadKeyInHKCU(mstrMyRegistryKey, "Height", Convert.ToString(Me.Size.Height), False))
      Me.Width = Convert.ToSingle(ssReadKeyInHKCU(mstrMyRegistryKey, "Width", Convert.ToString(Me.Size.Width), False))
      Me.WindowState = FormWindowState.Normal
    End If

    'If App is running in "Convert to..." mode
    'then change the form's caption appropriately
    '--------------------------------------------
    Me.Text = "Select Requisition to " & mstrFormMode

    mblnLoading = True

    cboSupplier.DataSource = gdtSuppliers
    cboSupplier.ValueMember = "CODE"
    cboSupplier.DisplayMember = "DESCRIPTION"

    ' The reference choice lists "<?>" followed by reference numbers 1 to 6, leaving out the two
    ' already searched through the requisitioner and user reference boxes. For example, with those
    ' set to "1" and "3" the list is "<?>", "2", "4", "5", "6".
    cboRef.Items.Clear()
    cboRef.Items.Add("<?>")
    If gcRWS.RefForRequisitioner <> "1" And gcRWS.RefForUserRef <> "1" Then cboRef.Items.Add("1")
    If gcRWS.RefForRequisitioner <> "2" And gcRWS.RefForUserRef <> "2" Then cboRef.Items.Add("2")
    If gcRWS.RefForRequisitioner <> "3" And gcRWS.RefForUserRef <> "3" Then cboRef.Items.Add("3")
    If gcRWS.RefForRequisitioner <> "4" And gcRWS.RefForUserRef <> "4" Then cboRef.Items.Add("4")
    If gcRWS.RefForRequisitioner <> "5" And gcRWS.RefForUserRef <> "5" Then cboRef.Items.Add("5")
    If gcRWS.RefForRequisitioner <> "6" And gcRWS.RefForUserRef <> "6" Then cboRef.Items.Add("6")
    ' Preselects the first reference number, falling back to the placeholder if the list holds
    ' only one entry.
    Try
      cboRef.SelectedIndex = 1
    Catch ex As Exception
      cboRef.SelectedIndex = 0
    End Try
    ' Setting SelectedIndex above raises cboRef_SelectedIndexChanged, which shows the reference
    ' label and combo. They are therefore hidden again here until More is pressed.
    lblRef.Visible = False
    cboRef.Visible = False
    lblRefValue.Visible = False
    txtRefValue.Visible = False
    cboRefValue.Visible = False

    mblnLoading = False

    ' Checking a radio button raises its CheckedChanged handler, which fills cboTemplates. Setting
    ' chkUnPriced next fills it again when the stored value differs from the current one, and also
    ' locks the supplier choice for unpriced searches.
    Select Case ssReadKeyInHKCU(mstrMyRegistryKey, "TorP RQ", "T", False)
      Case "T" : rbTemplates.Checked = True
      Case "P" : rbPrototypes.Checked = True
    End Select
    chkUnPriced.Checked = Convert.ToBoolean(ssReadKeyInHKCU(mstrMyRegistryKey, "UnPriced", "False", False))

    txtRequisitioner.Text = ssReadKeyInHKCU(mstrMyRegistryKey, "Requisitioner", gcRWUO.MyRequisitionerName, True)
    txtUserReference.Text = ssReadKeyInHKCU(mstrMyRegistryKey, "User Ref", gcRWUO.LastPersonalRequisitionRef, True)
    ' The supplier is restored after chkUnPriced, so a remembered supplier replaces the first
    ' entry that the unpriced handler may have selected.
    ssControls.SetComboValueFromColumn(cboSupplier, 1, ssReadKeyInHKCU(mstrMyRegistryKey, "Supplier", "", False), False)

    ' The date range defaults to the first of this month through today, in the culture's short
    ' date form, which the search reads back.
    txtDatesFrom.Text = ssReadKeyInHKCU(mstrMyRegistryKey, "Date From", Format(ssFirstOfThisMonth(Date.Today), "d"), False)
    txtDatesTo.Text = ssReadKeyInHKCU(mstrMyRegistryKey, "Date To", Format(Date.Today, "d"), False)

    ' Nothing is selected in the result list yet, so OK starts disabled; PopulateDocItems enables
    ' it.
    Call DisableOKButton()

  End Sub

  Private Sub Me_FormClosing( _
    ByVal sender As Object, _
    ByVal e As System.Windows.Forms.FormClosingEventArgs) _
    Handles MyBase.FormClosing

    'If form's MinMaxState is changed to "Maximized"
    'then record this in the registry.
    'Otherwise, only save the form's last size in the registry
    '--------------------------------------------------------
    ssWriteKeyInHKCU(mstrMyRegistryKey, "Max", Convert.ToString(Me.WindowState = FormWindowState.Maximized))
    If Me.WindowState = FormWindowState.Normal Then
      ssWriteKeyInHKCU(mstrMyRegistryKey, "Top", Convert.ToString(Me.Top))
      ssWriteKeyInHKCU(mstrMyRegistryKey, "Left", Convert.ToString(Me.Left))
      ssWriteKeyInHKCU(mstrMyRegistryKey, "Height", Convert.ToString(Me.Height))
      ssWriteKeyInHKCU(mstrMyRegistryKey, "Width", Convert.ToString(Me.Width))
    End If

    ' Only an OK result keeps the selection; Cancel, the close box or any other close leaves
    ' SelectedDocument empty for the caller.
    If Me.DialogResult = Windows.Forms.DialogResult.OK Then
    Else
      mstrSelectedDocument = ""
    End If

  End Sub

  Private Sub rbTemplates_CheckedChanged( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs) _
    Handles rbTemplates.CheckedChanged
    ' Each radio handler acts only on the button that became checked, since unchecking the other
    ' one raises the event too. One switch therefore fills the template list once.
    If rbTemplates.Checked Then Call PopulatePrototypes()
  End Sub

  Private Sub rbPrototypes_CheckedChanged( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles rbPrototypes.CheckedChanged
    If rbPrototypes.Checked Then Call PopulatePrototypes()
  End Sub

  Private Sub chkUnPriced_CheckedChanged( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles chkUnPriced.CheckedChanged

    ' The template list is refilled because PopulatePrototypes passes the priced flag to the
    ' populate call and restores the template remembered for the priced or unpriced case.
    Call PopulatePrototypes()

    ' Selecting the first supplier entry removes the supplier filter, since btnSearch adds the
    ' ACCOUNT condition only for an index above 0.
    cboSupplier.Enabled = Not chkUnPriced.Checked
    If chkUnPriced.Checked Then cboSupplier.SelectedIndex = 0

  End Sub

  Private Sub cboTemplate_SelectedIndexChanged( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs) _
    Handles cboTemplates.SelectedIndexChanged

    ' Index 0 is the placeholder entry; choosing it leaves mcPT holding the previously retrieved
    ' template.
    If cboTemplates.SelectedIndex <= 0 Then Exit Sub

    mcPT = New clsPrototype

    With mcPT

      .ConnectString = gdl.ConnectString
      .PrototypeNo = cboTemplates.SelectedValue
      ' Retrieve uses the shared connect string and the selected prototype number. On failure its
      ' error text is shown and no reference setup is done.
      If .Retrieve = False Then
        MessageBox.Show("Error retrieving prototype:" & vbNewLine & .ErrorMessage, gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Exit Sub
      End If

      ' Only a reference chosen after More is set up; the one chosen on load stays hidden.
      If gcRWS.AllowAdvancedSearch = "Y" Then
        If cboRef.SelectedIndex > 0 AndAlso cboRef.Visible Then Call PopulateReferences(.PrototypeNo, .DocumentLabel, cboRef.Text)
      End If

    End With

  End Sub

  Private Sub cboRef_SelectedIndexChanged( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
        Handles cboRef.SelectedIndexChanged

    ' The reference choice stays in view; its value input is set up again below.
    lblRef.Visible = True
    cboRef.Visible = True
    lblRefValue.Visible = False
    txtRefValue.Visible = False
    cboRefValue.Visible = False

    ' This needs mcPT, which is only set once a template has been selected and retrieved; a
    ' template chosen later sets the input up instead.
    If cboRef.SelectedIndex > 0 AndAlso mcPT IsNot Nothing Then Call PopulateReferences(mcPT.PrototypeNo, mcPT.DocumentLabel, cboRef.Text)

  End Sub

  Private Sub lvwDocuments_SelectedIndexChanged( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs) _
    Handles lvwDocuments.SelectedIndexChanged

    ' Cleared first so that deselecting, or selecting several rows, leaves no stale document
    ' number. The item list is loaded only when exactly one row is selected.
    mstrSelectedDocument = ""
    If lvwDocuments.SelectedItems.Count = 1 Then
      mstrSelectedDocument = lvwDocuments.SelectedItems(0).Text
      Call PopulateDocItems()
    End If

  End Sub

  Private Sub lvwDocuments_DoubleClick( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs) _
    Handles lvwDocuments.DoubleClick

    mstrSelectedDocument = ""
    If lvwDocuments.SelectedItems.Count = 1 Then
      mstrSelectedDocument = lvwDocuments.SelectedItems(0).Text
      ' Closing with OK here makes FormClosing keep the number just stored.
      Me.DialogResult = Windows.Forms.DialogResult.OK
      Me.Close()
    End If

  End Sub

  Private Sub btnMore_Click( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs) _
    Handles btnMore.Click

    ' The button caption holds the toggle state: "More..." means the extra reference inputs are
    ' about to be shown, and the caption then flips to "Less...".
    Dim blnMoreVisible As Boolean = (btnMore.Text = "More...")
    ' Each toggle resets the reference choice text to the placeholder, so a previously chosen
    ' reference number is not carried across.
    cboRef.Text = "<?>"
    lblRef.Visible = blnMoreVisible
    cboRef.Visible = blnMoreVisible
    lblRefValue.Visible = blnMoreVisible
    txtRefValue.Visible = blnMoreVisible
    cboRefValue.Visible = blnMoreVisible
    If btnMore.Text = "More..." Then btnMore.Text = "Less..." Else btnMore.Text = "More..."

  End Sub

  Private Sub btnSearch_Click( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs) _
    Handles btnSearch.Click

    Dim cnnSearch As New SqlClient.SqlConnection
    Dim strSQL As String

    ' Both lists are emptied and OK disabled first, so a failed or rejected search leaves no
    ' earlier selection available to confirm.
    lvwDocuments.Items.Clear()
    lvwDocItems.Items.Clear()
    Call DisableOKButton()

    ' The filters are saved before any validation, so even a search stopped by an invalid date
    ' remembers what was typed.
    If rbTemplates.Checked Then
      ssWriteKeyInHKCU(mstrMyRegistryKey, "TorP RQ", "T")
    Else
      ssWriteKeyInHKCU(mstrMyRegistryKey, "TorP RQ", "P")
    End If
    ssWriteKeyInHKCU(mstrMyRegistryKey, "UnPriced", chkUnPriced.Checked.ToString)
    ssWriteKeyInHKCU(mstrMyRegistryKey, "Requisitioner", txtRequisitioner.Text)
    ssWriteKeyInHKCU(mstrMyRegistryKey, "User Ref", txtUserReference.Text)

    ssWriteKeyInHKCU(mstrMyRegistryKey, "Supplier", cboSupplier.SelectedValue)
    ssWriteKeyInHKCU(mstrMyRegistryKey, "Date From", txtDatesFrom.Text)
    ssWriteKeyInHKCU(mstrMyRegistryKey, "Date To", txtDatesTo.Text)

    ' The template is remembered separately for priced and unpriced searches, under the same keys
    ' PopulatePrototypes reads back.
    If chkUnPriced.Checked Then
      ssWriteKeyInHKCU(mstrMyRegistryKey, "UnPriced Template", cboTemplates.SelectedValue)
    Else
      ssWriteKeyInHKCU(mstrMyRegistryKey, "Priced Template", cboTemplates.SelectedValue)
    End If

    'Build Search SQL
    '----------------
    cnnSearch.ConnectionString = gdl.ConnectString
    cnnSearch.Open()

    Try

      Dim myCommand As New SqlCommand
      myCommand.Connection = cnnSearch

      strSQL = "SELECT DOCUMENT_NO," & vbNewLine
      strSQL += " DOCUMENT_DATE," & vbNewLine
      strSQL += " ACCOUNT_TITLE" & vbNewLine
      strSQL += " FROM DSDBA.DOCUMENTS" & vbNewLine
      strSQL += " WHERE COMPANY = @COMPANY" & vbNewLine
      myCommand.Parameters.AddWithValue("@COMPANY", gdl.CompanyCode)

      ' The requisitioner and user reference filters go to whichever REFERENCE_n columns the
      ' settings assign; only the column number is concatenated, while the values are parameters.
      ' For example, RefForRequisitioner "2" gives "AND REFERENCE_2 = @REQUISITIONER".
      If txtRequisitioner.Text <> "" Then
        strSQL += " AND REFERENCE_" & gcRWS.RefForRequisitioner & " = @REQUISITIONER" & vbNewLine
        myCommand.Parameters.AddWithValue("@REQUISITIONER", txtRequisitioner.Text)
      End If
      If txtUserReference.Text <> "" Then
        strSQL += " AND REFERENCE_" & gcRWS.RefForUserRef & " = @USER_REF" & vbNewLine
        myCommand.Parameters.AddWithValue("@USER_REF", txtUserReference.Text)
      End If

      If cboTemplates.SelectedIndex > 0 Then
        strSQL += " AND PROTOTYPE_NO = @PROTOTYPE_NO" & vbNewLine
        myCommand.Parameters.AddWithValue("@PROTOTYPE_NO", CStr(cboTemplates.SelectedValue))
        ' The requisition number is used only with a template chosen, because the stored document
        ' number is the template's document label followed by the digits. For example, label "ABC"
        ' and 1234 match "ABC1234". A non-numeric entry is ignored rather than rejected.
        If Not txtReqNo.Text = "" And IsNumeric(txtReqNo.Text) Then
          strSQL += " AND DOCUMENT_NO = @DOCUMENT_NO" & vbNewLine
          myCommand.Parameters.AddWithValue("@DOCUMENT_NO", mcPT.DocumentLabel & txtReqNo.Text)
        End If
      End If

      If cboSupplier.SelectedIndex > 0 Then
        strSQL += " AND ACCOUNT = @ACCOUNT" & vbNewLine
        myCommand.Parameters.AddWithValue("@ACCOUNT", CStr(cboSupplier.SelectedValue))
      End If

      ' An unparseable date stops the search with a message and moves focus to that box; an empty
      ' date box adds no bound.
      If txtDatesFrom.Text <> "" Then
        If Not IsDate(txtDatesFrom.Text) Then
          MessageBox.Show("Invalid FROM date.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
          Call txtDatesFrom.Focus()
          Exit Sub
        Else
          strSQL += " AND DOCUMENT_DATE >= @DATE_FROM" & vbNewLine
          myCommand.Parameters.AddWithValue("@DATE_FROM", ssSQLDateString(txtDatesFrom.Text))
        End If
      End If
      If txtDatesTo.Text <> "" Then
        If Not IsDate(txtDatesTo.Text) Then
          MessageBox.Show("Invalid TO date.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
          Call txtDatesTo.Focus()
          Exit Sub
        Else
          strSQL += " AND DOCUMENT_DATE <= @DATE_TO" & vbNewLine
          myCommand.Parameters.AddWithValue("@DATE_TO", ssSQLDateString2359(txtDatesTo.Text))
        End If
      End If

      ' The extra reference filter uses whichever value input PopulateReferences left visible, on
      ' the column number chosen in cboRef.
      If gcRWS.AllowAdvancedSearch = "Y" Then
        If txtRefValue.Visible And txtRefValue.Text <> "" Then
          ' cboRef.Text must be a reference number here. CInt of "<?>" would throw, and the search
          ' would end with its error shown.
          strSQL += " AND REFERENCE_" & CInt(cboRef.Text) & " = @REF_VALUE" & vbNewLine
          myCommand.Parameters.AddWithValue("@REF_VALUE", txtRefValue.Text)
        End If
        If cboRefValue.Visible And cboRefValue.Text <> "" Then
          strSQL += " AND REFERENCE_" & CInt(cboRef.Text) & " = @REF_LIST_VALUE" & vbNewLine
          myCommand.Parameters.AddWithValue("@REF_LIST_VALUE", cboRefValue.Text)
        End If
      End If

      ' Orders by column position: account title, then document date, then document number.
      strSQL += " ORDER BY 3, 2, 1"

      myCommand.CommandText = strSQL

      Dim myDataAdapter As New SqlDataAdapter
      Dim myDataSet As New DataSet("dsLookup")

      With myDataAdapter
        .SelectCommand = myCommand
        .Fill(myDataSet, "Lookup")
      End With

      Dim myRow As DataRow

      ' Rows are added in order into a list cleared above, so intItem is also the index of the new
      ' ListView item that receives the subitems. The date shows as dd/MM/yyyy whatever culture
      ' the date boxes use.
      For intItem = 0 To myDataSet.Tables(0).Rows.Count - 1

        myRow = myDataSet.Tables(0).Rows(intItem)
        lvwDocuments.Items.Add(myRow(0))
        lvwDocuments.Items(intItem).SubItems.Add(Format(myRow(1), "dd/MM/yyyy"))
        lvwDocuments.Items(intItem).SubItems.Add(myRow(2).ToString)

      Next

      myDataAdapter = Nothing
      myDataSet = Nothing

    Catch ex As Exception
      MessageBox.Show("Error searching:" & vbNewLine & ex.Message, gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    Finally
      ' Also reached when an invalid date ends the search early.
      cnnSearch.Close()
    End Try

  End Sub

#End Region

#Region " B u s i n e s s   M e t h o d s "

  Private Sub PopulatePrototypes()

    Dim strTorP As String
    Dim intCode As Integer

    ' The radio choice selects templates or prototypes, and Not chkUnPriced.Checked is passed as
    ' the priced flag to the populate call.
    If rbTemplates.Checked = True Then strTorP = "T" Else strTorP = "P"

    intCode = clsTaltavelPopulate.PopulateUserPrototypesCombo(gdl, cboTemplates, "PU", "RQ", strTorP, False, Nothing, "", "", "", False, True, Not chkUnPriced.Checked, False)
    ' A zero return is taken to mean no accessible Requisition templates; the message is shown but
    ' the form stays open.
    If intCode = 0 Then

      MessageBox.Show("You don't have access to any Requisition templates. Cannot Continue.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

    Else

      ' Reselects the template last used for this priced or unpriced mode, or the "<Select
      ' Template>" text when none is stored. A resulting change of selection raises
      ' cboTemplate_SelectedIndexChanged, which retrieves that template.
      If chkUnPriced.Checked Then
        ssControls.SetComboText(cboTemplates, ssReadKeyInHKCU(mstrMyRegistryKey, "UnPriced Template", "<Select Template>", False), False, False, False, False, "")
      Else
        ssControls.SetComboText(cboTemplates, ssReadKeyInHKCU(mstrMyRegistryKey, "Priced Template", "<Select Template>", False), False, False, False, False, "")
      End If

    End If

  End Sub

  ''' <summary>
  ''' Sets up the value input for reference field intRef of the given prototype and document label.
  ''' It looks up the field's display type and heading, then whether the prototype has a standard
  ''' input row for it, and shows a list, a No/Yes choice or a text box. Callers pass cboRef.Text,
  ''' which is converted to the Integer here, so it must be one of the listed numbers.
  ''' </summary>
  Private Sub PopulateReferences( _
        ByVal intProto As Integer, _
        ByVal strLabel As String, _
        ByVal intRef As Integer)

    Dim cnnSearch As New SqlClient.SqlConnection
    Dim strSQL As String
    Dim strRefDataType As String

    cnnSearch.ConnectionString = gdl.ConnectString
    cnnSearch.Open()

    strSQL = "SELECT DISPLAY_TYPE," & vbNewLine
    ' ISNULL falls back to a heading such as "REFERENCE 4" when the field definition has none.
    strSQL += " ISNULL(HEADING, 'REFERENCE " & intRef.ToString & "')" & vbNewLine
    strSQL += " FROM DSDBA.TEXT_FIELDS" & vbNewLine
    strSQL += " WHERE DOCUMENT_LABEL = @LABEL" & vbNewLine
    strSQL += " AND FIELD_NAME = 'REFERENCE_" & intRef.ToString & "'"

    Dim myCommand As New SqlCommand(strSQL, cnnSearch)
    myCommand.Parameters.AddWithValue("@LABEL", strLabel)
    Dim myDataAdapter As New SqlDataAdapter
    Dim myDataSet As New DataSet("dsLookup1")

    With myDataAdapter
      .SelectCommand = myCommand
      .Fill(myDataSet, "Lookup1")
    End With

    ' With no definition for the field, both value inputs are shown and strRefDataType stays
    ' empty, so the second query treats it like a text field.
    If myDataSet.Tables(0).Rows.Count = 0 Then
      strRefDataType = ""
      cboRefValue.Visible = True
      txtRefValue.Visible = True
      lblRefValue.Text = "Reference " + intRef.ToString
    Else
      Dim drTF As DataRow = myDataSet.Tables(0).Rows(0)
      strRefDataType = drTF(0)
      Select Case strRefDataType
        ' "LB" fills the list from the lookup values stored for this label and field, sorted by
        ' value.
        Case "LB"
          cboRefValue.Visible = True
          txtRefValue.Visible = False
          lblRefValue.Text = drTF(1)
          strSQL = "SELECT VALUE FROM DSDBA.TEXT_FIELD_LOOKUPS" & vbNewLine
          strSQL += " WHERE DOCUMENT_LABEL = @LABEL" & vbNewLine
          strSQL += " AND FIELD_NAME = 'REFERENCE_" & intRef.ToString & "'" & vbNewLine
          strSQL += " ORDER BY VALUE" & vbNewLine
          Dim myCommand1 As New SqlCommand(strSQL, cnnSearch)
          myCommand1.Parameters.AddWithValue("@LABEL", strLabel)
          Dim myDataAdapter1 As New SqlDataAdapter
          Dim myDataSet1 As New DataSet("dsLookup2")
          With myDataAdapter1
            .SelectCommand = myCommand1
            .Fill(myDataSet1, "Lookup2")
          End With
          Dim myRow As DataRow
          cboRefValue.Items.Clear()
          For I = 0 To myDataSet1.Tables(0).Rows.Count - 1
            myRow = myDataSet1.Tables(0).Rows(I)
            cboRefValue.Items.Add(myRow(0))
          Next I
        ' "CB" offers only "No" and "Yes", and the search compares the chosen text against the
        ' reference column.
        Case "CB"
          cboRefValue.Visible = True
          txtRefValue.Visible = False
          lblRefValue.Text = drTF(1)
          cboRefValue.Items.Clear()
          cboRefValue.Items.Add("No")
          cboRefValue.Items.Add("Yes")
        Case Else
          cboRefValue.Visible = False
          txtRefValue.Visible = True
          lblRefValue.Text = drTF(1)
      End Select
    End If

    strSQL = "SELECT ACCESS_ALLOWED FROM DSDBA.UDI" & vbNewLine
    strSQL += " WHERE FIELD_NAME = 'REFERENCE_" & intRef.ToString & "'" & vbNewLine
    ' intProto is an Integer, so concatenating it adds only digits to the SQL.
    strSQL += " AND PROTOTYPE_NO = " & intProto & vbNewLine
    strSQL += " AND INPUT_METHOD = 'STANDARD'" & vbNewLine

    Dim myCommand2 As New SqlCommand(strSQL, cnnSearch)
    Dim myDataAdapter2 As New SqlDataAdapter
    Dim myDataSet2 As New DataSet("dsLookup2")

    With myDataAdapter2
      .SelectCommand = myCommand2
      .Fill(myDataSet2, "Lookup2")
    End With

    ' Whether or not a standard input row exists, the input for the field's type and its label end
    ' up visible. A found row additionally resets that input's background to the window colour.
    If myDataSet2.Tables(0).Rows.Count = 0 Then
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
      Dim drUDI As DataRow = myDataSet2.Tables(0).Rows(0)
      Select Case strRefDataType
        Case "LB"
          cboRefValue.Visible = True
          cboRefValue.BackColor = System.Drawing.Color.FromKnownColor(Drawing.KnownColor.Window)
        Case "CB"
          cboRefValue.Visible = True
          cboRefValue.BackColor = System.Drawing.Color.FromKnownColor(Drawing.KnownColor.Window)
        Case Else
          txtRefValue.Visible = True
          txtRefValue.BackColor = System.Drawing.Color.FromKnownColor(Drawing.KnownColor.Window)
      End Select
      lblRefValue.Visible = True
    End If

    myDataAdapter = Nothing
    myDataSet = Nothing
    myDataAdapter2 = Nothing
    myDataSet2 = Nothing

    cnnSearch.Close()

  End Sub

  ''' <summary>
  ''' Loads the items of mstrSelectedDocument into lvwDocItems and enables OK only after they load
  ''' without error. OK can therefore confirm only a document whose items were shown.
  ''' </summary>
  Private Sub PopulateDocItems()

    Dim cnnSearch As New SqlClient.SqlConnection
    Dim strSQL As String

    lvwDocItems.Items.Clear()

    'Build Search SQL
    '----------------
    cnnSearch.ConnectionString = gdl.ConnectString
    cnnSearch.Open()

    Try

      strSQL = "SELECT DI.ITEM_ID," & vbNewLine
      ' Quantities are shown in the line's own unit: a stored quantity of 24 with a CONV_FACTOR of
      ' 12 displays as 2. A zero factor raises an error, which the catch below shows, leaving
      ' the item list empty.
      strSQL += " DI.QUANTITY / U.CONV_FACTOR," & vbNewLine
      strSQL += " U.DESCRIPTION," & vbNewLine
      strSQL += " DI.DESCRIPTION" & vbNewLine
      strSQL += " FROM DSDBA.DOCUMENT_ITEMS DI" & vbNewLine
      strSQL += " INNER JOIN DSDBA.UNITS_OF_MEASURE U" & vbNewLine
      strSQL += " ON DI.UOM_CODE = U.UOM_CODE" & vbNewLine
      strSQL += " WHERE DI.COMPANY = @COMPANY" & vbNewLine
      strSQL += " AND DI.DOCUMENT_NO = @DOCUMENT_NO" & vbNewLine
      ' Ordering by item id first keeps rows that share an item id together, in replica sequence
      ' order.
      strSQL += " ORDER BY DI.ITEM_ID, DI.REPLICA_ITEM_SEQ"

      Dim myCommand As New SqlCommand(strSQL, cnnSearch)
      myCommand.Parameters.AddWithValue("@COMPANY", gdl.CompanyCode)
      myCommand.Parameters.AddWithValue("@DOCUMENT_NO", mstrSelectedDocument)

      Dim myDataAdapter As New SqlDataAdapter
      Dim myDataSet As New DataSet("dsLookup")

      With myDataAdapter
        .SelectCommand = myCommand
        .Fill(myDataSet, "Lookup")
      End With

      Dim myRow As DataRow

      For intItem = 0 To myDataSet.Tables(0).Rows.Count - 1
        myRow = myDataSet.Tables(0).Rows(intItem)
        lvwDocItems.Items.Add(myRow(0))
        lvwDocItems.Items(intItem).SubItems.Add(myRow(1))
        lvwDocItems.Items(intItem).SubItems.Add(myRow(2))
        lvwDocItems.Items(intItem).SubItems.Add(myRow(3))
      Next

      myDataAdapter = Nothing
      myDataSet = Nothing

      Call EnableOKButton()

    Catch ex As Exception
      MessageBox.Show("Error loading the requisition's items:" & vbNewLine & ex.Message, gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Try

    ' The connection is closed outside the Try, after any error message has been shown.
    cnnSearch.Close()

  End Sub

#End Region

#Region " P r o p h e c y   P r o p e r t i e s "

  ''' <summary>
  ''' Read only in Me_Load to build the caption, so it must be set before the form is shown. For
  ''' example, "Copy" gives "Select Requisition to Copy".
  ''' </summary>
  Public Property FormMode() As String
    Get
      Return mstrFormMode
    End Get
    Set(ByVal strFormMode As String)
      mstrFormMode = strFormMode
    End Set
  End Property

  ''' <summary>
  ''' Set when a row is selected or double-clicked. After the dialog closes it holds that number
  ''' only for an OK result, and an empty string otherwise.
  ''' </summary>
  Public Property SelectedDocument() As String
    Get
      Return mstrSelectedDocument
    End Get
    Set(ByVal strSelectedDocument As String)
      mstrSelectedDocument = strSelectedDocument
    End Set
  End Property

#End Region

End Class
