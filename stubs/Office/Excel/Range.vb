' Stand-in for the host's types (Microsoft.Office.Interop.Excel): Range (a block of cells on a worksheet) with Font, Interior, Borders and Border.
Imports System.Text.RegularExpressions

Namespace Microsoft.Office.Interop.Excel

    Public Class Range
        Implements IEnumerable

        Friend Enum RangeKind
            Cells
            Rows
            Columns
        End Enum

        Friend ReadOnly mWs As Worksheet
        Friend ReadOnly R1, C1, R2, C2 As Integer
        Private ReadOnly mKind As RangeKind

        Friend Sub New(ws As Worksheet, intR1 As Integer, intC1 As Integer, intR2 As Integer, intC2 As Integer, Optional kind As RangeKind = RangeKind.Cells)
            If intR1 < 1 OrElse intC1 < 1 OrElse intR2 > Worksheet.MaxRows OrElse intC2 > Worksheet.MaxCols OrElse intR2 < intR1 OrElse intC2 < intC1 Then
                Throw New System.Runtime.InteropServices.COMException("Exception from HRESULT: 0x800A03EC", &H800A03EC)
            End If
            mWs = ws : R1 = intR1 : C1 = intC1 : R2 = intR2 : C2 = intC2 : mKind = kind
        End Sub

