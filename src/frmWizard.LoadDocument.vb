' Fills the add-in's active Excel sheet with the requisition held in cDoc and offers lookups used
' when the sheet is edited. LoadDocument first writes header cells in rows 1 to 7: user, dates,
' references, comments, account, addresses, form mode and option flags. It then loads cDoc's items
' and writes one row per item from gcFirstItemLine, rescaling quantity and price by
' unit-of-measure conversion factors. For a copy, as opposed to Edit mode, it prompts for comments
' and sometimes a delivery date, and sets the value cell to the item total. ValidAccount,
' ValidItem and CanEditDescription answer account, item and description-rights questions from the
' database and user settings.
Imports System.Data.SqlClient
Imports FenbeNix.Common
Imports clsGlobals = FenbeNix.Hospitality.clsGlobals
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class frmWizard
    Inherits FenbeNix.Net.frmMasterWizardForm

    '*** Access modes
    '*** Document No.

    '*** Access classes

#Region " Windows Form Designer generated code "
#End Region

#Region " General Procedures "
    ''' <summary>
    ''' Returns True only after the header and every item row are written. If loading items fails it
    ''' returns False, and the header cells stay written on the sheet. Cells on xlApp address the
    ''' add-in's active sheet.
    ''' </summary>
    Private Function LoadDocument() As Boolean

        Dim strComments As String
        Dim strExtComments As String
        Dim dblReqValue As Double

        Dim xlApp As Excel.Application

        Dim intSubRow As Integer

        ' Starts at the first item row and is set to the same value again just before the item
        ' loop.
        Dim intItemRow As Integer = gcFirstItemLine
        Dim intUserRefNo As Integer

        '*** Item uom parameters
        Dim astrUoM(2) As String
        ' In both arrays, index 0 is the item's base unit from GetItemUoMInfo, index 1 is the
        ' line's unit and index 2 is the price-per unit. adblConv holds the conversion factor for
        ' the unit at the same index.
        Dim adblConv(2) As Double
        '*** Item uom parameters
        Dim arrUoMs() As String

        LoadDocument = False

        xlApp = Globals.ThisAddIn.Application

        '*** If user is Requisitioner, ensure only short name is displayed
        '****************************************************************
        '*** Load current user name
        xlApp.Cells(1, 4) = "User:"
        ' A requisitioner login shows the requisitioner's name with an "R:" prefix. Any other
        ' login shows the user name with "P:", and the name plus title in column 11.
        If clsGlobals.gdl.UserName = "REQUISITIONER" Then
            xlApp.Cells(1, 5) = "R:" & clsGlobals.gdl.ReqUserName
            xlApp.Cells(1, 11) = clsGlobals.gdl.ReqUserName
        Else
            xlApp.Cells(1, 5) = "P:" & clsGlobals.gdl.UserName
            xlApp.Cells(1, 11) = clsGlobals.gdl.UserName & ": " & clsGlobals.gdl.UserTitle
        End If
        xlApp.Cells(1, 11).HorizontalAlignment = Excel.Constants.xlRight

        '*** Load current date if creating new document
        xlApp.Cells(2, 10) = "Doc Date:"
        If mstrFormMode = "Edit" Then
            ' The leading apostrophe makes Excel store the dd/MM/yyyy string as text, so the sheet
            ' does not reparse it as a date under another locale.
            xlApp.Cells(2, 11) = "'" & Format$(cDoc.DocumentDate, "dd/MM/yyyy")
        Else
            xlApp.Cells(2, 11) = "'" & Format$(Date.Today, "dd/MM/yyyy")
        End If
        xlApp.Cells(2, 11).HorizontalAlignment = Excel.Constants.xlRight

        xlApp.Cells(2, 4) = "Temp:"
        ' Shows the prototype number, then up to the first four characters of the document number.
        ' A shorter number is shown whole.
        xlApp.Cells(2, 5) = CStr(CInt(cDoc.Prototype)) & " : " & Microsoft.VisualBasic.Left(mstrDocumentNo, 4)

        xlApp.Cells(3, 4) = "Dept:"
        ' The apostrophe keeps the department code as text, so leading zeros survive.
        xlApp.Cells(3, 5) = "'" & cDoc.Department
        xlApp.Cells(1, 6) = "Ref 1:"
        xlApp.Cells(1, 7) = cDoc.Reference1
        xlApp.Cells(2, 6) = "Ref 2:"
        xlApp.Cells(2, 7) = cDoc.Reference2
        xlApp.Cells(3, 6) = "Ref 3:"
        xlApp.Cells(3, 7) = cDoc.Reference3
        xlApp.Cells(4, 6) = "Ref 4:"
        xlApp.Cells(4, 7) = cDoc.Reference4
        xlApp.Cells(5, 6) = "Ref 5:"
        xlApp.Cells(5, 7) = cDoc.Reference5
        xlApp.Cells(6, 6) = "Ref 6:"
        xlApp.Cells(6, 7) = cDoc.Reference6
        xlApp.Cells(7, 6) = "Comment:"
        ' Test mode writes a fixed comment and Edit keeps the document's own comments. Only a new
        ' copy prompts the user.
        If gdl.TestMode Then
            xlApp.Cells(7, 7) = "New comments for copied requisition."
        Else
            If mstrFormMode = "Edit" Then
                xlApp.Cells(7, 7) = cDoc.ExtComments
            Else
                strComments = cDoc.ExtComments
                ' The condition never becomes true, so the loop ends only through one of the Exit
                ' Do branches. Every re-prompt offers the copied comments as the default, not what
                ' was last typed.
                Do Until 1 = 2
GetExtCommentsNew:
                    '*** Get External Comments for new document

                    strExtComments = InputBox("Please amend comments for the new requisition.", "Requisition Comments " & gdl.AppAndVersion(2), strComments)
                    ' A 251-character entry shows the warning and loops back to the prompt.
                    If Len(strExtComments) > 250 Then
                        MessageBox.Show("Comments can only be 250 characters long.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else
                        ' InputBox also returns an empty string when its Cancel button is pressed.
                        ' That case reaches this Yes/No/Cancel question too.
                        If strExtComments = "" Then
                            Select Case MessageBox.Show("Your comments for the new requisition are blank. " & _
                            "Is this what you want?" & _
                            "Click 'Yes' to leave comments blank, " & _
                            "'No' to try again or 'Cancel' to enter comments from copied requisition.", gdl.AppAndVersion(2), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                                Case Windows.Forms.DialogResult.Cancel
                                    '*** Use copied PO comments
                                    xlApp.Cells(7, 7) = strComments
                                    Exit Do
                                Case Windows.Forms.DialogResult.Yes
                                    xlApp.Cells(7, 7) = strExtComments
                                    Exit Do
                                Case Windows.Forms.DialogResult.No
                                    ' Jumps back to the label, which repeats the prompt exactly as
                                    ' another pass of the loop would.
                                    GoTo GetExtCommentsNew
                            End Select
                        Else
                            xlApp.Cells(7, 7) = strExtComments
                            Exit Do
                        End If

                    End If

                Loop
            End If
        End If

        xlApp.Cells(1, 8) = "Account:"
        xlApp.Cells(2, 8) = cDoc.Ledger & ":" & cDoc.Account
        xlApp.Cells(3, 8) = cDoc.AccountTitle

        xlApp.Cells(5, 4) = "Del Add:"
        xlApp.Cells(5, 5) = cDoc.DelAddressID
        xlApp.Cells(6, 4) = "Inv Add:"
        xlApp.Cells(6, 5) = cDoc.InvAddressID

        xlApp.Cells(3, 10) = "Delivery Date:"
        If gdl.TestMode Then
            xlApp.Cells(3, 11).Formula = strDelyDateShort
        Else
            ' A lead time of zero makes the user type a date. Any other lead time is added to
            ' today, so 3 gives the date three days after today.
            If clsGlobals.gcRWS.DefLeadTime = 0 Then
                strComments = ""
                ' The dot-to-slash replacement runs before IsDate is tested again, so a
                ' day.month.year entry is accepted in slash form. The loop repeats until the text
                ' parses as a date.
                Do Until IsDate(strComments)
                    strComments = InputBox("Please enter a delivery date for the new requisition.", "Delivery Date " & gdl.AppAndVersion(2))

                    '*** Ensure delivery date is using correct format
                    strComments = Replace(strComments, ".", "/")
                Loop
                ' CDate parses the entry under the current culture. Format then rewrites it as
                ' dd/MM/yyyy text.
                xlApp.Cells(3, 11).Formula = "'" & Format$(CDate(strComments), "dd/MM/yyyy")
            Else
                xlApp.Cells(3, 11).Formula = "'" & Format$(DateAdd(DateInterval.Day, clsGlobals.gcRWS.DefLeadTime, Date.Today), "dd/MM/yyyy")
            End If
        End If
        xlApp.Cells(3, 11).HorizontalAlignment = Excel.Constants.xlRight

        xlApp.Cells(4, 10) = "Req Value:"
        If mstrFormMode = "Edit" Then
            '*** Load value of current document
            xlApp.Cells(4, 11) = cDoc.HomeNetValue
        Else
            ' A copy starts at zero here and is replaced by the line total after the item loop.
            xlApp.Cells(4, 11) = 0
        End If
        'Temporarily force format to be higher precision and appropriate currency
        xlApp.Cells(4, 11).NumberFormat = gdl.Currency & "0.00"

        xlApp.Cells(4, 11).HorizontalAlignment = Excel.Constants.xlRight

        xlApp.Cells(5, 10) = "User's Ref:"

        ' In Edit mode, a numeric RefForUserRef setting from 1 to 6 chooses which document
        ' reference is shown as the user's ref. Any other number leaves the cell unchanged. A copy
        ' shows gintMyReqNo instead.
        If mstrFormMode = "Edit" Then
            '*** Load value of current document
            If IsNumeric(clsGlobals.gcRWS.RefForUserRef) Then
                intUserRefNo = Convert.ToInt16(clsGlobals.gcRWS.RefForUserRef)
                Select Case intUserRefNo
                    Case 1 : xlApp.Cells(5, 11) = cDoc.Reference1
                    Case 2 : xlApp.Cells(5, 11) = cDoc.Reference2
                    Case 3 : xlApp.Cells(5, 11) = cDoc.Reference3
                    Case 4 : xlApp.Cells(5, 11) = cDoc.Reference4
                    Case 5 : xlApp.Cells(5, 11) = cDoc.Reference5
                    Case 6 : xlApp.Cells(5, 11) = cDoc.Reference6
                End Select
            End If
        Else
            xlApp.Cells(5, 11) = gintMyReqNo
        End If
        xlApp.Cells(5, 11).HorizontalAlignment = Excel.Constants.xlRight

        xlApp.Cells(6, 10) = "Reference:"
        xlApp.Cells(6, 11) = cDoc.DocumentReference

        xlApp.Cells(7, 4) = "WSID:"
        ' Records the name of the workstation that loaded the document.
        xlApp.Cells(7, 5) = My.Computer.Name

        '*** Is document allocated to default account
        '*** Load document address if so
        '*****************************************
        If cDoc.Account = clsGlobals.gcRWS.DefaultAccount Then
            ' Runs only for documents on the default account. The address name goes in row 4, and
            ' each non-empty address line stacks down column 9 from row 1 with no gaps. For
            ' example, with Address2 and County empty, Address1 lands in row 1, Address3 in row 2,
            ' PostTown in row 3, Postcode in row 4 and Country in row 5.
            xlApp.Cells(4, 8) = cDoc.DocAddress.AddressName

            intSubRow = 1
            If cDoc.DocAddress.Address1 <> "" Then
                xlApp.Cells(intSubRow, 9) = cDoc.DocAddress.Address1
                intSubRow += 1
            End If
            If cDoc.DocAddress.Address2 <> "" Then
                xlApp.Cells(intSubRow, 9) = cDoc.DocAddress.Address2
                intSubRow += 1
            End If
            If cDoc.DocAddress.Address3 <> "" Then
                xlApp.Cells(intSubRow, 9) = cDoc.DocAddress.Address3
                intSubRow += 1
            End If
            If cDoc.DocAddress.PostTown <> "" Then
                xlApp.Cells(intSubRow, 9) = cDoc.DocAddress.PostTown
                intSubRow += 1
            End If
            If cDoc.DocAddress.County <> "" Then
                xlApp.Cells(intSubRow, 9) = cDoc.DocAddress.County
                intSubRow += 1
            End If
            If cDoc.DocAddress.Postcode <> "" Then
                xlApp.Cells(intSubRow, 9) = cDoc.DocAddress.Postcode
                intSubRow += 1
            End If
            If cDoc.DocAddress.Country <> "" Then
                xlApp.Cells(intSubRow, 9) = cDoc.DocAddress.Country
                intSubRow += 1
            End If

        End If

        '*** Load 'Form Mode' and 'Doc No'
        '**********************************
        xlApp.Cells(1, 12) = mstrFormMode
        ' The document number is written only in Edit mode, so a copy leaves that cell untouched.
        If mstrFormMode = "Edit" Then
            xlApp.Cells(2, 12) = mstrDocumentNo
        End If

        '*** Load options
        '*****************

        xlApp.Cells(4, 3) = chkRouteToBuyer.Checked
        ' Checkbox states are written as True/False cell values beside the header.
        xlApp.Cells(4, 4) = chkLgeFormat.Checked
        xlApp.Cells(4, 5) = chkCheckStk.Checked

        xlApp.Cells(5, 3) = chkShowPrintOptions.Checked
        xlApp.Cells(6, 3) = chkShowReferences.Checked

        ' Item rows are built only from the items loaded here. On failure the function leaves with
        ' its False result.
        If Not cDoc.LoadItemsFromDatabase(False, False, False) Then Exit Function

        intItemRow = gcFirstItemLine
        dblReqValue = 0
        For Each cDocItem In cDoc.DocumentItems

            '*** Store every item uom information
            '*************************************
            arrUoMs = clsTaltavelLookups.GetItemUoMInfo(gdl, cDocItem.ItemID, gPUUomCode)
            ' The first entry returned for the item is its base unit. Its factor is the
            ' denominator for the rescaling below.
            astrUoM(0) = arrUoMs(0)
            adblConv(0) = GetUoMConv(arrUoMs(0))

            ' The line number counts from the header row, so the first item row shows its distance
            ' below gintHeaderRow.
            xlApp.Cells(intItemRow, mgcLineNo) = intItemRow - gintHeaderRow
            intSubRow = 2
            xlApp.Cells(intItemRow, mgcItemID) = cDocItem.ItemID
            intSubRow += 1
            xlApp.Cells(intItemRow, mgcDescription) = cDocItem.Description
            intSubRow += 1
            xlApp.Cells(intItemRow, mgcQty) = cDocItem.Quantity
            intSubRow += 1
            xlApp.Cells(intItemRow, mgcUoMDesc) = cDocItem.UoMName
            intSubRow += 1
            xlApp.Cells(intItemRow, mgcPrice) = cDocItem.Price
            intSubRow += 1
            xlApp.Cells(intItemRow, mgcPPUoMDesc) = cDocItem.PPUoMName
            intSubRow += 1
            ' The line value is written from the unconverted quantity and price. Rescaling both
            ' columns below keeps their product equal to this value.
            xlApp.Cells(intItemRow, mgcValue) = cDocItem.Quantity * cDocItem.Price
            intSubRow += 1
            xlApp.Cells(intItemRow, mgcDelyDate) = Format$(cDocItem.DeliveryDate, "dd/MM/yyyy")
            intSubRow += 1
            xlApp.Cells(intItemRow, mgcExtComments) = cDocItem.ExtComments
            intSubRow += 1
            xlApp.Cells(intItemRow, mgcReference) = cDocItem.Reference
            intSubRow += 1
            xlApp.Cells(intItemRow, mgcNominal) = cDocItem.ItemNominal
            intSubRow += 1
            xlApp.Cells(intItemRow, mgcAccount) = cDocItem.ItemAccount
            intSubRow += 1
            xlApp.Cells(intItemRow, mgc2Account) = cDocItem.Item2Account

            '*** Write uom factors
            '*****************************
            astrUoM(1) = cDocItem.UoMCode
            ' The apostrophe keeps the unit code as text in the cell.
            xlApp.Cells(intItemRow, mgcUoMCode) = "'" & astrUoM(1)
            adblConv(1) = GetUoMConv(astrUoM(1))
            astrUoM(2) = cDocItem.PricePerUomCode
            ' "none" means the line has no separate price-per unit, so its code cell is left
            ' empty.
            If astrUoM(2) <> "none" Then
                xlApp.Cells(intItemRow, mgcPPUoMCode) = "'" & astrUoM(2)
                adblConv(2) = GetUoMConv(astrUoM(2))
            End If

            '*** Reset UOM Conv to lowest level
            '***************************************
            xlApp.Cells(intItemRow, mgcQty).Value = (xlApp.Cells(intItemRow, mgcQty).Value / adblConv(1)) * adblConv(0)
            ' With no separate price-per unit ("none"), the price column is rescaled by the line
            ' unit's conversion. Otherwise it uses the price-per unit's conversion.
            If astrUoM(2) = "none" Then
                ' Worked example: base factor 1 and line-unit factor 12. A quantity of 24 becomes
                ' 24 / 12 * 1 = 2, and a price of 0.5 becomes 0.5 * 12 / 1 = 6. The value is still
                ' 12.
                xlApp.Cells(intItemRow, mgcPrice).Value = (xlApp.Cells(intItemRow, mgcPrice).Value * adblConv(1)) / adblConv(0)
            Else
                ' With a price-per unit factor of 6 and a base factor of 1, a price of 2 becomes 2
                ' * 6 / 1 = 12.
                xlApp.Cells(intItemRow, mgcPrice).Value = (xlApp.Cells(intItemRow, mgcPrice).Value * adblConv(2)) / adblConv(0)
            End If

            '*** Add item value to requisition value
            '****************************************
            dblReqValue += cDocItem.Quantity * cDocItem.Price

            ' Items fill contiguous rows in the order of DocumentItems.
            intItemRow += 1
        Next

        ' A copy's value (0 above) is the total of its lines; Edit keeps the document's value.
        If mstrFormMode <> "Edit" Then xlApp.Cells(4, 11) = dblReqValue
        ' Reached only after every item row is written.
        LoadDocument = True

        ' Drops this method's reference to the Excel application object.
        xlApp = Nothing

    End Function

    ''' <summary>
    ''' Returns the first matching account number (blnAc True) or title (blnAc False) within the
    ''' given ledger. It returns an empty string when nothing matches. The match is a prefix match
    ''' on the account or title column. Each call opens and closes its own connection.
    ''' </summary>
    Private Function ValidAccount(ByVal strTest As String, ByVal strLedger As String, ByVal blnAc As Boolean) As String

        Dim strSQL As String
        Dim objSQLConn As New SqlConnection
        Dim objSQLComm As SqlCommand
        Dim objSQLDatasetComm As SqlDataAdapter
        Dim objDS As DataSet
        Dim objRow As DataRow

        ValidAccount = ""

        '*** Connect to database
        '************************
        objSQLConn.ConnectionString = gdl.ConnectString
        objSQLConn.Open()

        '*** Get live account based on entered A/C No
        '*********************************************
        If gdl.DreamVersion > 0 Then
            ' A positive DreamVersion queries the SQSDBA tables and keeps only accounts open for
            ' input, where a null flag counts as 'N'. Otherwise it queries the DSDBA tables,
            ' filtered by company and status 'A'.
            strSQL = "SELECT A.ACCOUNT," & vbNewLine
            strSQL &= " A.TITLE" & vbNewLine
            strSQL &= " FROM SQSDBA.M_ACCOUNT A" & vbNewLine
            strSQL &= " INNER JOIN SQSDBA.M_LEDGER L" & vbNewLine
            strSQL &= " ON A.LEDGER = L.LEDGER" & vbNewLine
            strSQL &= " WHERE ISNULL(A.INPUTALLOWED,'N') = 'Y'" & vbNewLine
        Else
            strSQL = "SELECT A.ACCOUNT," & vbNewLine
            strSQL &= " A.TITLE" & vbNewLine
            strSQL &= " FROM DSDBA.ACCOUNTS A" & vbNewLine
            strSQL &= " INNER JOIN DSDBA.LEDGERS L" & vbNewLine
            strSQL &= " ON A.LEDGER = L.LEDGER" & vbNewLine
            strSQL &= " WHERE L.COMPANY = @COMPANY" & vbNewLine
            strSQL &= " AND A.STATUS = 'A'" & vbNewLine
        End If
        ' The ledger condition is appended after whichever WHERE clause was chosen above, so it
        ' applies to both schemas.
        strSQL &= " AND L.LEDGER = @LEDGER" & vbNewLine

        If blnAc Then
            ' Prefix matching happens in SQL while the typed text stays a parameter. A % or _
            ' inside the text still acts as a LIKE wildcard.
            strSQL &= " AND A.ACCOUNT LIKE @TEST + '%'" & vbNewLine
        Else
            strSQL &= " AND A.TITLE LIKE @TEST + '%'"
        End If
        strSQL &= " ORDER BY A.ACCOUNT"

        ' A failing query still closes the connection.
        Try
            objSQLComm = New SqlCommand(strSQL, objSQLConn)
            ' Nothing is replaced by an empty string, so each parameter always has a value.
            objSQLComm.Parameters.AddWithValue("@COMPANY", If(gdl.CompanyCode, ""))
            objSQLComm.Parameters.AddWithValue("@LEDGER", If(strLedger, ""))
            objSQLComm.Parameters.AddWithValue("@TEST", If(strTest, ""))
            objSQLDatasetComm = New SqlDataAdapter
            objDS = New DataSet("dsLookup")
            objSQLDatasetComm.SelectCommand = objSQLComm
            objSQLDatasetComm.Fill(objDS, "Lookup")

            ' Only the first row is used, and rows are ordered by account. If 120 and 1205 both
            ' match a test of 12, the result is 120.
            If objDS.Tables(0).Rows.Count > 0 Then
                objRow = objDS.Tables(0).Rows(0)
                If blnAc Then
                    ' Column 0 is ACCOUNT and column 1 is TITLE, following the SELECT order.
                    ValidAccount = objRow(0)
                Else
                    ValidAccount = objRow(1)
                End If
            End If

        Finally
            objSQLConn.Close()
        End Try

    End Function

    ''' <summary>
    ''' Returns the item ID only when the shared item check, run with the global logon, returns
    ''' exactly the ID passed in. Any other result gives an empty string. blnDescription is passed
    ''' through to that check.
    ''' </summary>
    Private Function ValidItem(ByVal dl As clsDatabaseLogon, ByVal strItemID As String, ByVal blnDescription As Boolean, ByVal strModule As String) As String

        Dim strNewInput As String

        strNewInput = clsTaltavelLookups.CheckValidItem(clsGlobals.gdl, strItemID, strModule, False, False, , , blnDescription)
        If strNewInput = strItemID Then
            ValidItem = strNewInput
        Else
            ValidItem = ""
        End If

    End Function

    Private Function CanEditDescription() As Boolean

        Dim blnGeneral As Boolean
        Dim cUP As clsTaltavelUserPrototype

        ' The current item counts as generic only when its GenericItem flag is exactly "Y".
        If mcI.GenericItem = "Y" Then blnGeneral = True

        '*** Check to see if user can edit actual description
        '*****************************************************
        cUP = New clsTaltavelUserPrototype
        cUP.ConnectString = gdl.ConnectString
        cUP.Usergroup = gdl.UserGroup
        cUP.PrototypeNo = mcPT.PrototypeNo
        ' A failed read shows the error and denies editing.
        If Not cUP.Retrieve Then
            MessageBox.Show("Error retrieving user prototype:" & vbNewLine & cUP.ErrorMessage, gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        Else
            ' "N" allows editing of every item. Any other value allows it only for generic items,
            ' so a setting of "Y" with a non-generic item returns False.
            If cUP.EditGenericOnly = "N" Then
                Return True
            Else
                If blnGeneral Then
                    Return True
                Else
                    Return False
                End If
            End If
        End If

    End Function

#End Region

End Class
