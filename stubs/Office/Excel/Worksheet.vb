' Stand-in for the host's types (Microsoft.Office.Interop.Excel): Worksheet, its page setup and the in-memory cells behind every Range.
Imports System.Globalization

Namespace Microsoft.Office.Interop.Excel

    ''' <summary>Formatting of one cell (also used for whole-row, whole-column and sheet defaults).</summary>
    Friend Class Fmt
        Public NumberFormat As String = "General"
        Public HorizontalAlignment As Integer = Constants.xlGeneral
        Public VerticalAlignment As Integer = Constants.xlBottom
        Public WrapText As Boolean
        Public Locked As Boolean = True
        Public FontName As String = "Calibri"
        Public FontSize As Double = 11
        Public FontBold As Boolean
        Public FontItalic As Boolean
        Public FontUnderline As Integer = Constants.xlNone
        Public FontColor As Integer
        Public FontColorIndex As Integer = Constants.xlAutomatic
        Public InteriorColor As Integer = &HFFFFFF
        Public InteriorColorIndex As Integer = Constants.xlNone
        ''' <summary>Line style per edge: left, top, bottom, right.</summary>
        Public Border As Integer() = {XlLineStyle.xlLineStyleNone, XlLineStyle.xlLineStyleNone, XlLineStyle.xlLineStyleNone, XlLineStyle.xlLineStyleNone}
        Public BorderWeight As Integer() = {XlBorderWeight.xlThin, XlBorderWeight.xlThin, XlBorderWeight.xlThin, XlBorderWeight.xlThin}
        Public BorderColor As Integer

        Public Function Clone() As Fmt
            Dim f = DirectCast(MemberwiseClone(), Fmt)
            f.Border = CType(Border.Clone(), Integer())
            f.BorderWeight = CType(BorderWeight.Clone(), Integer())
            Return f
        End Function
    End Class

    Friend Class Cell
        Public Value As Object
        Public Formula As String
        Public F As Fmt
    End Class

    ''' <summary>Page setup values, kept and saved; printing itself is only recorded.</summary>
    Public Class PageSetup
        Public Property Orientation As XlPageOrientation = XlPageOrientation.xlPortrait
        Public Property Zoom As Object = 100
        Public Property FitToPagesWide As Object = 1
        Public Property FitToPagesTall As Object = 1
        ''' <summary>
        ''' A4 is fixed here, while in Excel the default paper size comes from the printer and
        ''' locale.
        ''' </summary>
        Public Property PaperSize As Object = CInt(XlPaperSize.xlPaperA4)
        Public Property PrintArea As String = ""
        Public Property PrintTitleRows As String = ""
        Public Property PrintTitleColumns As String = ""
        Public Property PrintGridlines As Boolean
        Public Property CenterHorizontally As Boolean
        Public Property CenterVertically As Boolean
        Public Property LeftMargin As Double = 50.4
        Public Property RightMargin As Double = 50.4
        Public Property TopMargin As Double = 54
        Public Property BottomMargin As Double = 54
        Public Property HeaderMargin As Double = 21.6
        Public Property FooterMargin As Double = 21.6
        Public Property LeftHeader As String = ""
        Public Property CenterHeader As String = ""
        Public Property RightHeader As String = ""
        Public Property LeftFooter As String = ""
        Public Property CenterFooter As String = ""
        Public Property RightFooter As String = ""
    End Class

    Public Class Worksheet

        Friend Const MaxRows As Integer = 1048576
        Friend Const MaxCols As Integer = 16384

#Region " Storage "
        Friend mCells As New Dictionary(Of Long, Cell)
        Friend mRowFmt As New Dictionary(Of Integer, Fmt)
        Friend mColFmt As New Dictionary(Of Integer, Fmt)
        Friend mDefFmt As New Fmt
        Friend mRowHeights As New Dictionary(Of Integer, Double)
        Friend mColWidths As New Dictionary(Of Integer, Double)
        Friend mSelection As Range
        Friend mstrPasswordHash As String = ""
        Friend mblnProtected As Boolean
        Friend mblnAllowInsertingRows As Boolean
        Friend mblnAllowDeletingRows As Boolean
        Private mstrName As String
        Private ReadOnly mwbParent As Workbook
        Private ReadOnly mPageSetup As New PageSetup

        Friend Sub New(wb As Workbook, strName As String)
            mwbParent = wb
            mstrName = strName
            mSelection = New Range(Me, 1, 1, 1, 1)
        End Sub

        Friend Shared Function Key(r As Integer, c As Integer) As Long
            Return CLng(r) * 100000L + c
        End Function

        Friend Function GetCell(r As Integer, c As Integer) As Cell
            Dim cl As Cell = Nothing
            mCells.TryGetValue(Key(r, c), cl)
            Return cl
        End Function

        Friend Function EffFmt(r As Integer, c As Integer) As Fmt
            Dim cl = GetCell(r, c)
            If cl IsNot Nothing Then Return cl.F
            Dim f As Fmt = Nothing
            If mRowFmt.TryGetValue(r, f) Then Return f
            If mColFmt.TryGetValue(c, f) Then Return f
            Return mDefFmt
        End Function

        Friend Function GetOrCreate(r As Integer, c As Integer) As Cell
            Dim cl = GetCell(r, c)
            If cl Is Nothing Then
                cl = New Cell With {.F = EffFmt(r, c).Clone()}
                mCells(Key(r, c)) = cl
            End If
            Return cl
        End Function

        Friend Shared Function RowOf(k As Long) As Integer
            Return CInt(k \ 100000L)
        End Function

        Friend Shared Function ColOf(k As Long) As Integer
            Return CInt(k Mod 100000L)
        End Function

        Friend Function HasContent(r As Integer, c As Integer) As Boolean
            Dim cl = GetCell(r, c)
            Return cl IsNot Nothing AndAlso (cl.Formula IsNot Nothing OrElse (cl.Value IsNot Nothing AndAlso Not "".Equals(cl.Value)))
        End Function

        ''' <summary>The value of a cell, a formula being evaluated.</summary>
        Friend Function ValueOf(r As Integer, c As Integer, Optional intDepth As Integer = 0) As Object
            Dim cl = GetCell(r, c)
            If cl Is Nothing Then Return Nothing
            If cl.Formula Is Nothing Then Return cl.Value
            Return FormulaEngine.Evaluate(Me, cl.Formula, intDepth + 1)
        End Function

        ''' <summary>Writes a cell as Excel does: apostrophe = text, = formula, numbers and TRUE/FALSE converted.</summary>
        Friend Sub WriteCell(r As Integer, c As Integer, v As Object, blnR1C1 As Boolean)
            If mblnProtected AndAlso EffFmt(r, c).Locked Then
                Throw New System.Runtime.InteropServices.COMException("The cell or chart you're trying to change is on a protected sheet.", &H800A03EC)
            End If
            Dim cl = GetOrCreate(r, c)
            If TypeOf v Is Range Then v = DirectCast(v, Range).Value
            cl.Formula = Nothing
            Dim d As Double
            If v Is Nothing OrElse IsDBNull(v) Then
                cl.Value = Nothing
            ElseIf TypeOf v Is String Then
                Dim s = CStr(v)
                If s.StartsWith("'") Then
                    cl.Value = s.Substring(1)
                ElseIf s.Length > 1 AndAlso s.StartsWith("=") Then
                    cl.Formula = If(blnR1C1, FormulaEngine.FromR1C1(s, r, c), s)
                ElseIf s = "" Then
                    cl.Value = Nothing
                ElseIf cl.F.NumberFormat = "@" Then
                    cl.Value = s
                ElseIf Double.TryParse(s, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.CurrentCulture, d) AndAlso Not Double.IsNaN(d) AndAlso Not Double.IsInfinity(d) Then
                    cl.Value = d
                ElseIf s.Equals("TRUE", StringComparison.OrdinalIgnoreCase) OrElse s.Equals("FALSE", StringComparison.OrdinalIgnoreCase) Then
                    cl.Value = s.Equals("TRUE", StringComparison.OrdinalIgnoreCase)
                Else
                    cl.Value = s
                End If
            ElseIf TypeOf v Is Boolean OrElse TypeOf v Is Date Then
                cl.Value = v
            ElseIf IsNumeric(v) Then
                cl.Value = CDbl(v)
            Else
                cl.Value = v.ToString()
            End If
            mwbParent.Saved = False
            mwbParent.Application.RaiseSheetChange(Me, New Range(Me, r, c, r, c))
        End Sub

        ''' <summary>Formatting applied to a block: whole sheet, whole rows and whole columns keep a style for cells made later.</summary>
        Friend Sub ApplyFmt(r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer, act As Action(Of Fmt))
            Dim blnAllCols = (c1 = 1 AndAlso c2 = MaxCols), blnAllRows = (r1 = 1 AndAlso r2 = MaxRows)
            If blnAllCols OrElse blnAllRows Then
                If blnAllCols AndAlso blnAllRows Then act(mDefFmt)
                If blnAllCols Then
                    For r = r1 To Math.Min(r2, MaxRows)
                        If blnAllRows AndAlso Not mRowFmt.ContainsKey(r) Then Continue For
                        If Not mRowFmt.ContainsKey(r) Then mRowFmt(r) = EffFmt(r, 0).Clone()
                        act(mRowFmt(r))
                    Next
                End If
                If blnAllRows Then
                    For c = c1 To c2
                        If blnAllCols AndAlso Not mColFmt.ContainsKey(c) Then Continue For
                        If Not mColFmt.ContainsKey(c) Then mColFmt(c) = mDefFmt.Clone()
                        act(mColFmt(c))
                    Next
                End If
                For Each kv In mCells
                    Dim r = RowOf(kv.Key), c = ColOf(kv.Key)
                    If r >= r1 AndAlso r <= r2 AndAlso c >= c1 AndAlso c <= c2 Then act(kv.Value.F)
                Next
            Else
                For r = r1 To r2
                    For c = c1 To c2
                        act(GetOrCreate(r, c).F)
                    Next
                Next
            End If
            mwbParent.Saved = False
        End Sub

        Friend Function LastRow() As Integer
            Return If(mCells.Count = 0, 1, mCells.Keys.Max(Function(k) RowOf(k)))
        End Function

        Friend Function LastCol() As Integer
            Return If(mCells.Count = 0, 1, mCells.Keys.Max(Function(k) ColOf(k)))
        End Function

        ''' <summary>Inserts (or deletes) the block r1:r2 x c1:c2, moving cells down/up (blnVertical) or right/left.</summary>
        Friend Sub ShiftCells(r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer, blnVertical As Boolean, blnInsert As Boolean)
            ' The row flags also decide column shifts (blnVertical False) in this stub, while
            ' Excel checks AllowInsertingColumns and AllowDeletingColumns for those.
            If mblnProtected AndAlso Not If(blnInsert, mblnAllowInsertingRows, mblnAllowDeletingRows) Then
                Throw New System.Runtime.InteropServices.COMException("The cell or chart you're trying to change is on a protected sheet.", &H800A03EC)
            End If
            Dim intStart = If(blnVertical, r1, c1)
            Dim n = If(blnVertical, r2 - r1 + 1, c2 - c1 + 1)
            ' Maps a row (vertical) or column position; -1 = deleted.
            Dim Move = Function(p As Integer) As Integer
                           If blnInsert Then Return If(p >= intStart, p + n, p)
                           If p > intStart + n - 1 Then Return p - n
                           Return If(p >= intStart, -1, p)
                       End Function
            Dim dctNew As New Dictionary(Of Long, Cell)
            For Each kv In mCells
                Dim r = RowOf(kv.Key), c = ColOf(kv.Key)
                Dim blnInBand = If(blnVertical, c >= c1 AndAlso c <= c2, r >= r1 AndAlso r <= r2)
                If blnInBand Then
                    If blnVertical Then r = Move(r) Else c = Move(c)
                End If
                ' Cells pushed past the last row or column are dropped silently, whereas Excel
                ' refuses the insert with an error when nonblank cells would be shifted off the
                ' sheet.
                If r > 0 AndAlso c > 0 AndAlso r <= MaxRows AndAlso c <= MaxCols Then dctNew(Key(r, c)) = kv.Value
            Next
            mCells = dctNew
            Dim blnWhole = If(blnVertical, c1 = 1 AndAlso c2 = MaxCols, r1 = 1 AndAlso r2 = MaxRows)
            If blnWhole Then
                If blnVertical Then
                    mRowFmt = ShiftKeys(mRowFmt, Move) : mRowHeights = ShiftKeys(mRowHeights, Move)
                Else
                    mColFmt = ShiftKeys(mColFmt, Move) : mColWidths = ShiftKeys(mColWidths, Move)
                End If
            End If
            ' Inserted cells take the format of the row above (or the column to the left), as Excel does.
            If blnInsert AndAlso intStart > 1 Then
                For Each kv In mCells.ToList()
                    Dim r = RowOf(kv.Key), c = ColOf(kv.Key)
                    If blnVertical AndAlso r = r1 - 1 AndAlso c >= c1 AndAlso c <= c2 Then
                        For rr = r1 To r2 : mCells(Key(rr, c)) = New Cell With {.F = kv.Value.F.Clone()} : Next
                    ElseIf Not blnVertical AndAlso c = c1 - 1 AndAlso r >= r1 AndAlso r <= r2 Then
                        For cc = c1 To c2 : mCells(Key(r, cc)) = New Cell With {.F = kv.Value.F.Clone()} : Next
                    End If
                Next
            End If
            For Each cl In mCells.Values
                If cl.Formula IsNot Nothing Then cl.Formula = FormulaEngine.ShiftRefs(cl.Formula, blnVertical, If(blnVertical, c1, r1), If(blnVertical, c2, r2), Move, intStart)
            Next
            mwbParent.Saved = False
        End Sub

        Private Shared Function ShiftKeys(Of T)(d As Dictionary(Of Integer, T), Move As Func(Of Integer, Integer)) As Dictionary(Of Integer, T)
            Dim dn As New Dictionary(Of Integer, T)
            For Each kv In d
                Dim p = Move(kv.Key)
                If p > 0 Then dn(p) = kv.Value
            Next
            Return dn
        End Function
#End Region

#Region " Public members "
        Public ReadOnly Property Parent As Workbook
            Get
                Return mwbParent
            End Get
        End Property

        Public ReadOnly Property Application As Application
            Get
                Return mwbParent.Application
            End Get
        End Property

        Public Property Name As String
            Get
                Return mstrName
            End Get
            Set(value As String)
                ' Only duplicates are rejected here, while Excel also refuses empty names, names
                ' longer than 31 characters and the characters : \ / ? * [ ].
                If mwbParent.mSheets.Any(Function(s) s IsNot Me AndAlso String.Equals(s.Name, value, StringComparison.OrdinalIgnoreCase)) Then
                    Throw New System.Runtime.InteropServices.COMException("That name is already taken. Try a different one.", &H800A03EC)
                End If
                mstrName = value
                mwbParent.Saved = False
            End Set
        End Property

        Public ReadOnly Property Index As Integer
            Get
                Return mwbParent.mSheets.IndexOf(Me) + 1
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1, MaxRows, MaxCols)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Me, 1, 1, MaxRows, MaxCols, Global.Microsoft.Office.Interop.Excel.Range.RangeKind.Rows)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Me, 1, 1, MaxRows, MaxCols, Global.Microsoft.Office.Interop.Excel.Range.RangeKind.Columns)
            End Get
        End Property

        Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Get
                Return Excel.Range.Make(Me, Cell1, Cell2)
            End Get
        End Property

        Public ReadOnly Property UsedRange As Range
            Get
                If mCells.Count = 0 Then Return New Range(Me, 1, 1, 1, 1)
                Return New Range(Me, mCells.Keys.Min(Function(k) RowOf(k)), mCells.Keys.Min(Function(k) ColOf(k)), LastRow(), LastCol())
            End Get
        End Property

        Public ReadOnly Property PageSetup As PageSetup
            Get
                Return mPageSetup
            End Get
        End Property

        Public ReadOnly Property ProtectContents As Boolean
            Get
                Return mblnProtected
            End Get
        End Property

        Public Sub Activate()
            mwbParent.Activate()
            mwbParent.mActive = Me
        End Sub

        ''' <summary>
        ''' Replace is ignored and only the sheet is activated, whereas Excel also selects the sheet
        ''' and, with Replace False, adds it to the current selection of sheets.
        ''' </summary>
        Public Sub [Select](Optional Replace As Object = Nothing)
            Activate()
        End Sub

        Public Sub Delete()
            mwbParent.RemoveSheet(Me)
        End Sub

        Public Sub Protect(Optional Password As Object = Nothing, Optional DrawingObjects As Object = Nothing, Optional Contents As Object = Nothing,
                           Optional Scenarios As Object = Nothing, Optional UserInterfaceOnly As Object = Nothing, Optional AllowFormattingCells As Object = Nothing,
                           Optional AllowFormattingColumns As Object = Nothing, Optional AllowFormattingRows As Object = Nothing, Optional AllowInsertingColumns As Object = Nothing,
                           Optional AllowInsertingRows As Object = Nothing, Optional AllowInsertingHyperlinks As Object = Nothing, Optional AllowDeletingColumns As Object = Nothing,
                           Optional AllowDeletingRows As Object = Nothing, Optional AllowSorting As Object = Nothing, Optional AllowFiltering As Object = Nothing,
                           Optional AllowUsingPivotTables As Object = Nothing)
            If mblnProtected Then Exit Sub
            mblnProtected = (Contents Is Nothing OrElse CBool(Contents))
            mstrPasswordHash = HashOf(Password)
            ' Only AllowInsertingRows and AllowDeletingRows are kept, and UserInterfaceOnly and
            ' the other Allow flags are ignored, so code writing a locked cell still throws,
            ' whereas Excel lets automation changes through when UserInterfaceOnly is True.
            mblnAllowInsertingRows = AllowInsertingRows IsNot Nothing AndAlso CBool(AllowInsertingRows)
            mblnAllowDeletingRows = AllowDeletingRows IsNot Nothing AndAlso CBool(AllowDeletingRows)
        End Sub

        Public Sub Unprotect(Optional Password As Object = Nothing)
            If Not mblnProtected Then Exit Sub
            If HashOf(Password) <> mstrPasswordHash Then
                Throw New System.Runtime.InteropServices.COMException("The password you supplied is not correct.", &H800A03EC)
            End If
            mblnProtected = False
            mstrPasswordHash = ""
        End Sub

        Friend Shared Function HashOf(Password As Object) As String
            Dim s = If(Password Is Nothing, "", CStr(Password))
            If s = "" Then Return ""
            Using sha = Security.Cryptography.SHA256.Create()
                Return BitConverter.ToString(sha.ComputeHash(Text.Encoding.UTF8.GetBytes(s))).Replace("-", "")
            End Using
        End Function

        ''' <summary>
        ''' Nothing is printed and every argument is ignored; only a line naming workbook and sheet
        ''' is added to Application.PrintLog, while Excel sends the pages to a printer or file.
        ''' </summary>
        Public Sub PrintOut(Optional From As Object = Nothing, Optional [To] As Object = Nothing, Optional Copies As Object = Nothing, Optional Preview As Object = Nothing,
                            Optional ActivePrinter As Object = Nothing, Optional PrintToFile As Object = Nothing, Optional Collate As Object = Nothing, Optional PrToFileName As Object = Nothing)
            Application.PrintLog.Add("PrintOut " & mwbParent.Name & "!" & mstrName)
        End Sub

        Public Sub PrintPreview(Optional EnableChanges As Object = Nothing)
            Application.PrintLog.Add("PrintPreview " & mwbParent.Name & "!" & mstrName)
        End Sub
#End Region

    End Class

End Namespace
