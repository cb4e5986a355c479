Imports System.Data.SqlClient
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>
''' Sheet helpers the requisition wizard calls unqualified: the requisition workbook and sheet,
''' its layout, protection and page setup, and the unit-of-measure conversion factors.
''' Everything works on the active sheet of Globals.ThisAddIn.Application.
''' </summary>
Public Module modExcelHelpers

    ' Last sheet column used by an item line (U = price-per unit code)
    Private Const mcLastItemColumn As Integer = 21

#Region "Workbooks and sheets"

    ''' <summary>Adds a workbook and names its first sheet.</summary>
    Public Sub NewWorkbook(ByVal strFirstSheetName As String)

        Dim wbNew As Excel.Workbook = Globals.ThisAddIn.Application.Workbooks.Add()
        CType(wbNew.Worksheets.Item(1), Excel.Worksheet).Name = strFirstSheetName

    End Sub

    ''' <summary>
    ''' Adds the requisition sheet to the active workbook and makes it the active sheet. A sheet
    ''' name is unique within a workbook, so when the workbook already holds a sheet of that name
    ''' the new sheet goes into a new workbook instead.
    ''' </summary>
    Public Sub AddSheetWithName(ByVal strSheetName As String)

        With Globals.ThisAddIn.Application
            If .Workbooks.Count = 0 OrElse SheetExists(strSheetName) Then
                NewWorkbook(strSheetName)
                CType(.ActiveWorkbook.Worksheets.Item(1), Excel.Worksheet).Activate()
            Else
                Dim wsNew As Excel.Worksheet = CType(.ActiveWorkbook.Worksheets.Add(), Excel.Worksheet)
                wsNew.Name = strSheetName
                wsNew.Activate()
            End If
        End With

    End Sub

    Public Function IsPurchaseReqPresent() As Boolean
        Return SheetExists("Purchase Requisition")
    End Function

    Public Function IsStockReqPresent() As Boolean
        Return SheetExists("Stock Requisition")
    End Function

    Public Function IsTaskReqPresent() As Boolean
        Return SheetExists("Task Items Requisition")
    End Function

    Public Function IsStoresReqPresent() As Boolean
        Return SheetExists("Stores Requisition")
    End Function

    ''' <summary>True when the active workbook has a sheet of that name (Excel compares names without case).</summary>
    Private Function SheetExists(ByVal strSheetName As String) As Boolean

        With Globals.ThisAddIn.Application
            If .Workbooks.Count = 0 OrElse .ActiveWorkbook Is Nothing Then Return False
            Dim shtAll As Excel.Sheets = .ActiveWorkbook.Worksheets
            For intSheet As Integer = 1 To shtAll.Count
                If String.Compare(CType(shtAll.Item(intSheet), Excel.Worksheet).Name, strSheetName, True) = 0 Then Return True
            Next
        End With
        Return False

    End Function

    ''' <summary>The active sheet, or Nothing when no workbook is open.</summary>
    Private Function ActiveWorksheet() As Excel.Worksheet

        With Globals.ThisAddIn.Application
            If .Workbooks.Count = 0 Then Return Nothing
            Return CType(.ActiveSheet, Excel.Worksheet)
        End With

    End Function

    ''' <summary>Row of the last item line (the heading row when there are none): column A runs without gaps.</summary>
    Private Function LastItemRow(ByVal ws As Excel.Worksheet) As Integer

        Dim intRow As Integer = gcFirstItemLine
        While ws.Cells(intRow, 1).Text <> ""
            intRow += 1
        End While
        Return intRow - 1

    End Function

#End Region

#Region "Layout and formatting"

    ''' <summary>Whole-sheet font: "A" Arial, "C" Calibri, "T" Times New Roman; 10 point.</summary>
    Public Sub SetStandardFont(ByVal strFont As String)

        Dim ws As Excel.Worksheet = ActiveWorksheet()
        If ws Is Nothing Then Exit Sub
        Select Case UCase(strFont)
            Case "C" : ws.Cells.Font.Name = "Calibri"
            Case "T" : ws.Cells.Font.Name = "Times New Roman"
            Case Else : ws.Cells.Font.Name = "Arial"
        End Select
        ws.Cells.Font.Size = 10

    End Sub

    ''' <summary>
    ''' Lays out a fresh requisition sheet: column widths (the unit-code columns T:U hidden), bold
    ''' header labels, the item headings in row 8 (column A must not be blank there: the wizard
    ''' counts lines from row 8 down), the value format of K4, and the item rows unlocked so lines
    ''' can be written while the rest of the sheet is protected. Ends protected.
    ''' </summary>
    Public Sub PreFormatSheet()

        Dim ws As Excel.Worksheet = ActiveWorksheet()
        If ws Is Nothing Then Exit Sub
        Dim adblWidths() As Double = {6, 14, 40, 8, 12, 10, 12, 11, 11, 28, 14, 10, 10, 10}
        Dim astrHeadings() As String = {"Line", "Item", "Description", "Qty", "UoM", "Price", "Price UoM",
                                        "Value", "Del Date", "Comments", "Reference", "Nominal", "Account", "2nd Account"}

        UnLockWorksheet()

        For intCol As Integer = 1 To astrHeadings.Length
            ws.Cells(1, intCol).ColumnWidth = adblWidths(intCol - 1)
            ws.Cells(gintHeaderRow, intCol).Value = astrHeadings(intCol - 1)
        Next
        ws.Cells(1, 20).ColumnWidth = 0
        ws.Cells(1, mcLastItemColumn).ColumnWidth = 0

        ws.Range(ws.Cells(gintHeaderRow, 1), ws.Cells(gintHeaderRow, astrHeadings.Length)).Font.Bold = True
        For Each intCol As Integer In {4, 6, 8, 10}
            ws.Range(ws.Cells(1, intCol), ws.Cells(7, intCol)).Font.Bold = True
        Next
        ws.Cells(4, 11).NumberFormat = gdl.Currency & "0.00"

        ' Whole rows, so no cell is created and the last used cell stays the last one written.
        ws.Range(gcFirstItemLine & ":" & (gcFirstItemLine + 499)).Locked = False

        LockWorksheet()

    End Sub

    ''' <summary>
    ''' Final formatting once the lines are in: price and value columns in the currency format
    ''' (priced requisitions), boxes round the headings and lines, landscape page set-up.
    ''' </summary>
    Public Sub PostFormatSheet(ByVal blnPriced As Boolean)

        Dim ws As Excel.Worksheet = ActiveWorksheet()
        If ws Is Nothing Then Exit Sub
        Dim intLastRow As Integer = LastItemRow(ws)

        UnLockWorksheet()

        If blnPriced AndAlso intLastRow >= gcFirstItemLine Then
            ws.Range(ws.Cells(gcFirstItemLine, 6), ws.Cells(intLastRow, 6)).NumberFormat = gdl.Currency & "0.00"
            ws.Range(ws.Cells(gcFirstItemLine, 8), ws.Cells(intLastRow, 8)).NumberFormat = gdl.Currency & "0.00"
        End If
        BoxEachCell(ws.Range(ws.Cells(gintHeaderRow, 1), ws.Cells(intLastRow, 14)), True, intLastRow = gintHeaderRow)

        LockWorksheet()
        SetPrintSetup(False)

    End Sub

    ''' <summary>
    ''' Thin lines round every cell of the range; blnHeavyOutline draws the outside edge medium.
    ''' blnSingleRow leaves out the inside horizontal lines, which a one-row range does not have.
    ''' </summary>
    Public Sub BoxEachCell(ByVal rng As Excel.Range, ByVal blnHeavyOutline As Boolean, ByVal blnSingleRow As Boolean)

        Dim aBorders() As Excel.XlBordersIndex = {Excel.XlBordersIndex.xlEdgeLeft, Excel.XlBordersIndex.xlEdgeTop,
                                                 Excel.XlBordersIndex.xlEdgeBottom, Excel.XlBordersIndex.xlEdgeRight,
                                                 Excel.XlBordersIndex.xlInsideVertical, Excel.XlBordersIndex.xlInsideHorizontal}

        For Each bdrIndex As Excel.XlBordersIndex In aBorders
            If blnSingleRow AndAlso bdrIndex = Excel.XlBordersIndex.xlInsideHorizontal Then Continue For
            With rng.Borders.Item(bdrIndex)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                If blnHeavyOutline AndAlso Array.IndexOf(aBorders, bdrIndex) < 4 Then
                    .Weight = Excel.XlBorderWeight.xlMedium
                Else
                    .Weight = Excel.XlBorderWeight.xlThin
                End If
            End With
        Next

    End Sub

    ''' <summary>Page set-up: portrait when blnPortrait (transfers, columns A:G), else landscape; one page wide.</summary>
    Public Sub SetPrintSetup(ByVal blnPortrait As Boolean)

        Dim ws As Excel.Worksheet = ActiveWorksheet()
        If ws Is Nothing Then Exit Sub
        With ws.PageSetup
            .Orientation = If(blnPortrait, Excel.XlPageOrientation.xlPortrait, Excel.XlPageOrientation.xlLandscape)
            .Zoom = False
            .FitToPagesWide = 1
            .FitToPagesTall = False
        End With

    End Sub

#End Region

#Region "Protection"

    Public Sub LockWorksheet()
        Dim ws As Excel.Worksheet = ActiveWorksheet()
        If ws IsNot Nothing Then ws.Protect()
    End Sub

    Public Sub UnLockWorksheet()
        Dim ws As Excel.Worksheet = ActiveWorksheet()
        If ws IsNot Nothing Then ws.Unprotect()
    End Sub

#End Region

#Region "Units of measure"

    ''' <summary>Base units in one unit of strUoMCode (UNITS_OF_MEASURE.CONV_FACTOR); 1 for a blank or unknown code.</summary>
    Public Function GetUoMConv(ByVal strUoMCode As String) As Double

        If String.IsNullOrEmpty(strUoMCode) Then Return 1
        Using cn As New SqlConnection(gdl.ConnectString)
            Dim cmd As New SqlCommand("SELECT CONV_FACTOR FROM DSDBA.UNITS_OF_MEASURE WHERE UOM_CODE = @UomCode", cn)
            cmd.Parameters.AddWithValue("@UomCode", strUoMCode)
            cn.Open()
            Dim objFactor As Object = cmd.ExecuteScalar()
            If objFactor Is Nothing OrElse IsDBNull(objFactor) OrElse CDbl(objFactor) = 0 Then Return 1
            Return CDbl(objFactor)
        End Using

    End Function

    ''' <summary>
    ''' Purchase units in one of the item's strModule units ("ST" stock, "SA" sales, "PU" purchase):
    ''' module factor / purchase factor, e.g. 1/12 for an item stocked by the each and bought by the
    ''' box of 12. 1 when the item or a unit is missing.
    ''' </summary>
    Public Function UoMConvPUST(ByVal strItemId As String, ByVal strModule As String) As Double

        Dim strColumn As String
        Select Case strModule
            Case "SA" : strColumn = "SALES_UOM"
            Case "PU" : strColumn = "PURCH_UOM"
            Case Else : strColumn = "SKU_UNITS"
        End Select

        Using cn As New SqlConnection(gdl.ConnectString)
            Dim cmd As New SqlCommand("SELECT P.CONV_FACTOR, M.CONV_FACTOR FROM DSDBA.ITEMS I" &
                                      " INNER JOIN DSDBA.UNITS_OF_MEASURE P ON P.UOM_CODE = I.PURCH_UOM" &
                                      " INNER JOIN DSDBA.UNITS_OF_MEASURE M ON M.UOM_CODE = I." & strColumn &
                                      " WHERE I.COMPANY = @Company AND I.ITEM_ID = @ItemID", cn)
            cmd.Parameters.AddWithValue("@Company", gdl.CompanyCode)
            cmd.Parameters.AddWithValue("@ItemID", If(strItemId, ""))
            cn.Open()
            Using rdr As SqlDataReader = cmd.ExecuteReader()
                If Not rdr.Read() OrElse rdr.IsDBNull(0) OrElse rdr.IsDBNull(1) OrElse CDbl(rdr(0)) = 0 Then Return 1
                Return CDbl(rdr(1)) / CDbl(rdr(0))
            End Using
        End Using

    End Function

#End Region

End Module
