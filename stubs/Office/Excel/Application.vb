' Stand-in for the host's types (Microsoft.Office.Interop.Excel): Application, Workbooks, Window and the built-in dialogs (printing is recorded, not done).
Namespace Microsoft.Office.Interop.Excel

    Public Class Application

        Friend mWorkbooks As New List(Of Workbook)
        Friend mActiveWb As Workbook
        Private mintBookSeq As Integer
        Private mobjStatusBar As Object = False
        Private ReadOnly mWbs As Workbooks
        ''' <summary>
        ''' One Window serves every workbook, so Zoom, gridlines or FreezePanes set while one
        ''' workbook is active still show after another is activated; in Excel each workbook has
        ''' windows of its own.
        ''' </summary>
        Private ReadOnly mWindow As New Window
        Private ReadOnly mDialogs As Dialogs

        Public Event SheetChange(Sh As Object, Target As Range)
        Public Event SheetSelectionChange(Sh As Object, Target As Range)

        Public Sub New()
            mWbs = New Workbooks(Me)
            mDialogs = New Dialogs(Me)
        End Sub

#Region " Internals "
        Friend Function NewWorkbook() As Workbook
            mintBookSeq += 1
            Dim wb As New Workbook(Me, "Book" & mintBookSeq)
            wb.AddSheet()
            wb.Saved = True
            AddWorkbook(wb)
            Return wb
        End Function

        Friend Sub AddWorkbook(wb As Workbook)
            mWorkbooks.Add(wb)
            mActiveWb = wb
        End Sub

        Friend Sub RemoveWorkbook(wb As Workbook)
            mWorkbooks.Remove(wb)
            If mActiveWb Is wb Then mActiveWb = mWorkbooks.LastOrDefault()
        End Sub

        Friend Sub RaiseSheetChange(ws As Worksheet, rng As Range)
            If EnableEvents Then RaiseEvent SheetChange(ws, rng)
        End Sub

        Friend Sub RaiseSelectionChange(ws As Worksheet, rng As Range)
            If EnableEvents Then RaiseEvent SheetSelectionChange(ws, rng)
        End Sub

        Private ReadOnly Property Sheet As Worksheet
            Get
                Return mActiveWb?.mActive
            End Get
        End Property
#End Region

#Region " Workbooks and sheets "
        Public ReadOnly Property Workbooks As Workbooks
            Get
                Return mWbs
            End Get
        End Property

        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return mActiveWb
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Object
            Get
                Return Sheet
            End Get
        End Property

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return mActiveWb?.Worksheets
            End Get
        End Property

        Public ReadOnly Property Sheets As Sheets
            Get
                Return mActiveWb?.Sheets
            End Get
        End Property

        Public ReadOnly Property ActiveCell As Range
            Get
                If Sheet Is Nothing Then Return Nothing
                Dim sel = Sheet.mSelection
                Return New Range(Sheet, sel.R1, sel.C1, sel.R1, sel.C1)
            End Get
        End Property

        Public ReadOnly Property Selection As Object
            Get
                Return Sheet?.mSelection
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return Sheet.Cells
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return Sheet.Rows
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return Sheet.Columns
            End Get
        End Property

        Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Get
                Return Excel.Range.Make(Sheet, Cell1, Cell2)
            End Get
        End Property

        Public ReadOnly Property ActiveWindow As Window
            Get
                Return mWindow
            End Get
        End Property
#End Region

#Region " Settings "
        ''' <summary>The status bar text; False gives Excel's own text back.</summary>
        Public Property StatusBar As Object
            Get
                Return mobjStatusBar
            End Get
            Set(value As Object)
                mobjStatusBar = If(TypeOf value Is Boolean AndAlso Not CBool(value), CObj(False), CStr(value))
            End Set
        End Property

        Public Property DisplayAlerts As Boolean = True
        Public Property ScreenUpdating As Boolean = True
        Public Property EnableEvents As Boolean = True
        Public Property Interactive As Boolean = True
        Public Property Visible As Boolean
        ''' <summary>
        ''' Taken from the Windows logon name; Excel gives the user name set in its own options,
        ''' which can differ from it.
        ''' </summary>
        Public Property UserName As String = Environment.UserName
        Public Property DefaultFilePath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

        Public ReadOnly Property Name As String = "Microsoft Excel"
        ''' <summary>
        ''' A fixed value whatever Office is installed; Excel reports its own version number here.
        ''' </summary>
        Public ReadOnly Property Version As String = "16.0"

        ''' <summary>Stand-in only: what was "printed" (PrintOut, PrintPreview, dialogs shown), in order.</summary>
        Public ReadOnly Property PrintLog As New List(Of String)

        Public ReadOnly Property Dialogs As Dialogs
            Get
                Return mDialogs
            End Get
        End Property

        Public Function InchesToPoints(Inches As Double) As Double
            Return Inches * 72
        End Function

        Public Function CentimetersToPoints(Centimeters As Double) As Double
            Return Centimeters * 72 / 2.54
        End Function

        Public Sub Quit()
            ' Drops every workbook at once without raising events or asking about unsaved changes;
            ' Excel, with DisplayAlerts on, asks before closing unsaved workbooks and then closes
            ' itself.
            mWorkbooks.Clear()
            mActiveWb = Nothing
        End Sub