#Region " Addresses "
        Friend Shared Function ColumnNumber(o As Object) As Integer
            If TypeOf o Is String AndAlso Not IsNumeric(o) Then
                Dim n = 0
                For Each ch In CStr(o).ToUpperInvariant()
                    n = n * 26 + (AscW(ch) - 64)
                Next
                Return n
            End If
            Return CInt(o)
        End Function

        Friend Shared Function ColumnName(c As Integer) As String
            Dim s = ""
            Do While c > 0
                s = ChrW(65 + (c - 1) Mod 26) & s
                c = (c - 1) \ 26
            Loop
            Return s
        End Function

        ''' <summary>Range from "A1", "A1:G9", "A:C", "9:14" (with or without $) or from Range objects.</summary>
        Friend Shared Function Make(ws As Worksheet, Cell1 As Object, Cell2 As Object) As Range
            Dim a = ToRange(ws, Cell1)
            If Cell2 Is Nothing Then Return a
            Dim b = ToRange(ws, Cell2)
            Return New Range(ws, Math.Min(a.R1, b.R1), Math.Min(a.C1, b.C1), Math.Max(a.R2, b.R2), Math.Max(a.C2, b.C2))
        End Function

        Private Shared Function ToRange(ws As Worksheet, o As Object) As Range
            If TypeOf o Is Range Then Return DirectCast(o, Range)
            Dim parts = CStr(o).Replace("$", "").ToUpperInvariant().Split(":"c)
            Dim r1 = 0, c1 = 0, r2 = 0, c2 = 0
            ParseRef(parts(0), r1, c1)
            ParseRef(parts(parts.Length - 1), r2, c2)
            If c1 = 0 Then c1 = 1 : c2 = Worksheet.MaxCols
            If r1 = 0 Then r1 = 1 : r2 = Worksheet.MaxRows
            Return New Range(ws, Math.Min(r1, r2), Math.Min(c1, c2), Math.Max(r1, r2), Math.Max(c1, c2))
        End Function

        Private Shared Sub ParseRef(s As String, ByRef r As Integer, ByRef c As Integer)
            Dim m = Regex.Match(s.Trim(), "^([A-Z]*)([0-9]*)$")
            If Not m.Success OrElse s.Trim() = "" Then Throw New System.Runtime.InteropServices.COMException("Exception from HRESULT: 0x800A03EC", &H800A03EC)
            c = If(m.Groups(1).Value = "", 0, ColumnNumber(m.Groups(1).Value))
            r = If(m.Groups(2).Value = "", 0, CInt(m.Groups(2).Value))
        End Sub

        Public ReadOnly Property Address(Optional RowAbsolute As Object = True, Optional ColumnAbsolute As Object = True) As String
            Get
                Dim cr = If(CBool(RowAbsolute), "$", ""), cc = If(CBool(ColumnAbsolute), "$", "")
                ' An entire row or column comes out with its end columns or rows, such as $A$1 to
                ' the last column for row 1; Excel writes $1:$1 or $A:$A instead.
                Dim s = cc & ColumnName(C1) & cr & R1
                If R2 <> R1 OrElse C2 <> C1 Then s &= ":" & cc & ColumnName(C2) & cr & R2
                Return s
            End Get
        End Property
#End Region

#Region " Navigation "
        ''' <summary>Cells(r, c) / Rows(n) / Columns(n or "A"); set assigns the cell's Value.</summary>
        Default Public Property Item(RowIndex As Object, Optional ColumnIndex As Object = Nothing) As Object
            Get
                Select Case mKind
                    Case RangeKind.Rows
                        Dim r = R1 + CInt(RowIndex) - 1
                        Return New Range(mWs, r, C1, r, C2)
                    Case RangeKind.Columns
                        If TypeOf RowIndex Is String AndAlso Not IsNumeric(RowIndex) Then
                            Dim s = CStr(RowIndex)
                            Dim rc = Make(mWs, If(s.Contains(":"), s, s & ":" & s), Nothing)
                            Return New Range(mWs, R1, rc.C1, R2, rc.C2)
                        End If
                        Dim c = C1 + CInt(RowIndex) - 1
                        Return New Range(mWs, R1, c, R2, c)
                    Case Else
                        If ColumnIndex Is Nothing Then
                            Dim i = CInt(RowIndex) - 1, w = C2 - C1 + 1
                            Return New Range(mWs, R1 + i \ w, C1 + i Mod w, R1 + i \ w, C1 + i Mod w)
                        End If
                        Dim r = R1 + CInt(RowIndex) - 1, c = C1 + ColumnNumber(ColumnIndex) - 1
                        Return New Range(mWs, r, c, r, c)
                End Select
            End Get
            Set(value As Object)
                DirectCast(Item(RowIndex, ColumnIndex), Range).Value = value
            End Set
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(mWs, R1, C1, R2, C2)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(mWs, R1, C1, R2, C2, RangeKind.Rows)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(mWs, R1, C1, R2, C2, RangeKind.Columns)
            End Get
        End Property

        Public ReadOnly Property EntireRow As Range
            Get
                Return New Range(mWs, R1, 1, R2, Worksheet.MaxCols, RangeKind.Rows)
            End Get
        End Property

        Public ReadOnly Property EntireColumn As Range
            Get
                Return New Range(mWs, 1, C1, Worksheet.MaxRows, C2, RangeKind.Columns)
            End Get
        End Property

        Public ReadOnly Property Offset(Optional RowOffset As Object = 0, Optional ColumnOffset As Object = 0) As Range
            Get
                Return New Range(mWs, R1 + CInt(RowOffset), C1 + CInt(ColumnOffset), R2 + CInt(RowOffset), C2 + CInt(ColumnOffset))
            End Get
        End Property

        Public ReadOnly Property Resize(Optional RowSize As Object = Nothing, Optional ColumnSize As Object = Nothing) As Range
            Get
                Return New Range(mWs, R1, C1, If(RowSize Is Nothing, R2, R1 + CInt(RowSize) - 1), If(ColumnSize Is Nothing, C2, C1 + CInt(ColumnSize) - 1))
            End Get
        End Property

        Public ReadOnly Property Row As Integer
            Get
                Return R1
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return C1
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Select Case mKind
                    Case RangeKind.Rows : Return R2 - R1 + 1
                    Case RangeKind.Columns : Return C2 - C1 + 1
                    ' Capped at Integer.MaxValue, so Cells.Count on a whole sheet returns that
                    ' cap; Excel raises an overflow error there and offers CountLarge instead.
                    Case Else : Return CInt(Math.Min(CLng(R2 - R1 + 1) * (C2 - C1 + 1), Integer.MaxValue))
                End Select
            End Get
        End Property

        Public ReadOnly Property Worksheet As Worksheet
            Get
                Return mWs
            End Get
        End Property

        Public ReadOnly Property Parent As Object
            Get
                Return mWs
            End Get
        End Property

        Public ReadOnly Property Application As Application
            Get
                Return mWs.Application
            End Get
        End Property

        ''' <summary>Ctrl+arrow: to the edge of the current block of filled cells, or to the next filled cell.</summary>
        Public ReadOnly Property [End](Direction As XlDirection) As Range
            Get
                Dim dr = 0, dc = 0
                Select Case Direction
                    Case XlDirection.xlDown : dr = 1
                    Case XlDirection.xlUp : dr = -1
                    Case XlDirection.xlToRight : dc = 1
                    Case XlDirection.xlToLeft : dc = -1
                End Select
                Dim intLastR = mWs.LastRow(), intLastC = mWs.LastCol()
                Dim InSheet = Function(r As Integer, c As Integer) r >= 1 AndAlso c >= 1 AndAlso r <= Worksheet.MaxRows AndAlso c <= Worksheet.MaxCols
                Dim r0 = R1, c0 = C1
                If Not InSheet(r0 + dr, c0 + dc) Then Return New Range(mWs, r0, c0, r0, c0)
                If mWs.HasContent(r0, c0) AndAlso mWs.HasContent(r0 + dr, c0 + dc) Then
                    Do While InSheet(r0 + dr, c0 + dc) AndAlso mWs.HasContent(r0 + dr, c0 + dc)
                        r0 += dr : c0 += dc
                    Loop
                Else
                    r0 += dr : c0 += dc
                    Do While Not mWs.HasContent(r0, c0) AndAlso InSheet(r0 + dr, c0 + dc)
                        If (dr > 0 AndAlso r0 > intLastR) Then r0 = Worksheet.MaxRows : Exit Do
                        If (dc > 0 AndAlso c0 > intLastC) Then c0 = Worksheet.MaxCols : Exit Do
                        r0 += dr : c0 += dc
                    Loop
                End If
                Return New Range(mWs, r0, c0, r0, c0)
            End Get
        End Property

        Public Function SpecialCells(Type As XlCellType, Optional Value As Object = Nothing) As Range
            If Type <> XlCellType.xlCellTypeLastCell Then Throw New NotSupportedException("SpecialCells: only xlCellTypeLastCell is supported by the stand-in.")
            Return New Range(mWs, mWs.LastRow(), mWs.LastCol(), mWs.LastRow(), mWs.LastCol())
        End Function

        Public Function [Select]() As Object
            ' The sheet is activated first, so a range on another sheet can be selected; Excel
            ' refuses Select on a sheet that is not active with a runtime error.
            mWs.Activate()
            mWs.mSelection = New Range(mWs, R1, C1, R2, C2)
            mWs.Application.RaiseSelectionChange(mWs, mWs.mSelection)
            Return True
        End Function

        Public Function Activate() As Object
            ' Same as Select here; in Excel, activating one cell inside the current selection
            ' moves the active cell and keeps the selection.
            Return [Select]()
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim lst As New List(Of Range)
            Select Case mKind
                Case RangeKind.Rows
                    For r = R1 To R2 : lst.Add(New Range(mWs, r, C1, r, C2)) : Next
                Case RangeKind.Columns
                    For c = C1 To C2 : lst.Add(New Range(mWs, R1, c, R2, c)) : Next
                Case Else
                    For r = R1 To R2
                        For c = C1 To C2 : lst.Add(New Range(mWs, r, c, r, c)) : Next
                    Next
            End Select
            Return lst.GetEnumerator()
        End Function
#End Region

#Region " Contents "
        Public Property Value As Object
            Get
                If R1 = R2 AndAlso C1 = C2 Then Return mWs.ValueOf(R1, C1)
                Dim arr = Array.CreateInstance(GetType(Object), {R2 - R1 + 1, C2 - C1 + 1}, {1, 1})
                For r = R1 To R2
                    For c = C1 To C2 : arr.SetValue(mWs.ValueOf(r, c), r - R1 + 1, c - C1 + 1) : Next
                Next
                Return arr
            End Get
            Set(value As Object)
                If value Is Nothing AndAlso (R1 <> R2 OrElse C1 <> C2) Then ClearContents() : Exit Property
                Dim arr = TryCast(value, Array)
                For r = R1 To R2
                    For c = C1 To C2
                        ' A one-dimensional array is not spread: the whole array goes to WriteCell
                        ' for each cell, where Excel lays its items across a row; a 2-D array
                        ' smaller than the range makes GetValue throw, where Excel fills the extra
                        ' cells with #N/A.
                        If arr IsNot Nothing AndAlso arr.Rank = 2 Then
                            mWs.WriteCell(r, c, arr.GetValue(arr.GetLowerBound(0) + r - R1, arr.GetLowerBound(1) + c - C1), False)
                        Else
                            mWs.WriteCell(r, c, value, False)
                        End If
                    Next
                Next
            End Set
        End Property

        Public Property Value2 As Object
            Get
                ' Same as Value here; Excel's Value2 gives dates and currency as plain Doubles.
                Return Value
            End Get
            Set(value As Object)
                Me.Value = value
            End Set
        End Property

        ''' <summary>What the cell shows: the value formatted by its NumberFormat.</summary>
        Public ReadOnly Property Text As Object
            Get
                ' Reads the top-left cell only and never shows ####; Excel gives Null when the
                ' cells' texts differ and shows #### for numbers too wide for the column.
                Return FormulaEngine.FormatText(mWs.ValueOf(R1, C1), mWs.EffFmt(R1, C1).NumberFormat)
            End Get
        End Property

        Public Property Formula As Object
            Get
                ' Only the top-left cell is read; for several cells Excel returns an array of
                ' their formulas.
                Dim cl = mWs.GetCell(R1, C1)
                If cl Is Nothing Then Return ""
                If cl.Formula IsNot Nothing Then Return cl.Formula
                Return FormulaEngine.Invariant(cl.Value)
            End Get
            Set(value As Object)
                If TypeOf value Is String AndAlso CStr(value).StartsWith("=") AndAlso (R1 <> R2 OrElse C1 <> C2) Then
                    FormulaR1C1 = FormulaEngine.ToR1C1(CStr(value), R1, C1)
                Else
                    For r = R1 To R2
                        For c = C1 To C2 : mWs.WriteCell(r, c, value, False) : Next
                    Next
                End If
            End Set
        End Property

        Public Property FormulaR1C1 As Object
            Get
                Dim f = Formula
                Return If(CStr(f).StartsWith("="), FormulaEngine.ToR1C1(CStr(f), R1, C1), f)
            End Get
            Set(value As Object)
                For r = R1 To R2
                    For c = C1 To C2 : mWs.WriteCell(r, c, value, True) : Next
                Next
            End Set
        End Property

        Public Sub ClearContents()
            For Each kv In mWs.mCells
                Dim r = Worksheet.RowOf(kv.Key), c = Worksheet.ColOf(kv.Key)
                If r >= R1 AndAlso r <= R2 AndAlso c >= C1 AndAlso c <= C2 Then kv.Value.Value = Nothing : kv.Value.Formula = Nothing
            Next
            mWs.Parent.Saved = False
        End Sub

        Public Sub Clear()
            For Each k In mWs.mCells.Keys.ToList()
                Dim r = Worksheet.RowOf(k), c = Worksheet.ColOf(k)
                If r >= R1 AndAlso r <= R2 AndAlso c >= C1 AndAlso c <= C2 Then mWs.mCells.Remove(k)
            Next
            mWs.Parent.Saved = False
        End Sub

        Private Function IsVertical(Shift As Object, blnDefault As Boolean) As Boolean
            If Shift Is Nothing Then
                If C1 = 1 AndAlso C2 = Worksheet.MaxCols Then Return True
                If R1 = 1 AndAlso R2 = Worksheet.MaxRows Then Return False
                Return blnDefault
            End If
            Dim i = CInt(Shift)
            Return i = XlDirection.xlDown OrElse i = XlDirection.xlUp
        End Function

        Public Function Insert(Optional Shift As Object = Nothing, Optional CopyOrigin As Object = Nothing) As Object
            ' With Shift omitted a partial range always moves vertically, both here and in Delete,
            ' and CopyOrigin is ignored; Excel chooses the direction from the range's shape and by
            ' default gives inserted cells the format of the cells above or to the left.
            mWs.ShiftCells(R1, C1, R2, C2, IsVertical(Shift, True), True)
            Return True
        End Function

        Public Function Delete(Optional Shift As Object = Nothing) As Object
            mWs.ShiftCells(R1, C1, R2, C2, IsVertical(Shift, True), False)
            Return True
        End Function
