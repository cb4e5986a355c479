Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports FenbeNix.Common
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>
''' Turns the finished wizard sheet (the active sheet) into a P-2/P-Ex document: a requisition
''' (type RQ) or a stores transfer (type TF). The cells are those the wizard writes: header in
''' C1:L7, item lines from row 9 (columns as frmWizard's mgc… fields).
''' </summary>
Public Module modProactisHelpers

    ' Item columns (same numbers as frmWizard.mgcItemID … mgcPPUoMCode)
    Private Const mcItemID As Integer = 2
    Private Const mcDescription As Integer = 3
    Private Const mcQty As Integer = 4
    Private Const mcUoMDesc As Integer = 5
    Private Const mcPrice As Integer = 6
    Private Const mcDelyDate As Integer = 9
    Private Const mcExtComments As Integer = 10
    Private Const mcReference As Integer = 11
    Private Const mcNominal As Integer = 12
    Private Const mcAccount As Integer = 13
    Private Const mc2Account As Integer = 14
    Private Const mcUoMCode As Integer = 20
    Private Const mcPPUoMCode As Integer = 21

#Region "Requisitions"

    ''' <summary>
    ''' Adds the requisition on the active sheet to P-2/P-Ex (or, when L2 holds a document number
    ''' from Edit or an earlier add, rewrites that document), writes the number to L2, tells the
    ''' user, then offers the requisition's Word documents for attaching.
    ''' </summary>
    Public Sub AddRequisitionToProactis()

        Dim ws As Excel.Worksheet = CType(Globals.ThisAddIn.Application.ActiveSheet, Excel.Worksheet)
        Dim blnEdit As Boolean = (CellText(ws, 2, 12) <> "")
        Dim cDoc As New clsDocument(Nothing, "")
        cDoc.DatabaseLogon = gdl
        cDoc.Company = gdl.CompanyCode

        If blnEdit Then
            cDoc.DocumentNumber = CellText(ws, 2, 12)
            If Not cDoc.LoadFromDatabase(False, "") OrElse Not cDoc.LoadItemsFromDatabase(False, False, False) Then
                MessageBox.Show("Cannot read requisition " & cDoc.DocumentNumber & ":" & vbCrLf & cDoc.ErrorMessage,
                                gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
        End If

        With cDoc
            .DocumentType = "RQ"
            ' E2 is the prototype number, or "proto : XREQ" after Edit/Copy
            .Prototype = CInt(Val(Split(CellText(ws, 2, 5), ":")(0)))
            .Department = CellText(ws, 3, 5)
            .DelAddressID = CellText(ws, 5, 5)
            .InvAddressID = CellText(ws, 6, 5)
            .Reference1 = CellText(ws, 1, 7)
            .Reference2 = CellText(ws, 2, 7)
            .Reference3 = CellText(ws, 3, 7)
            .Reference4 = CellText(ws, 4, 7)
            .Reference5 = CellText(ws, 5, 7)
            .Reference6 = CellText(ws, 6, 7)
            ' The user's ref (K5) goes in the reference the settings name, where Edit and the search read it
            Select Case gcRWS.RefForUserRef
                Case "1", "2", "3", "4", "5", "6"
                    CallByName(cDoc, "Reference" & gcRWS.RefForUserRef, CallType.Let, CellText(ws, 5, 11))
            End Select
            .ExtComments = CellText(ws, 7, 7)
            .AccountTitle = CellText(ws, 3, 8)
            .DocumentDate = CellDate(ws, 2, 11, Date.Today)
            .DeliveryDate = CellDate(ws, 3, 11, Date.Today)
            .HomeNetValue = CDec(CellNumber(ws, 4, 11))
            .DocumentReference = CellText(ws, 6, 11)

            ' H2 "ledger: account"; a typed-in address ("ledger: UNKNOWN") goes on the default account
            Dim astrLedgerAc() As String = Split(CellText(ws, 2, 8), ":", 2)
            .Ledger = Trim(astrLedgerAc(0))
            .Account = If(astrLedgerAc.Length > 1, Trim(astrLedgerAc(1)), "")
            If .Account = "UNKNOWN" Then .Account = gcRWS.DefaultAccount

            ' H4 and I1:I7 hold a default-supplier or typed-in address, its lines packed upwards
            If Not blnEdit AndAlso CellText(ws, 4, 8) <> "" Then
                Dim astrLines(6) As String
                For intLine As Integer = 0 To 6
                    astrLines(intLine) = CellText(ws, intLine + 1, 9)
                Next
                .DocAddress = New clsAddress With {.DatabaseLogon = gdl, .AddressName = CellText(ws, 4, 8), .Description = CellText(ws, 3, 8),
                    .Address1 = astrLines(0), .Address2 = astrLines(1), .Address3 = astrLines(2), .PostTown = astrLines(3),
                    .County = astrLines(4), .Postcode = astrLines(5), .Country = astrLines(6)}
            End If
        End With

        ' Lines: quantity and price per the item's purchase unit (the price from its price-per unit, else the line's).
        ' A line keeps OBJECTS "Y" when its item and replica had it: attachments are stored under those, and the save
        ' numbers the repeats of an item in order, as it did before.
        Dim lstWithObjects As List(Of String) = (From cItem In cDoc.DocumentItems Where cItem.Objects = "Y"
                                                 Select cItem.ItemID & vbTab & cItem.ReplicaItemSeq).ToList()
        cDoc.DocumentItems.Clear()
        Dim intRow As Integer = gcFirstItemLine
        While CellText(ws, intRow, 1) <> ""
            Dim strItemID As String = CellText(ws, intRow, mcItemID)
            Dim intReplica As Integer = cDoc.DocumentItems.Where(Function(cItem) cItem.ItemID = strItemID).Count
            Dim strPPUoM As String = CellText(ws, intRow, mcPPUoMCode)
            Dim dblPUConv As Double = PurchaseUnitConv(strItemID)
            Dim dblUoMConv As Double = GetUoMConv(CellText(ws, intRow, mcUoMCode))
            Dim str2Account As String = CellText(ws, intRow, mc2Account)
            cDoc.DocumentItems.Add(New clsDocItem With {
                .LineNo = intRow - gintHeaderRow,
                .ItemID = strItemID,
                .Description = CellText(ws, intRow, mcDescription),
                .UoMCode = CellText(ws, intRow, mcUoMCode),
                .UoMName = CellText(ws, intRow, mcUoMDesc),
                .Quantity = CellNumber(ws, intRow, mcQty) * dblUoMConv / dblPUConv,
                .Price = CellNumber(ws, intRow, mcPrice) * dblPUConv / If(strPPUoM = "", dblUoMConv, GetUoMConv(strPPUoM)),
                .PricePerUomCode = If(strPPUoM = "", "none", strPPUoM),
                .DeliveryDate = CellDate(ws, intRow, mcDelyDate, cDoc.DeliveryDate),
                .ExtComments = CellText(ws, intRow, mcExtComments),
                .Reference = CellText(ws, intRow, mcReference),
                .ItemNominal = CellText(ws, intRow, mcNominal),
                .ItemAccount = CellText(ws, intRow, mcAccount),
                .Item2Account = If(str2Account = "*", "", str2Account),
                .Objects = If(lstWithObjects.Contains(strItemID & vbTab & intReplica), "Y", "")})
            intRow += 1
        End While

        If Not SaveDocument(ws, cDoc, "Requisition") Then Exit Sub
        MessageBox.Show("Requisition " & cDoc.DocumentNumber & " has been " & If(blnEdit, "updated in", "added to") & " P-2/P-Ex.",
                        gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Information)

        AttachWordDocuments(cDoc.DocumentNumber)

    End Sub

    ''' <summary>
    ''' Offers the Word documents saved for this requisition (gintMyReqNo) and attaches the ticked
    ''' ones: "… Header Comments.docx" to the header, "… Item Details (Row n).docx" to line n (the
    ''' wizard names these with the line number, mintRow - gintHeaderRow).
    ''' </summary>
    Private Sub AttachWordDocuments(ByVal strDocumentNo As String)

        Dim strFolder As String = FenbeNix.Net.ssOpSysServices.ssFolderAppDataMelviza("Requisitions")
        If Not Directory.Exists(strFolder) OrElse
           Directory.GetFiles(strFolder, "Ref " & gintMyReqNo.ToString & " *.docx").Length = 0 Then Exit Sub

        Dim astrChosen() As String = ShowOLEList(strDocumentNo, gintMyReqNo.ToString)
        If astrChosen Is Nothing Then Exit Sub

        Dim lstHeader As New List(Of String)
        For Each strDoc As String In astrChosen
            Dim mtcRow As Match = Regex.Match(strDoc, "\(Row (\d+)\)")
            If strDoc.Contains("Header") OrElse Not mtcRow.Success Then
                lstHeader.Add(strDoc)
            Else
                AttachOLEDocument(strDocumentNo, {strDoc}, CInt(mtcRow.Groups(1).Value))
            End If
        Next
        If lstHeader.Count > 0 Then AttachOLEDocument(strDocumentNo, lstHeader.ToArray(), 0)

    End Sub

#End Region

#Region "Transfers"

    ''' <summary>
    ''' Adds the stores transfer on the active sheet as one unauthorised stock transfer document
    ''' (type TF): locations C1:C3, prototype E2, department E3, date E4, lines from row 9 priced
    ''' at the items' average prices. Writes the number to L2 and tells the user.
    ''' </summary>
    Public Sub AddTransferToProactis()

        Dim ws As Excel.Worksheet = CType(Globals.ThisAddIn.Application.ActiveSheet, Excel.Worksheet)
        Dim cDoc As New clsDocument(Nothing, "")
        Dim dblValue As Double

        With cDoc
            .DatabaseLogon = gdl
            .Company = gdl.CompanyCode
            .DocumentType = "TF"
            .Prototype = CInt(Val(Split(CellText(ws, 2, 5), ":")(0)))
            .Department = CellText(ws, 3, 5)
            .DocumentDate = CellDate(ws, 4, 5, Date.Today)
            .DeliveryDate = .DocumentDate
            ' The document has no location fields: the locations go in its comments
            .ExtComments = "Transfer at " & CellText(ws, 1, 3) & " from " & CellText(ws, 2, 3) & " to " & CellText(ws, 3, 3)
        End With

        Dim intRow As Integer = gcFirstItemLine
        While CellText(ws, intRow, 1) <> ""
            Dim strItem As String = CellText(ws, intRow, mcItemID)
            Dim strUoM As String = clsTaltavelLookups.GetItemUoMInfo(gdl, strItem, "ST")(0)
            Dim dblPrice As Double = clsTaltavelLookups.GetItemAveragePrice(gdl, strItem)
            Dim dblQty As Double = CellNumber(ws, intRow, mcQty)
            Dim dblUoMConv As Double = GetUoMConv(strUoM)
            Dim dblPUConv As Double = PurchaseUnitConv(strItem)
            dblValue += dblQty * dblPrice
            cDoc.DocumentItems.Add(New clsDocItem With {
                .LineNo = intRow - gintHeaderRow,
                .ItemID = strItem,
                .Description = CellText(ws, intRow, mcDescription),
                .UoMCode = strUoM,
                .UoMName = CellText(ws, intRow, mcUoMDesc),
                .Quantity = dblQty * dblUoMConv / dblPUConv,
                .Price = dblPrice * dblPUConv / dblUoMConv,
                .DeliveryDate = cDoc.DeliveryDate,
                .ItemNominal = CellText(ws, intRow, mcNominal),
                .ItemAccount = CellText(ws, intRow, mcAccount),
                .Item2Account = CellText(ws, intRow, mc2Account)})
            intRow += 1
        End While
        cDoc.HomeNetValue = CDec(dblValue)

        If Not SaveDocument(ws, cDoc, "Stock transfer") Then Exit Sub
        MessageBox.Show("Stock transfer " & cDoc.DocumentNumber & " has been added to P-2/P-Ex.",
                        gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

#End Region

#Region "Sheet and document"

    ''' <summary>Saves the document and writes its number to L2; False (after a message) when the save fails.</summary>
    Private Function SaveDocument(ByVal ws As Excel.Worksheet, ByVal cDoc As clsDocument, ByVal strWhat As String) As Boolean

        If Not cDoc.Save() Then
            MessageBox.Show(strWhat & " could not be saved to P-2/P-Ex:" & vbCrLf & cDoc.ErrorMessage,
                            gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        UnLockWorksheet()
        ws.Cells(2, 12).Value = cDoc.DocumentNumber
        LockWorksheet()
        Return True

    End Function

    ''' <summary>The factor of the item's purchase unit: document lines hold quantities and prices per it.</summary>
    Private Function PurchaseUnitConv(ByVal strItemID As String) As Double
        Return GetUoMConv(clsTaltavelLookups.GetItemUoMInfo(gdl, strItemID, gPUUomCode)(0))
    End Function

    Private Function CellText(ByVal ws As Excel.Worksheet, ByVal intRow As Integer, ByVal intCol As Integer) As String
        Return Trim(CStr(If(ws.Cells(intRow, intCol).Text, "")))
    End Function

    ''' <summary>The cell's number; 0 when blank or text such as "Unpriced".</summary>
    Private Function CellNumber(ByVal ws As Excel.Worksheet, ByVal intRow As Integer, ByVal intCol As Integer) As Double
        Dim objValue As Object = ws.Cells(intRow, intCol).Value
        If objValue Is Nothing OrElse Not IsNumeric(objValue) Then Return 0
        Return CDbl(objValue)
    End Function

    ''' <summary>A date the wizard writes as dd/MM/yyyy text (dd/MM/yy in test mode); dtDefault when blank or unreadable.</summary>
    Private Function CellDate(ByVal ws As Excel.Worksheet, ByVal intRow As Integer, ByVal intCol As Integer, ByVal dtDefault As Date) As Date
        Dim objValue As Object = ws.Cells(intRow, intCol).Value
        If TypeOf objValue Is Date Then Return CDate(objValue)
        Dim dtValue As Date
        If Date.TryParseExact(CellText(ws, intRow, intCol), {"dd/MM/yyyy", "dd/MM/yy", "d/M/yyyy"}, CultureInfo.InvariantCulture,
                              DateTimeStyles.None, dtValue) Then Return dtValue
        Return dtDefault
    End Function

#End Region

End Module