#End Region

    End Class

    Public Class Workbooks
        Implements IEnumerable

        Private ReadOnly mApp As Application

        Friend Sub New(app As Application)
            mApp = app
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mApp.mWorkbooks.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Workbook
            Get
                Dim wb As Workbook
                If TypeOf Index Is String Then
                    wb = mApp.mWorkbooks.FirstOrDefault(Function(w) String.Equals(w.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                Else
                    Dim i = CInt(Index)
                    wb = If(i >= 1 AndAlso i <= mApp.mWorkbooks.Count, mApp.mWorkbooks(i - 1), Nothing)
                End If
                If wb Is Nothing Then Throw New System.Runtime.InteropServices.COMException("Invalid index.", &H8002000B)
                Return wb
            End Get
        End Property

        ''' <summary>A new workbook (BookN) with one sheet, Sheet1; it becomes active.</summary>
        Public Function Add(Optional Template As Object = Nothing) As Workbook
            ' Template is ignored, so a file name or template constant still gives a blank BookN;
            ' Excel would base the new workbook on it.
            Return mApp.NewWorkbook()
        End Function

        ''' <summary>Opens a workbook the stand-in saved (or activates it if already open).</summary>
        Public Function Open(Filename As String, Optional UpdateLinks As Object = Nothing, Optional [ReadOnly] As Object = Nothing, Optional Format As Object = Nothing,
                             Optional Password As Object = Nothing, Optional WriteResPassword As Object = Nothing, Optional IgnoreReadOnlyRecommended As Object = Nothing,
                             Optional AddToMru As Object = Nothing) As Workbook
            ' ReadOnly, Password and the other options are ignored here; Excel honours them when
            ' opening.
            Dim strPath = IO.Path.GetFullPath(Filename)
            Dim wb = mApp.mWorkbooks.FirstOrDefault(Function(w) String.Equals(w.FullName, strPath, StringComparison.OrdinalIgnoreCase))
            If wb Is Nothing Then
                wb = Workbook.Load(mApp, strPath)
                mApp.AddWorkbook(wb)
            End If
            wb.Activate()
            Return wb
        End Function

        Public Sub Close()
            For Each wb In mApp.mWorkbooks.ToList() : wb.Close() : Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mApp.mWorkbooks.ToList().GetEnumerator()
        End Function
    End Class

    Public Class Window
        Public Property Zoom As Object = 100
        Public Property DisplayGridlines As Boolean = True
        Public Property DisplayHeadings As Boolean = True
        Public Property FreezePanes As Boolean
    End Class

    Public Class Dialogs
        Private ReadOnly mApp As Application

        Friend Sub New(app As Application)
            mApp = app
        End Sub

        Default Public ReadOnly Property Item(Index As XlBuiltInDialog) As Dialog
            Get
                Return New Dialog(mApp, Index)
            End Get
        End Property
    End Class

    Public Class Dialog
        Private ReadOnly mApp As Application
        Private ReadOnly mIndex As XlBuiltInDialog

        Friend Sub New(app As Application, index As XlBuiltInDialog)
            mApp = app : mIndex = index
        End Sub

        ''' <summary>Records the dialog (e.g. "xlDialogPrint Book1!Sheet1") instead of showing it, and answers OK.</summary>
        Public Function Show(ParamArray Args() As Object) As Boolean
            mApp.PrintLog.Add(mIndex.ToString() & " " & If(mApp.ActiveWorkbook Is Nothing, "", mApp.ActiveWorkbook.Name & "!" & CType(mApp.ActiveSheet, Worksheet).Name))
            Return True
        End Function
    End Class

End Namespace
