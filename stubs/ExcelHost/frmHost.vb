' Stand-in for the host program (Excel with the VSTO runtime): the window with the ribbon's buttons, the active sheet's cells and the status bar.
Imports System.Reflection
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools
Imports Microsoft.Office.Tools.Ribbon

Public Class frmHost
    Inherits Form

    Private Const mcMinRows As Integer = 40
    Private Const mcMinCols As Integer = 21

    Private ReadOnly mxlApp As Excel.Application
    Private ReadOnly mAddIn As AddInBase
    Private ReadOnly mflpRibbon As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True, .Padding = New Padding(4)}
    ''' <summary>
    ''' Read-only grid: unlike Excel, the user cannot type into cells here, so the sheet only
    ''' changes through the add-in's code.
    ''' </summary>
    Private ReadOnly mdgvSheet As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
                                                         .AllowUserToResizeRows = False, .RowHeadersWidth = 50, .BackgroundColor = Color.White}
    Private ReadOnly mssStatus As New StatusStrip
    Private ReadOnly mlblStatusBar As New ToolStripStatusLabel With {.Spring = True, .TextAlign = ContentAlignment.MiddleLeft}
    Private ReadOnly mlblBook As New ToolStripStatusLabel
    ''' <summary>
    ''' Cells are copied into the grid only on this one-second tick and after a button click,
    ''' whereas Excel shows a cell's change at once.
    ''' </summary>
    Private ReadOnly mtmrRefresh As New Timer With {.Interval = 1000}
    Private mfntBold As Font

    Public Sub New(xlApp As Excel.Application, addIn As AddInBase, ribbons As RibbonBase())
        mxlApp = xlApp
        mAddIn = addIn
        Text = "Excel"
        Size = New Size(1200, 800)
        mfntBold = New Font(mdgvSheet.Font, FontStyle.Bold)
        mssStatus.Items.AddRange({mlblStatusBar, mlblBook})
        Controls.Add(mdgvSheet)
        Controls.Add(mflpRibbon)
        Controls.Add(mssStatus)
        For Each rib In ribbons
            ' Every button is laid out in one flowing strip, found by reflection in declaration
            ' order, with no tabs or groups as the Office ribbon has.
            For Each btn In RibbonButtons(rib)
                AddButton(btn)
            Next
        Next
        AddHandler mtmrRefresh.Tick, Sub() RefreshSheet()
        mtmrRefresh.Start()
        RefreshSheet()
    End Sub

