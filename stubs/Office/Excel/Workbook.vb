' Stand-in for the host's types (Microsoft.Office.Interop.Excel): Workbook and Sheets, saved and opened as a small XML file, mailed into an outbox folder.
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Xml.Linq

Namespace Microsoft.Office.Interop.Excel

    Public Class Workbook

        Private ReadOnly mApp As Application
        Private ReadOnly mWorksheets As Sheets
        Friend mSheets As New List(Of Worksheet)
        Friend mActive As Worksheet
        Private mintSheetSeq As Integer
        Private mstrName As String
        Private mstrFullPath As String = ""

        Friend Sub New(app As Application, strName As String)
            mApp = app
            mstrName = strName
            mWorksheets = New Sheets(Me)
        End Sub

#Region " Sheets "
        Friend Function AddSheet(Optional wsBefore As Worksheet = Nothing, Optional wsAfter As Worksheet = Nothing, Optional strName As String = Nothing) As Worksheet
            If strName Is Nothing Then
                Do
                    mintSheetSeq += 1
                    strName = "Sheet" & mintSheetSeq
                Loop While mSheets.Any(Function(s) String.Equals(s.Name, strName, StringComparison.OrdinalIgnoreCase))
            End If
            Dim ws As New Worksheet(Me, strName)
            Dim intAt = mSheets.Count
            If wsBefore IsNot Nothing Then
                intAt = mSheets.IndexOf(wsBefore)
            ElseIf wsAfter IsNot Nothing Then
                intAt = mSheets.IndexOf(wsAfter) + 1
            ElseIf mActive IsNot Nothing Then
                intAt = mSheets.IndexOf(mActive)
            End If
            mSheets.Insert(intAt, ws)
            mActive = ws
            Saved = False
            Return ws
        End Function

        Friend Sub RemoveSheet(ws As Worksheet)
            If mSheets.Count = 1 Then Throw New System.Runtime.InteropServices.COMException("A workbook must contain at least one visible worksheet.", &H800A03EC)
            Dim i = mSheets.IndexOf(ws)
            mSheets.Remove(ws)
            If mActive Is ws Then mActive = mSheets(Math.Min(i, mSheets.Count - 1))
            Saved = False
        End Sub
#End Region

#Region " Properties "
        Public ReadOnly Property Application As Application
            Get
                Return mApp
            End Get
        End Property

        Public ReadOnly Property Parent As Object
            Get
                Return mApp
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return mstrName
            End Get
        End Property

        Public ReadOnly Property FullName As String
            Get
                Return If(mstrFullPath = "", mstrName, mstrFullPath)
            End Get
        End Property

        Public ReadOnly Property Path As String
            Get
                Return If(mstrFullPath = "", "", IO.Path.GetDirectoryName(mstrFullPath))
            End Get
        End Property

        Public Property Saved As Boolean = True

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return mWorksheets
            End Get
        End Property

        ''' <summary>
        ''' Sheets and Worksheets return the same collection in this stub, which holds only
        ''' worksheets, whereas in Excel Sheets also includes chart sheets and Worksheets does not.
        ''' </summary>
        Public ReadOnly Property Sheets As Sheets
            Get
                Return mWorksheets
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Object
            Get
                Return mActive
            End Get
        End Property

        Public Sub Activate()
            mApp.mActiveWb = Me
        End Sub
#End Region