#End Region

#Region " Formatting "
        Friend Function Fmt0() As Fmt
            Return mWs.EffFmt(R1, C1)
        End Function

        Friend Sub SetFmt(act As Action(Of Fmt))
            mWs.ApplyFmt(R1, C1, R2, C2, act)
        End Sub

        ''' <summary>Sets border edges: 0 = every edge of every cell, else an XlBordersIndex.</summary>
        Friend Sub SetEdges(intIndex As Integer, act As Action(Of Fmt, Integer))
            If intIndex = 0 Then
                SetFmt(Sub(f)
                           For e = 0 To 3 : act(f, e) : Next
                       End Sub)
                Exit Sub
            End If
            For r = R1 To R2
                For c = C1 To C2
                    Dim lst As New List(Of Integer)
                    Select Case intIndex
                        Case XlBordersIndex.xlEdgeLeft : If c = C1 Then lst.Add(0)
                        Case XlBordersIndex.xlEdgeTop : If r = R1 Then lst.Add(1)
                        Case XlBordersIndex.xlEdgeBottom : If r = R2 Then lst.Add(2)
                        Case XlBordersIndex.xlEdgeRight : If c = C2 Then lst.Add(3)
                        Case XlBordersIndex.xlInsideVertical
                            If c > C1 Then lst.Add(0)
                            If c < C2 Then lst.Add(3)
                        Case XlBordersIndex.xlInsideHorizontal
                            If r > R1 Then lst.Add(1)
                            If r < R2 Then lst.Add(2)
                    End Select
                    If lst.Count = 0 Then Continue For
                    Dim f = mWs.GetOrCreate(r, c).F
                    For Each e In lst : act(f, e) : Next
                Next
            Next
            mWs.Parent.Saved = False
        End Sub

        Public Property NumberFormat As Object
            Get
                ' NumberFormat and the other formatting getters here read only the top-left cell
                ' through Fmt0; Excel returns Null when the cells of the range differ.
                Return Fmt0().NumberFormat
            End Get
            Set(value As Object)
                SetFmt(Sub(f) f.NumberFormat = CStr(value))
            End Set
        End Property

        Public Property HorizontalAlignment As Object
            Get
                Return Fmt0().HorizontalAlignment
            End Get
            Set(value As Object)
                SetFmt(Sub(f) f.HorizontalAlignment = CInt(value))
            End Set
        End Property

        Public Property VerticalAlignment As Object
            Get
                Return Fmt0().VerticalAlignment
            End Get
            Set(value As Object)
                SetFmt(Sub(f) f.VerticalAlignment = CInt(value))
            End Set
        End Property

        Public Property WrapText As Object
            Get
                Return Fmt0().WrapText
            End Get
            Set(value As Object)
                SetFmt(Sub(f) f.WrapText = CBool(value))
            End Set
        End Property

        Public Property Locked As Object
            Get
                Return Fmt0().Locked
            End Get
            Set(value As Object)
                SetFmt(Sub(f) f.Locked = CBool(value))
            End Set
        End Property

        Public Property RowHeight As Object
            Get
                Dim d As Double
                ' 15 and 8.43 are fixed defaults here and only the first row or column is read; in
                ' Excel the default size follows the standard font, and Null comes back when the
                ' sizes differ.
                Return If(mWs.mRowHeights.TryGetValue(R1, d), d, 15.0)
            End Get
            Set(value As Object)
                For r = R1 To R2 : mWs.mRowHeights(r) = CDbl(value) : Next
                mWs.Parent.Saved = False
            End Set
        End Property

        Public Property ColumnWidth As Object
            Get
                Dim d As Double
                Return If(mWs.mColWidths.TryGetValue(C1, d), d, 8.43)
            End Get
            Set(value As Object)
                For c = C1 To C2 : mWs.mColWidths(c) = CDbl(value) : Next
                mWs.Parent.Saved = False
            End Set
        End Property

        ''' <summary>Column widths to the longest text shown in them; rows keep their height.</summary>
        Public Function AutoFit() As Object
            For c = C1 To Math.Min(C2, mWs.LastCol())
                Dim intLen = 0
                For r = R1 To Math.Min(R2, mWs.LastRow())
                    If mWs.GetCell(r, c) IsNot Nothing Then intLen = Math.Max(intLen, CStr(New Range(mWs, r, c, r, c).Text).Length)
                Next
                ' The width is the length of the longest shown text plus one character, not
                ' measured with the font as Excel does.
                If intLen > 0 Then mWs.mColWidths(c) = intLen + 1 Else mWs.mColWidths.Remove(c)
            Next
            Return True
        End Function

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property

        Public ReadOnly Property Interior As Interior
            Get
                Return New Interior(Me)
            End Get
        End Property

        Public ReadOnly Property Borders As Borders
            Get
                Return New Borders(Me)
            End Get
        End Property

        ''' <summary>
        ''' ColorIndex is taken but ignored here; Excel applies it to the four edges.
        ''' </summary>
        Public Function BorderAround(Optional LineStyle As Object = Nothing, Optional Weight As Object = Nothing, Optional ColorIndex As Object = Nothing, Optional Color As Object = Nothing) As Object
            For Each i In {XlBordersIndex.xlEdgeLeft, XlBordersIndex.xlEdgeTop, XlBordersIndex.xlEdgeBottom, XlBordersIndex.xlEdgeRight}
                Dim b = Borders(i)
                b.LineStyle = If(LineStyle, XlLineStyle.xlContinuous)
                If Weight IsNot Nothing Then b.Weight = Weight
                If Color IsNot Nothing Then b.Color = Color
            Next
            Return True
        End Function
#End Region

    End Class

    Public Class Font
        Private ReadOnly mR As Range

        Friend Sub New(r As Range)
            mR = r
        End Sub

        Public Property Bold As Object
            Get
                Return mR.Fmt0().FontBold
            End Get
            Set(value As Object)
                mR.SetFmt(Sub(f) f.FontBold = CBool(value))
            End Set
        End Property

        Public Property Italic As Object
            Get
                Return mR.Fmt0().FontItalic
            End Get
            Set(value As Object)
                mR.SetFmt(Sub(f) f.FontItalic = CBool(value))
            End Set
        End Property

        ''' <summary>XlUnderlineStyle: -4142 none, 2 single (True is taken as single).</summary>
        Public Property Underline As Object
            Get
                Return mR.Fmt0().FontUnderline
            End Get
            Set(value As Object)
                Dim i = If(TypeOf value Is Boolean, If(CBool(value), 2, Constants.xlNone), CInt(value))
                mR.SetFmt(Sub(f) f.FontUnderline = i)
            End Set
        End Property

        Public Property Size As Object
            Get
                Return mR.Fmt0().FontSize
            End Get
            Set(value As Object)
                mR.SetFmt(Sub(f) f.FontSize = CDbl(value))
            End Set
        End Property

        Public Property Name As Object
            Get
                Return mR.Fmt0().FontName
            End Get
            Set(value As Object)
                mR.SetFmt(Sub(f) f.FontName = CStr(value))
            End Set
        End Property

        Public Property Color As Object
            Get
                Return mR.Fmt0().FontColor
            End Get
            Set(value As Object)
                mR.SetFmt(Sub(f) f.FontColor = CInt(value))
            End Set
        End Property

        Public Property ColorIndex As Object
            Get
                Return mR.Fmt0().FontColorIndex
            End Get
            Set(value As Object)
                mR.SetFmt(Sub(f) f.FontColorIndex = CInt(value))
            End Set
        End Property
    End Class

    Public Class Interior
        Private ReadOnly mR As Range

        Friend Sub New(r As Range)
            mR = r
        End Sub

        Public Property Color As Object
            Get
                Return mR.Fmt0().InteriorColor
            End Get
            Set(value As Object)
                mR.SetFmt(Sub(f) f.InteriorColor = CInt(value))
            End Set
        End Property

        Public Property ColorIndex As Object
            Get
                Return mR.Fmt0().InteriorColorIndex
            End Get
            Set(value As Object)
                mR.SetFmt(Sub(f) f.InteriorColorIndex = CInt(value))
            End Set
        End Property
    End Class

    Public Class Borders
        Private ReadOnly mR As Range

        Friend Sub New(r As Range)
            mR = r
        End Sub

        Default Public ReadOnly Property Item(Index As XlBordersIndex) As Border
            Get
                Return New Border(mR, Index)
            End Get
        End Property

        Public Property LineStyle As Object
            Get
                Return New Border(mR, 0).LineStyle
            End Get
            Set(value As Object)
                Call New Border(mR, 0).SetLineStyle(value)
            End Set
        End Property

        Public Property Weight As Object
            Get
                Return New Border(mR, 0).Weight
            End Get
            Set(value As Object)
                Call New Border(mR, 0).SetWeight(value)
            End Set
        End Property

        Public Property Color As Object
            Get
                Return New Border(mR, 0).Color
            End Get
            Set(value As Object)
                Call New Border(mR, 0).SetColor(value)
            End Set
        End Property
    End Class

    Public Class Border
        Private ReadOnly mR As Range
        Private ReadOnly mintIndex As Integer

        Friend Sub New(r As Range, intIndex As Integer)
            mR = r : mintIndex = intIndex
        End Sub

        Private Function Edge() As Integer
            Select Case mintIndex
                Case XlBordersIndex.xlEdgeLeft : Return 0
                Case XlBordersIndex.xlEdgeTop, XlBordersIndex.xlInsideHorizontal : Return 1
                Case XlBordersIndex.xlEdgeBottom : Return 2
                Case Else : Return 3
            End Select
        End Function

        Friend Sub SetLineStyle(value As Object)
            mR.SetEdges(mintIndex, Sub(f, e) f.Border(e) = CInt(value))
        End Sub

        Friend Sub SetWeight(value As Object)
            mR.SetEdges(mintIndex, Sub(f, e)
                                       f.BorderWeight(e) = CInt(value)
                                       If f.Border(e) = XlLineStyle.xlLineStyleNone Then f.Border(e) = XlLineStyle.xlContinuous
                                   End Sub)
        End Sub

        Friend Sub SetColor(value As Object)
            ' One BorderColor is stored per cell, so coloring one edge recolors every edge of the
            ' affected cells; Excel keeps a color for each edge.
            mR.SetEdges(mintIndex, Sub(f, e) f.BorderColor = CInt(value))
        End Sub

        Public Property LineStyle As Object
            Get
                Return mR.Fmt0().Border(Edge())
            End Get
            Set(value As Object)
                SetLineStyle(value)
            End Set
        End Property

        Public Property Weight As Object
            Get
                Return mR.Fmt0().BorderWeight(Edge())
            End Get
            Set(value As Object)
                SetWeight(value)
            End Set
        End Property

        Public Property Color As Object
            Get
                Return mR.Fmt0().BorderColor
            End Get
            Set(value As Object)
                SetColor(value)
            End Set
        End Property

    End Class

End Namespace
