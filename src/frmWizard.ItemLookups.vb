' Loads lookup data from the DSDBA tables of a SQL Server database into the wizard's item,
' unit-of-measure, item-group and transfer lists, and copies a task's items onto the Excel
' worksheet. Each lookup builds its SQL as text, filters by gdl.CompanyCode, fills a DataSet
' through a SqlDataAdapter on a connection from gdl.ConnectString, and binds the first table to a
' control with CODE as value and DESCRIPTION as display. The item and unit lookups add a
' placeholder row with a lower sort key so that it lists first. cboItemsReadBack links two of
' them: the item chosen in cboItems drives PopulateUoMCombos. AddItemsFromTask writes worksheet
' rows from mintRow on and advances the shared counters mintRow and gintItemCount.
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports FenbeNix.Common
Imports FenbeNix.Common.PEGlobal
Imports FenbeNix.Net


Partial Public Class frmWizard
    Inherits FenbeNix.Net.frmMasterWizardForm

#Region " Variables "

#End Region

#Region " Item Combo Going Away "

    ''' <summary>
    ''' Fills cboItems with active PU-module items of the current company and returns the number of
    ''' rows bound, placeholder included, so a successful query with no matching items returns 1 and
    ''' a failed one returns 0. blnAcItems switches to items listed for account strAcc, showing the
    ''' account's own description when there is one. intGrp -1 means any group; strID matches the
    ''' start of the code and strDesc any part of the description.
    ''' </summary>
    Public Function PopulateItems(intGrp As Integer, blnGenOnly As Boolean, blnAcItems As Boolean, Optional strAcc As String = "", Optional strPref As String = "", Optional strID As String = "", Optional strDesc As String = "", Optional blnSpaced As Boolean = False, Optional blnTesting As Boolean = False) As Long

        Dim lngCount As Integer = 0
        Dim cnLookup As New SqlClient.SqlConnection
        Dim strSQL As String
        ' The connection is opened outside the Try, so a failure to connect reaches the caller,
        ' while a failing query is shown and leaves the count at 0.
        cnLookup.ConnectionString = gdl.ConnectString
        cnLookup.Open()

        Try

            If blnAcItems Then
                'account-specific items

                strSQL = "SELECT 1, I.ITEM_ID AS CODE," & vbNewLine

                ' ISNULL falls back to the module description for account items that have none of
                ' their own; the strDesc filter uses the same expression, so the search matches
                ' the text that is shown.
                strSQL &= " ISNULL(AI.DESCRIPTION, MI.DESCRIPTION) AS DESCRIPTION," & vbNewLine
                strSQL &= " AI.EFFECTIVE_FROM" & vbNewLine

                strSQL &= " FROM DSDBA.ITEMS I" & vbNewLine

                strSQL &= " INNER JOIN DSDBA.MODULE_ITEMS MI" & vbNewLine
                strSQL &= " ON I.COMPANY = MI.COMPANY" & vbNewLine
                strSQL &= " AND I.ITEM_ID = MI.ITEM_ID" & vbNewLine

                strSQL &= " INNER JOIN DSDBA.ACCOUNT_ITEMS AI" & vbNewLine
                strSQL &= " ON AI.COMPANY = MI.COMPANY" & vbNewLine
                strSQL &= " AND AI.ITEM_ID = MI.ITEM_ID" & vbNewLine

                strSQL &= " WHERE I.COMPANY = @Company" & vbNewLine
                strSQL &= " AND I.STATUS = 'A'" & vbNewLine
                strSQL &= " AND MI.MODULE = 'PU'" & vbNewLine

                ' ItemIncludes 'P' limits the list to non-stock items and 'S' to stock items; any
                ' other value adds no filter, so both kinds are listed.
                If gcRWS.ItemIncludes = "P" Then
                    strSQL &= " AND I.STOCK_ITEM = 'N'" & vbNewLine
                ElseIf gcRWS.ItemIncludes = "S" Then
                    strSQL &= " AND I.STOCK_ITEM = 'Y'" & vbNewLine
                End If

                If blnGenOnly Then strSQL &= " AND ISNULL(I.GENERIC_ITEM,'N') = 'Y'" & vbNewLine

                ' Each preference name maps to one AI.PREFERENCE value, with LISTED meaning no
                ' preference is set; an empty or unrecognised strPref adds no filter and lists all
                ' of the account's items.
                Select Case strPref
                    Case "PREFERRED"
                        strSQL &= " AND AI.PREFERENCE = 1" & vbNewLine
                    Case "APPROVED"
                        strSQL &= " AND AI.PREFERENCE = 0" & vbNewLine
                    Case "LISTED"
                        strSQL &= " AND AI.PREFERENCE IS NULL" & vbNewLine
                    Case "BLOCKED"
                        strSQL &= " AND AI.PREFERENCE = -1" & vbNewLine
                End Select

                strSQL &= " AND AI.ACCOUNT = @Account" & vbNewLine

                ' The trailing '%' makes this a prefix match: strID 'AB' finds 'AB-01' but not
                ' 'XAB'. The description filter below wraps strDesc on both sides, so it matches
                ' anywhere in the text.
                If strID <> "" Then strSQL &= " AND I.ITEM_ID LIKE @ItemID + '%'" & vbNewLine

                If strDesc <> "" Then strSQL &= " AND ISNULL(AI.DESCRIPTION, MI.DESCRIPTION) LIKE '%' + @Desc + '%'" & vbNewLine

                ' The group filter takes items in group intGrp and in groups whose parent is
                ' intGrp, one level down only, so items of a grandchild group are left out. intGrp
                ' is an Integer and is written into the text as digits.
                If intGrp <> -1 Then
                    strSQL &= " AND I.ITEM_ID IN " & vbNewLine
                    strSQL &= " (SELECT ITEM_ID FROM DSDBA.MODULE_ITEMS WHERE GROUP_ID = " & intGrp & vbNewLine
                    strSQL &= " UNION" & vbNewLine
                    strSQL &= " SELECT ITEM_ID FROM DSDBA.MODULE_ITEMS WHERE GROUP_ID IN" & vbNewLine
                    strSQL &= " (SELECT GROUP_ID FROM DSDBA.ITEM_GROUPS" & vbNewLine
                    strSQL &= " WHERE PARENT_GROUP_ID = " & intGrp & "))" & vbNewLine
                End If

                ' UNION adds the '<Select Item>' row and drops exact duplicate rows. Its first
                ' column is 0 against 1 for real items, so ORDER BY 1 puts it first; the items
                ' then sort by code and description.
                strSQL &= " UNION" & vbNewLine

                strSQL &= " SELECT 0, '' AS CODE," & vbNewLine
                strSQL &= " '<Select Item>' AS DESCRIPTION," & vbNewLine
                ' The placeholder needs a fourth column to match the account branch's select list
                ' for the UNION.
                strSQL &= " '01 January 1970' AS EFFECTIVE_FROM" & vbNewLine

                strSQL &= " ORDER BY 1, 2, 3" & vbNewLine

            Else

                ' The same item query without the account join, so the description always comes
                ' from MODULE_ITEMS and no preference or account filter applies.
                strSQL = "SELECT 1, I.ITEM_ID AS CODE," & vbNewLine
                strSQL &= " MI.DESCRIPTION" & vbNewLine

                strSQL &= " FROM DSDBA.ITEMS I" & vbNewLine
                strSQL &= " INNER JOIN DSDBA.MODULE_ITEMS MI" & vbNewLine
                strSQL &= " ON I.COMPANY = MI.COMPANY" & vbNewLine
                strSQL &= " AND I.ITEM_ID = MI.ITEM_ID" & vbNewLine

                strSQL &= " WHERE I.COMPANY = @Company" & vbNewLine
                strSQL &= " AND I.ITEM_ID = MI.ITEM_ID" & vbNewLine
                strSQL &= " AND I.STATUS = 'A'" & vbNewLine

                strSQL &= " AND MI.MODULE = 'PU'" & vbNewLine


                ' Populate combo with reweigh items only

                If blnTesting Then
                    ' blnTesting replaces every other filter with this fixed list of three item
                    ' IDs; ItemIncludes, blnGenOnly, strID, strDesc and intGrp are ignored in that
                    ' case.
                    strSQL &= " AND I.ITEM_ID IN ('FIR-AID-003', 'GUE-CPL-1225', 'AM-005')" & vbNewLine
                Else
                    If gcRWS.ItemIncludes = "P" Then
                        strSQL &= " AND I.STOCK_ITEM = 'N'" & vbNewLine
                    ElseIf gcRWS.ItemIncludes = "S" Then
                        strSQL &= " AND I.STOCK_ITEM = 'Y'" & vbNewLine
                    End If

                    If blnGenOnly Then strSQL &= " AND ISNULL(I.GENERIC_ITEM,'N') = 'Y'" & vbNewLine

                    If strID <> "" Then strSQL &= " AND I.ITEM_ID LIKE @ItemID + '%'" & vbNewLine

                    If strDesc <> "" Then strSQL &= " AND MI.DESCRIPTION LIKE '%' + @Desc + '%'" & vbNewLine

                    If intGrp <> -1 Then
                        strSQL &= " AND I.ITEM_ID IN " & vbNewLine
                        strSQL &= " (SELECT ITEM_ID FROM DSDBA.MODULE_ITEMS WHERE GROUP_ID = " & intGrp & vbNewLine
                        strSQL &= " UNION" & vbNewLine
                        strSQL &= " SELECT ITEM_ID FROM DSDBA.MODULE_ITEMS WHERE GROUP_ID IN" & vbNewLine
                        strSQL &= " (SELECT GROUP_ID FROM DSDBA.ITEM_GROUPS" & vbNewLine
                        strSQL &= " WHERE PARENT_GROUP_ID = " & intGrp & "))" & vbNewLine
                    End If

                End If

                ' The placeholder here has three columns to match this branch's select list.
                strSQL &= " UNION" & vbNewLine
                strSQL &= " SELECT 0, '' AS CODE," & vbNewLine
                strSQL &= " '<Select Item>' AS DESCRIPTION" & vbNewLine

                strSQL &= " ORDER BY 1, 2" & vbNewLine

            End If

            ' Each parameter is added when its marker can appear in the SQL above; in testing mode
            ' @ItemID and @Desc may be supplied without being used. If(x, "") sends an empty
            ' string in place of a Nothing company or account, so every parameter carries a value.
            Dim cmd As SqlCommand = New SqlCommand(strSQL, cnLookup)
            cmd.Parameters.AddWithValue("@Company", If(gdl.CompanyCode, ""))
            If blnAcItems Then cmd.Parameters.AddWithValue("@Account", If(strAcc, ""))
            If strID <> "" Then cmd.Parameters.AddWithValue("@ItemID", strID)
            If strDesc <> "" Then cmd.Parameters.AddWithValue("@Desc", strDesc)
            Dim da As SqlDataAdapter = New SqlDataAdapter()
            Dim ds As DataSet = New DataSet("dsLookup")

            da.SelectCommand = cmd
            da.Fill(ds, "Lookup")
            ' The count is taken from the filled table and includes the placeholder row.
            lngCount = ds.Tables(0).Rows.Count
            'tell gears to build screen controls, just table was populated.
            cboItems.DataSource = Nothing
            cboItems.DataSource = ds.Tables(0)
            ' With ValueMember CODE, SelectedValue is the item ID, or an empty string while the
            ' placeholder is selected.
            cboItems.ValueMember = "CODE"
            cboItems.DisplayMember = "DESCRIPTION"
            da = Nothing
            ds = Nothing

        Catch ex As Exception
            ' The error is shown rather than raised, so the caller sees only a count of 0; the
            ' connection is still closed below.
            MessageBox.Show("Error loading items:" & vbNewLine & ex.Message, gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        cnLookup.Close()
        Return lngCount

    End Function

    ''' <summary>
    ''' Binds ctl1 and ctl2 to the units in the same unit group as the item's unit for module strMod
    ''' (PU purchase, SA sales, ST stock-keeping), then preselects the item's own unit in both.
    ''' There is no Try, so a missing item, an unknown strMod (which leaves the SELECT without a
    ''' column) or a failing query raises to the caller.
    ''' </summary>
    Public Sub PopulateUoMCombos(ctl1 As ComboBox, ctl2 As ComboBox, strID As String, strMod As String)

        Dim cnLookup As New SqlClient.SqlConnection
        Dim strSQL As String
        Dim strUoM As String

        ctl1.DataSource = Nothing
        ctl2.DataSource = Nothing

        ' '<?>' stays in the lists only if a later step fails before they are bound to the unit
        ' table, which replaces the added items.
        ctl1.Items.Add("<?>")
        ctl2.Items.Add("<?>")

        cnLookup.ConnectionString = gdl.ConnectString
        cnLookup.Open()
        strSQL = "SELECT"

        Select Case strMod
            Case "PU"
                strSQL &= " PURCH_UOM" & vbNewLine
            Case "SA"
                strSQL &= " SALES_UOM" & vbNewLine
            Case "ST"
                strSQL &= " SKU_UNITS" & vbNewLine
        End Select

        strSQL &= " FROM DSDBA.ITEMS" & vbNewLine
        ' The company's own item: the same ID may be set up for other companies too.
        strSQL &= " WHERE ITEM_ID = @ItemID AND COMPANY = @Company"

        Dim cmd As SqlCommand = New SqlCommand(strSQL, cnLookup)
        cmd.Parameters.AddWithValue("@ItemID", If(strID, ""))
        cmd.Parameters.AddWithValue("@Company", If(gdl.CompanyCode, ""))
        Dim da As SqlDataAdapter = New SqlDataAdapter()
        Dim ds As DataSet = New DataSet("dsLookup")

        da.SelectCommand = cmd
        da.Fill(ds, "Lookup")
        ' Rows(0) takes the first matching row; with no row for this item and company this raises,
        ' and a NULL unit fails the conversion to String.
        strUoM = ds.Tables(0).Rows(0).Item(0)

        ' The '<Select>' row has sort key 1 and the units key 2, so ORDER BY 1, 3 lists it first
        ' and then the units by symbol. For example, an item whose unit shares its group with two
        ' other units gets the placeholder plus those three units.
        strSQL = "SELECT 1, '' AS CODE," & vbNewLine
        strSQL &= " '' AS SYMBOL," & vbNewLine
        strSQL &= " '<Select>' AS DESCRIPTION" & vbNewLine
        strSQL &= " UNION" & vbNewLine

        strSQL &= " SELECT 2, UOM_CODE AS CODE," & vbNewLine
        strSQL &= " SYMBOL," & vbNewLine
        strSQL &= " DESCRIPTION" & vbNewLine
        strSQL &= " FROM DSDBA.UNITS_OF_MEASURE" & vbNewLine

        ' The subquery finds the group of the item's unit for the chosen module; if that unit is
        ' not in UNITS_OF_MEASURE it yields NULL, no unit row matches and only the placeholder is
        ' listed.
        strSQL &= " WHERE GROUP_CODE = (SELECT GROUP_CODE" & vbNewLine
        strSQL &= " FROM DSDBA.UNITS_OF_MEASURE U" & vbNewLine
        strSQL &= " INNER JOIN DSDBA.ITEMS I" & vbNewLine

        Select Case strMod
            Case "PU"
                strSQL &= " ON U.UOM_CODE = I.PURCH_UOM" & vbNewLine
            Case "SA"
                strSQL &= " ON U.UOM_CODE = I.SALES_UOM" & vbNewLine
            Case "ST"
                strSQL &= " ON U.UOM_CODE = I.SKU_UNITS" & vbNewLine
        End Select

        strSQL &= " WHERE I.ITEM_ID = @ItemID AND I.COMPANY = @Company"
        strSQL &= ")"

        strSQL &= " ORDER BY 1, 3"

        cmd = New SqlCommand(strSQL, cnLookup)
        cmd.Parameters.AddWithValue("@ItemID", If(strID, ""))
        cmd.Parameters.AddWithValue("@Company", If(gdl.CompanyCode, ""))
        da = New SqlDataAdapter()
        ds = New DataSet("dsLookup")

        da.SelectCommand = cmd
        da.Fill(ds, "Lookup")
        ctl1.DataSource = ds.Tables(0)
        ctl1.ValueMember = "CODE"
        ctl1.DisplayMember = "DESCRIPTION"
        ' The second combo is bound to its own copy of the rows, so each keeps its own selection
        ' (one table would give both one position through the form's BindingContext).
        ctl2.DataSource = ds.Tables(0).Copy()
        ctl2.ValueMember = "CODE"
        ctl2.DisplayMember = "DESCRIPTION"
        ds = Nothing
        da = Nothing

        cnLookup.Close()

        ' Binding selects the first row; the index is cleared before SetComboValueFromColumn is
        ' called on both combos with strUoM, the unit read by the first query.
        ctl1.SelectedIndex = -1
        ctl2.SelectedIndex = -1
        ssControls.SetComboValueFromColumn(ctl1, 0, strUoM, False)
        ssControls.SetComboValueFromColumn(ctl2, 0, strUoM, False)

    End Sub

#End Region

#Region " Add Items "

    ''' <summary>
    ''' Copies the items of the task chosen in cboTasks onto the worksheet, one row per item that
    ''' clsItem.Retrieve finds, starting at mintRow. The sheet is unlocked for the writes and locked
    ''' again once all rows are written.
    ''' </summary>
    Private Sub AddItemsFromTask()

        Dim cnLookup As New SqlClient.SqlConnection
        Dim strSQL As String
        Dim intTaskID As Integer

        UnLockWorksheet()

        Dim xlApp As Microsoft.Office.Interop.Excel.Application = Globals.ThisAddIn.Application
        ' With nothing selected, SelectedValue is Nothing and converts to 0, so the query then
        ' looks for task 0.
        intTaskID = CType(cboTasks.SelectedValue, Integer)

        strSQL = "SELECT TI.ITEM_ID," & vbNewLine
        strSQL &= " TI.ITEM_QTY" & vbNewLine
        strSQL &= " FROM DSDBA.PRW_TASK_ITEMS TI" & vbNewLine
        strSQL &= " INNER JOIN DSDBA.MODULE_ITEMS MI" & vbNewLine
        strSQL &= " ON TI.ITEM_ID = MI.ITEM_ID" & vbNewLine

        ' The join keeps only task items that are set up in the PU module for this company. Others
        ' are skipped without using a row.
        strSQL &= " WHERE MI.MODULE = 'PU'" & vbNewLine
        strSQL &= " AND MI.COMPANY = @Company" & vbNewLine
        strSQL &= " AND TI.TASK_ID = " & intTaskID & vbNewLine
        strSQL &= " ORDER BY TI.ITEM_ID"

        ' The connection is not opened here: SqlDataAdapter.Fill opens a closed connection for the
        ' fill and closes it again afterwards.
        cnLookup.ConnectionString = gdl.ConnectString
        Dim cmd As SqlCommand = New SqlCommand(strSQL, cnLookup)
        cmd.Parameters.AddWithValue("@Company", If(gdl.CompanyCode, ""))
        Dim da As SqlDataAdapter = New SqlDataAdapter()
        Dim ds As DataSet = New DataSet("dsLookup")

        da.SelectCommand = cmd
        da.Fill(ds, "Lookup")

        Dim sRow As DataRow

        For s As Short = 0 To ds.Tables(0).Rows.Count - 1
            sRow = ds.Tables(0).Rows(s)

            Dim itmN As New clsItem
            itmN.ConnectString = gdl.ConnectString
            itmN.Company = gdl.CompanyCode
            itmN.ItemId = CType(sRow.Item(0), String)

            ' Items that Retrieve does not find are skipped and use no row, so mintRow and
            ' gintItemCount move only for lines actually written.
            If itmN.Retrieve(False, False) Then
                ' gintItemCount + 1 continues the line numbering after the items already on the
                ' sheet.
                xlApp.Cells(mintRow, mgcLineNo) = gintItemCount + 1
                ' The leading apostrophe makes Excel store the ID as text, so a code such as 00123
                ' keeps its zeros instead of becoming the number 123; the unit code below is
                ' written the same way.
                xlApp.Cells(mintRow, mgcItemID).Formula = "'" & sRow.Item(0)
                xlApp.Cells(mintRow, mgcDescription) = (itmN.PurchaseDescription)
                ' The task quantity is multiplied by the factor UoMConvPUST returns for the item
                ' with 'ST'; a quantity of 4 and a factor of 12 gives 48.
                xlApp.Cells(mintRow, mgcQty) = sRow.Item(1) * UoMConvPUST(sRow.Item(0), "ST")
                xlApp.Cells(mintRow, mgcUoMDesc) = (itmN.PurchaseUoMName)
                xlApp.Cells(mintRow, mgcUoMCode) = "'" & itmN.PurchUom
                xlApp.Cells(mintRow, mgcPrice) = "Unpriced"
                xlApp.Cells(mintRow, mgcValue) = "Unpriced"

                ' When chkTaskComments is ticked, the task's displayed name goes into the comments
                ' column of each row written.
                If Me.chkTaskComments.Checked Then xlApp.Cells(mintRow, mgcExtComments) = Me.cboTasks.Text
                mintRow += 1
                gintItemCount += 1

            End If

            itmN = Nothing

        Next

        xlApp.Cells(4, 11) = "Unpriced"

        xlApp = Nothing
        LockWorksheet()

    End Sub

    ''' <summary>
    ''' Checks the item selected in cboItems through ValidItem for the PU module and, when it
    ''' returns an item ID, fills the two unit combos for it and keeps their starting values in
    ''' mstrOldUoM(1) and mstrOldUoM(2). An empty result leaves the unit combos and mstrOldUoM as
    ''' they were.
    ''' </summary>
    Private Sub cboItemsReadBack()

        mstrItemID = ValidItem(gdl, cboItems.SelectedValue, False, "PU")

        If mstrItemID <> "" Then

            PopulateUoMCombos(cboUoM1, cboUoM2, mstrItemID, "PU")
            mstrOldUoM(1) = cboUoM1.SelectedValue
            mstrOldUoM(2) = cboUoM2.SelectedValue

        End If

    End Sub

    ''' <summary>
    ''' Lists the item groups of one level for module strModule and the current company, sorted by
    ''' description, and returns how many were bound; there is no placeholder row, so 0 means no
    ''' groups or a failed query. lngParent applies only above level 1; a deeper level asked for
    ''' without it uses -99 as the parent ID.
    ''' </summary>
    Private Function PopulateItemGroups(ctlList As ListBox, intLevel As Integer, strModule As String, Optional lngParent As Long = -99) As Integer

        Dim lngCount As Integer = 0
        Dim cnLookup As New SqlClient.SqlConnection
        Dim strSQL As String

        ctlList.DataSource = Nothing
        cnLookup.ConnectionString = gdl.ConnectString
        cnLookup.Open()

        strSQL = "SELECT GROUP_ID AS CODE," & vbNewLine
        strSQL &= " DESCRIPTION" & vbNewLine
        strSQL &= " FROM DSDBA.ITEM_GROUPS" & vbNewLine

        strSQL &= " WHERE MODULE = @Module" & vbNewLine
        ' intLevel and lngParent are numbers written into the text as digits; only the string
        ' values go through parameters.
        strSQL &= " AND GROUP_LEVEL = " & intLevel & vbNewLine

        strSQL &= " AND COMPANY = @Company" & vbNewLine

        If intLevel > 1 Then
            strSQL &= " AND PARENT_GROUP_ID = " & lngParent & vbNewLine
        End If

        strSQL &= " ORDER BY DESCRIPTION" & vbNewLine

        Try

            Dim cmd As SqlCommand = New SqlCommand(strSQL, cnLookup)
            cmd.Parameters.AddWithValue("@Module", If(strModule, ""))
            cmd.Parameters.AddWithValue("@Company", If(gdl.CompanyCode, ""))
            Dim da As SqlDataAdapter = New SqlDataAdapter()
            Dim ds As DataSet = New DataSet("dsLookup")

            da.SelectCommand = cmd
            da.Fill(ds, "Lookup")
            lngCount = ds.Tables(0).Rows.Count
            'tell gears to build screen controls, just table was populated.
            ctlList.DataSource = Nothing
            ctlList.DataSource = ds.Tables(0)
            ctlList.ValueMember = "CODE"
            ctlList.DisplayMember = "DESCRIPTION"
            da = Nothing
            ds = Nothing

        Catch ex As Exception
            MessageBox.Show("Error loading item groups:" & vbNewLine & ex.Message, gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        cnLookup.Close()
        Return lngCount

    End Function

    ''' <summary>
    ''' Fills lstTransferItems with active stock items of the ST module in exactly group intGrp,
    ''' sorted by description; unlike PopulateItems, items of child groups are not included. Returns
    ''' the row count, 0 on failure, with no placeholder row.
    ''' </summary>
    Private Function PopulateStockItems(intGrp As Integer) As Integer

        Dim lngCount As Integer = 0
        Dim cnLookup As New SqlClient.SqlConnection
        Dim strSQL As String

        ' mblnPopping is held True across the clearing and rebinding of lstTransferItems, both of
        ' which change the list's selection, and is reset only after the connection is closed.
        mblnPopping = True

        lstTransferItems.DataSource = Nothing
        cnLookup.ConnectionString = gdl.ConnectString
        cnLookup.Open()

        strSQL = "SELECT I.ITEM_ID AS CODE," & vbNewLine
        strSQL &= " MI.DESCRIPTION" & vbNewLine
        strSQL &= " FROM DSDBA.ITEMS I" & vbNewLine

        strSQL &= " INNER JOIN DSDBA.MODULE_ITEMS MI" & vbNewLine
        strSQL &= " ON I.COMPANY = MI.COMPANY" & vbNewLine
        strSQL &= " AND I.ITEM_ID = MI.ITEM_ID" & vbNewLine

        strSQL &= " WHERE I.COMPANY = @Company" & vbNewLine
        strSQL &= " AND I.STATUS = 'A'" & vbNewLine
        strSQL &= " AND MI.MODULE = 'ST'" & vbNewLine
        strSQL &= " AND I.STOCK_ITEM = 'Y'" & vbNewLine
        strSQL &= " AND MI.GROUP_ID = " & intGrp & vbNewLine

        strSQL &= " ORDER BY MI.DESCRIPTION"

        Try

            Dim cmd As SqlCommand = New SqlCommand(strSQL, cnLookup)
            cmd.Parameters.AddWithValue("@Company", If(gdl.CompanyCode, ""))
            Dim da As SqlDataAdapter = New SqlDataAdapter()
            Dim ds As DataSet = New DataSet("dsLookup")

            da.SelectCommand = cmd
            da.Fill(ds, "Lookup")
            lngCount = ds.Tables(0).Rows.Count
            'tell gears to build screen controls, just table was populated.
            lstTransferItems.DataSource = Nothing
            lstTransferItems.DataSource = ds.Tables(0)
            lstTransferItems.ValueMember = "CODE"
            lstTransferItems.DisplayMember = "DESCRIPTION"
            da = Nothing
            ds = Nothing

        Catch ex As Exception
            MessageBox.Show("Error loading stock items:" & vbNewLine & ex.Message, gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

        cnLookup.Close()

        mblnPopping = False
        Return lngCount

    End Function

#End Region

End Class