#Region " Save, open, close "
        Public Sub Save()
            If mstrFullPath = "" Then
                SaveAs(IO.Path.Combine(mApp.DefaultFilePath, mstrName & ".xlsx"))
            Else
                WriteFile(mstrFullPath)
                Saved = True
            End If
        End Sub

        Public Sub SaveAs(Optional Filename As Object = Nothing, Optional FileFormat As Object = Nothing, Optional Password As Object = Nothing,
                          Optional WriteResPassword As Object = Nothing, Optional ReadOnlyRecommended As Object = Nothing, Optional CreateBackup As Object = Nothing,
                          Optional AccessMode As Object = Nothing, Optional ConflictResolution As Object = Nothing, Optional AddToMru As Object = Nothing)
            ' FileFormat, Password, WriteResPassword and the other arguments are ignored, and the
            ' file is always written in this stub's own XML. Excel writes the requested file
            ' format and applies any password given.
            Dim strPath = IO.Path.GetFullPath(If(Filename Is Nothing, IO.Path.Combine(mApp.DefaultFilePath, mstrName), CStr(Filename)))
            WriteFile(strPath)
            mstrFullPath = strPath
            mstrName = IO.Path.GetFileName(strPath)
            Saved = True
        End Sub

        Public Sub SaveCopyAs(Filename As Object)
            WriteFile(IO.Path.GetFullPath(CStr(Filename)))
        End Sub

        ''' <summary>Closes the workbook: SaveChanges True saves (to Filename when given); otherwise changes are dropped without asking.</summary>
        Public Sub Close(Optional SaveChanges As Object = Nothing, Optional Filename As Object = Nothing, Optional RouteWorkbook As Object = Nothing)
            If SaveChanges IsNot Nothing AndAlso CBool(SaveChanges) Then
                If Filename IsNot Nothing Then SaveAs(Filename) Else Save()
            End If
            mApp.RemoveWorkbook(Me)
        End Sub

        Public Sub PrintOut(Optional From As Object = Nothing, Optional [To] As Object = Nothing, Optional Copies As Object = Nothing, Optional Preview As Object = Nothing,
                            Optional ActivePrinter As Object = Nothing, Optional PrintToFile As Object = Nothing, Optional Collate As Object = Nothing, Optional PrToFileName As Object = Nothing)
            ' PrintOut only appends a line to the application's PrintLog, and every argument is
            ' ignored. Excel prints the requested pages, copies and printer settings.
            mApp.PrintLog.Add("PrintOut " & mstrName)
        End Sub

        Private Shared ReadOnly mDefFmt As New Fmt

        Private Shared Sub FmtToXml(x As XElement, f As Fmt)
            For Each fi In GetType(Fmt).GetFields()
                Dim v = fi.GetValue(f), d = fi.GetValue(mDefFmt)
                Dim s = If(TypeOf v Is Integer(), String.Join(",", DirectCast(v, Integer())), Convert.ToString(v, CultureInfo.InvariantCulture))
                Dim sd = If(TypeOf d Is Integer(), String.Join(",", DirectCast(d, Integer())), Convert.ToString(d, CultureInfo.InvariantCulture))
                If s <> sd Then x.SetAttributeValue(fi.Name, s)
            Next
        End Sub

        Private Shared Function FmtFromXml(x As XElement) As Fmt
            Dim f As New Fmt
            For Each fi In GetType(Fmt).GetFields()
                Dim a = x.Attribute(fi.Name)
                If a Is Nothing Then Continue For
                If fi.FieldType Is GetType(Integer()) Then
                    fi.SetValue(f, a.Value.Split(","c).Select(Function(p) CInt(p)).ToArray())
                Else
                    fi.SetValue(f, Convert.ChangeType(a.Value, fi.FieldType, CultureInfo.InvariantCulture))
                End If
            Next
            Return f
        End Function

        ''' <summary>Writes the workbook in the stand-in's XML format (whatever extension the name has).</summary>
        Friend Sub WriteFile(strPath As String)
            Dim xwb As New XElement("workbook", New XAttribute("active", If(mActive?.Name, "")))
            For Each ws In mSheets
                Dim xs As New XElement("sheet", New XAttribute("name", ws.Name))
                If ws.mblnProtected Then
                    xs.Add(New XAttribute("protected", "true"), New XAttribute("password", ws.mstrPasswordHash),
                           New XAttribute("allowInsertingRows", ws.mblnAllowInsertingRows), New XAttribute("allowDeletingRows", ws.mblnAllowDeletingRows))
                End If
                Dim xd As New XElement("default") : FmtToXml(xd, ws.mDefFmt) : xs.Add(xd)
                For Each kv In ws.mColFmt
                    Dim xe As New XElement("colfmt", New XAttribute("n", kv.Key)) : FmtToXml(xe, kv.Value) : xs.Add(xe)
                Next
                For Each kv In ws.mRowFmt
                    Dim xe As New XElement("rowfmt", New XAttribute("n", kv.Key)) : FmtToXml(xe, kv.Value) : xs.Add(xe)
                Next
                For Each kv In ws.mColWidths
                    xs.Add(New XElement("colwidth", New XAttribute("n", kv.Key), New XAttribute("w", kv.Value.ToString("R", CultureInfo.InvariantCulture))))
                Next
                For Each kv In ws.mRowHeights
                    xs.Add(New XElement("rowheight", New XAttribute("n", kv.Key), New XAttribute("h", kv.Value.ToString("R", CultureInfo.InvariantCulture))))
                Next
                For Each kv In ws.mCells.OrderBy(Function(k) k.Key)
                    Dim xc As New XElement("c", New XAttribute("r", Worksheet.RowOf(kv.Key)), New XAttribute("c", Worksheet.ColOf(kv.Key)))
                    Dim cl = kv.Value
                    If cl.Formula IsNot Nothing Then
                        xc.SetAttributeValue("f", cl.Formula)
                    ElseIf cl.Value IsNot Nothing Then
                        Dim t = If(TypeOf cl.Value Is Double, "n", If(TypeOf cl.Value Is Boolean, "b", If(TypeOf cl.Value Is Date, "d", "s")))
                        Dim v = If(t = "d", CDate(cl.Value).ToString("o", CultureInfo.InvariantCulture), FormulaEngine.Invariant(cl.Value))
                        xc.SetAttributeValue("t", t)
                        xc.SetAttributeValue("v", v)
                    End If
                    FmtToXml(xc, cl.F)
                    xs.Add(xc)
                Next
                Dim xp As New XElement("pagesetup")
                For Each pi In GetType(PageSetup).GetProperties()
                    Dim v = pi.GetValue(ws.PageSetup)
                    xp.SetAttributeValue(pi.Name, Convert.ToString(If(TypeOf v Is [Enum], CInt(v), v), CultureInfo.InvariantCulture))
                Next
                xs.Add(xp)
                xwb.Add(xs)
            Next
            xwb.Save(strPath)
        End Sub

        Friend Shared Function Load(app As Application, strPath As String) As Workbook
            Dim xwb = XElement.Load(strPath)
            Dim wb As New Workbook(app, IO.Path.GetFileName(strPath)) With {.mstrFullPath = strPath}
            For Each xs In xwb.Elements("sheet")
                Dim ws = wb.AddSheet(wsAfter:=wb.mSheets.LastOrDefault(), strName:=xs.@name)
                ws.mblnProtected = xs.@protected = "true"
                ws.mstrPasswordHash = If(xs.@password, "")
                ws.mblnAllowInsertingRows = xs.@allowInsertingRows = "true"
                ws.mblnAllowDeletingRows = xs.@allowDeletingRows = "true"
                ws.mDefFmt = FmtFromXml(xs.Element("default"))
                For Each xe In xs.Elements("colfmt") : ws.mColFmt(CInt(xe.@n)) = FmtFromXml(xe) : Next
                For Each xe In xs.Elements("rowfmt") : ws.mRowFmt(CInt(xe.@n)) = FmtFromXml(xe) : Next
                For Each xe In xs.Elements("colwidth") : ws.mColWidths(CInt(xe.@n)) = Double.Parse(xe.@w, CultureInfo.InvariantCulture) : Next
                For Each xe In xs.Elements("rowheight") : ws.mRowHeights(CInt(xe.@n)) = Double.Parse(xe.@h, CultureInfo.InvariantCulture) : Next
                For Each xc In xs.Elements("c")
                    Dim cl As New Cell With {.F = FmtFromXml(xc), .Formula = xc.@f}
                    Dim v = xc.@v
                    Select Case xc.@t
                        Case "n" : cl.Value = Double.Parse(v, CultureInfo.InvariantCulture)
                        Case "b" : cl.Value = (v = "TRUE")
                        Case "d" : cl.Value = Date.Parse(v, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind)
                        Case "s" : cl.Value = v
                    End Select
                    ws.mCells(Worksheet.Key(CInt(xc.@r), CInt(xc.@c))) = cl
                Next
                Dim xp = xs.Element("pagesetup")
                If xp IsNot Nothing Then
                    For Each pi In GetType(PageSetup).GetProperties()
                        Dim s = xp.Attribute(pi.Name)?.Value
                        If s Is Nothing Then Continue For
                        Dim d As Double
                        If pi.PropertyType.IsEnum Then
                            pi.SetValue(ws.PageSetup, [Enum].ToObject(pi.PropertyType, CInt(s)))
                        ElseIf pi.PropertyType Is GetType(Object) Then
                            pi.SetValue(ws.PageSetup, If(Double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, d), CObj(d), If(s = "True" OrElse s = "False", CObj(s = "True"), s)))
                        Else
                            pi.SetValue(ws.PageSetup, Convert.ChangeType(s, pi.PropertyType, CultureInfo.InvariantCulture))
                        End If
                    Next
                End If
            Next
            wb.mActive = If(wb.mSheets.FirstOrDefault(Function(s) s.Name = xwb.@active), wb.mSheets.FirstOrDefault())
            wb.Saved = True
            Return wb
        End Function