#Region " Ribbon "
    ''' <summary>The ribbon's buttons (fields, then properties not already found), in declaration order.</summary>
    Private Shared Function RibbonButtons(rib As RibbonBase) As List(Of RibbonButton)
        Dim lst As New List(Of RibbonButton)
        Const cFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        For Each fi In rib.GetType().GetFields(cFlags)
            If GetType(RibbonButton).IsAssignableFrom(fi.FieldType) Then lst.Add(TryCast(fi.GetValue(rib), RibbonButton))
        Next
        For Each pi In rib.GetType().GetProperties(cFlags)
            If GetType(RibbonButton).IsAssignableFrom(pi.PropertyType) AndAlso pi.GetIndexParameters().Length = 0 Then lst.Add(TryCast(pi.GetValue(rib), RibbonButton))
        Next
        Return lst.Where(Function(b) b IsNot Nothing).Distinct().ToList()
    End Function

    Private Sub AddButton(rb As RibbonButton)
        Dim btn As New Button With {.AutoSize = True, .Name = rb.Name, .Tag = rb}
        Dim Sync = Sub()
                       btn.Text = rb.Label
                       btn.Enabled = rb.Enabled
                       btn.Visible = rb.Visible
                   End Sub
        Sync()
        AddHandler rb.Changed, Sub() Sync()
        AddHandler btn.Click, Sub()
                                  Try
                                      rb.PerformClick()
                                  Catch ex As Exception
                                      MessageBox.Show(ex.ToString(), Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                  End Try
                                  RefreshSheet()
                              End Sub
        If rb.ScreenTip <> "" Then
            Dim tt As New ToolTip
            tt.SetToolTip(btn, rb.ScreenTip)
        End If
        mflpRibbon.Controls.Add(btn)
    End Sub
#End Region

#Region " Sheet "
    ''' <summary>Shows the active sheet's cells (their Text), the workbook and sheet names and the status bar text.</summary>
    Private Sub RefreshSheet()
        Dim ws = TryCast(mxlApp.ActiveSheet, Excel.Worksheet)
        Dim strBook = If(ws Is Nothing, "(no workbook)", mxlApp.ActiveWorkbook.Name & " - " & ws.Name)
        Text = "Excel - " & strBook
        mlblBook.Text = strBook
        mlblStatusBar.Text = If(TypeOf mxlApp.StatusBar Is String, CStr(mxlApp.StatusBar), "Ready")
        If ws Is Nothing Then
            mdgvSheet.Rows.Clear()
            Exit Sub
        End If

        Dim rngLast = ws.Cells.SpecialCells(Excel.XlCellType.xlCellTypeLastCell)
        ' At least 40 rows and 21 columns are shown, one past the last used cell, rather than
        ' Excel's whole sheet.
        Dim intCols = Math.Max(mcMinCols, rngLast.Column + 1), intRows = Math.Max(mcMinRows, rngLast.Row + 1)
        Do While mdgvSheet.Columns.Count < intCols
            Dim c = mdgvSheet.Columns.Add("", ColumnName(mdgvSheet.Columns.Count + 1))
            mdgvSheet.Columns(c).SortMode = DataGridViewColumnSortMode.NotSortable
        Loop
        If mdgvSheet.Rows.Count < intRows Then mdgvSheet.Rows.Add(intRows - mdgvSheet.Rows.Count)

        For c = 1 To mdgvSheet.Columns.Count
            Dim intWidth = CInt(CDbl(DirectCast(ws.Columns(c), Excel.Range).ColumnWidth) * 7 + 5)
            If mdgvSheet.Columns(c - 1).Width <> intWidth Then mdgvSheet.Columns(c - 1).Width = intWidth
        Next
        For r = 1 To mdgvSheet.Rows.Count
            Dim dgr = mdgvSheet.Rows(r - 1)
            If CStr(dgr.HeaderCell.Value) <> CStr(r) Then dgr.HeaderCell.Value = CStr(r)
            Dim intHeight = Math.Max(CInt(CDbl(DirectCast(ws.Rows(r), Excel.Range).RowHeight) * 4 / 3), 18)
            If dgr.Height <> intHeight Then dgr.Height = intHeight
            For c = 1 To mdgvSheet.Columns.Count
                Dim rng = DirectCast(ws.Cells(r, c), Excel.Range)
                Dim dgc = dgr.Cells(c - 1)
                Dim strText = CStr(rng.Text)
                If CStr(dgc.Value) <> strText Then dgc.Value = strText
                Dim blnBold = CBool(rng.Font.Bold)
                If (dgc.Style.Font IsNot Nothing) <> blnBold Then dgc.Style.Font = If(blnBold, mfntBold, Nothing)
                Dim intAlign = CInt(rng.HorizontalAlignment)
                Dim align = If(intAlign = Excel.Constants.xlRight OrElse (intAlign = Excel.Constants.xlGeneral AndAlso TypeOf rng.Value Is Double),
                               DataGridViewContentAlignment.MiddleRight,
                               If(intAlign = Excel.Constants.xlCenter, DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleLeft))
                If dgc.Style.Alignment <> align Then dgc.Style.Alignment = align
            Next
        Next
    End Sub

    Private Shared Function ColumnName(c As Integer) As String
        Dim s = ""
        Do While c > 0
            s = ChrW(65 + (c - 1) Mod 26) & s
            c = (c - 1) \ 26
        Loop
        Return s
    End Function

    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        mtmrRefresh.Stop()
        mAddIn.OnShutdown()
        MyBase.OnFormClosing(e)
    End Sub
#End Region

End Class