#End Region

#Region " Mail "
        ''' <summary>
        ''' Sends the workbook as an attachment: writes an RFC 822 message (.eml) into the outbox folder named by the
        ''' environment variable EXCEL_OUTBOX (default: the folder "Outbox" in the user's Documents).
        ''' </summary>
        Public Sub SendMail(Recipients As Object, Optional Subject As Object = Nothing, Optional ReturnReceipt As Object = Nothing)
            Dim strOutbox = Environment.GetEnvironmentVariable("EXCEL_OUTBOX")
            If String.IsNullOrEmpty(strOutbox) Then strOutbox = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "Outbox")
            Directory.CreateDirectory(strOutbox)
            Dim strTo = If(TypeOf Recipients Is Array, String.Join(", ", DirectCast(Recipients, Array).Cast(Of Object)().Select(Function(o) CStr(o))), CStr(Recipients))
            Dim strSubject = If(Subject Is Nothing, mstrName, CStr(Subject))
            Dim strAttach = If(IO.Path.HasExtension(mstrName), mstrName, mstrName & ".xlsx")
            Dim strTemp = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".tmp")
            SaveCopyAs(strTemp)
            Dim bytAttach = File.ReadAllBytes(strTemp)
            File.Delete(strTemp)
            Dim strBoundary = "=_" & Guid.NewGuid().ToString("N")
            Dim dtNow = DateTimeOffset.Now
            Dim sb As New Text.StringBuilder
            sb.Append("From: " & mApp.UserName & vbCrLf)
            sb.Append("To: " & strTo & vbCrLf)
            sb.Append("Subject: " & strSubject & vbCrLf)
            sb.Append("Date: " & dtNow.ToString("ddd, dd MMM yyyy HH:mm:ss ", CultureInfo.InvariantCulture) & dtNow.ToString("zzz", CultureInfo.InvariantCulture).Replace(":", "") & vbCrLf)
            If ReturnReceipt IsNot Nothing AndAlso CBool(ReturnReceipt) Then sb.Append("Disposition-Notification-To: " & mApp.UserName & vbCrLf)
            sb.Append("MIME-Version: 1.0" & vbCrLf)
            sb.Append("Content-Type: multipart/mixed; boundary=""" & strBoundary & """" & vbCrLf & vbCrLf)
            sb.Append("--" & strBoundary & vbCrLf & "Content-Type: text/plain; charset=utf-8" & vbCrLf & vbCrLf)
            sb.Append("Workbook " & mstrName & " attached." & vbCrLf & vbCrLf)
            sb.Append("--" & strBoundary & vbCrLf)
            sb.Append("Content-Type: application/octet-stream; name=""" & strAttach & """" & vbCrLf)
            sb.Append("Content-Transfer-Encoding: base64" & vbCrLf)
            sb.Append("Content-Disposition: attachment; filename=""" & strAttach & """" & vbCrLf & vbCrLf)
            sb.Append(Convert.ToBase64String(bytAttach, Base64FormattingOptions.InsertLineBreaks) & vbCrLf)
            sb.Append("--" & strBoundary & "--" & vbCrLf)
            Dim strSafe = String.Concat(strSubject.Select(Function(ch) If(IO.Path.GetInvalidFileNameChars().Contains(ch), "_"c, ch)))
            File.WriteAllText(IO.Path.Combine(strOutbox, dtNow.ToString("yyyyMMdd-HHmmss-fff", CultureInfo.InvariantCulture) & " " & strSafe & ".eml"), sb.ToString())
        End Sub
#End Region

    End Class

    Public Class Sheets
        Implements IEnumerable

        Private ReadOnly mWb As Workbook

        Friend Sub New(wb As Workbook)
            mWb = wb
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mWb.mSheets.Count
            End Get
        End Property

        ''' <summary>A worksheet by 1-based index or by name.</summary>
        Default Public ReadOnly Property Item(Index As Object) As Object
            Get
                Dim ws As Worksheet
                If TypeOf Index Is String Then
                    ws = mWb.mSheets.FirstOrDefault(Function(s) String.Equals(s.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                Else
                    Dim i = CInt(Index)
                    ws = If(i >= 1 AndAlso i <= mWb.mSheets.Count, mWb.mSheets(i - 1), Nothing)
                End If
                If ws Is Nothing Then Throw New System.Runtime.InteropServices.COMException("Invalid index.", &H8002000B)
                Return ws
            End Get
        End Property

        ''' <summary>Adds a worksheet (named SheetN) before the active sheet, or Before/After the one given; it becomes active.</summary>
        Public Function Add(Optional Before As Object = Nothing, Optional After As Object = Nothing, Optional Count As Object = Nothing, Optional Type As Object = Nothing) As Object
            Dim ws As Worksheet = Nothing
            For i = 1 To If(Count Is Nothing, 1, CInt(Count))
                ws = mWb.AddSheet(TryCast(Before, Worksheet), TryCast(After, Worksheet))
            Next
            Return ws
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mWb.mSheets.ToList().GetEnumerator()
        End Function
    End Class

End Namespace
