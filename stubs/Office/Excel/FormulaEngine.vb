' Stand-in for the host's types (Microsoft.Office.Interop.Excel): cell text formatting (NumberFormat) and the small formula evaluator behind Range.Value.
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace Microsoft.Office.Interop.Excel

    Friend Module FormulaEngine

#Region " Display text "
        Friend Function FormatText(v As Object, strFmt As String) As String
            If v Is Nothing Then Return ""
            If TypeOf v Is String Then Return CStr(v)
            If TypeOf v Is Boolean Then Return If(CBool(v), "TRUE", "FALSE")
            Dim f = If(String.IsNullOrEmpty(strFmt), "General", strFmt)
            Dim blnGeneral = f.Equals("General", StringComparison.OrdinalIgnoreCase) OrElse f = "@"
            Dim blnDate = Not blnGeneral AndAlso Regex.IsMatch(Regex.Replace(f, """[^""]*""|\[[^\]]*\]", ""), "[dDyYhHsS]")
            If TypeOf v Is Date Then
                Return CDate(v).ToString(If(blnDate, NetDate(f), CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern))
            End If
            Dim d = CDbl(v)
            If blnGeneral Then Return General(d)
            If blnDate Then Return Date.FromOADate(d).ToString(NetDate(f))
            f = Regex.Replace(f, "\[\$([^\-\]]*)[^\]]*\]", "$1")
            f = Regex.Replace(f, "\[[^\]]*\]", "")
            f = Regex.Replace(f, "_.", " ")
            f = Regex.Replace(f, "\*.", "")
            Return d.ToString(f, CultureInfo.CurrentCulture)
        End Function

        Private Function General(d As Double) As String
            If Math.Abs(d) >= 100000000000.0 Then Return d.ToString("0.#####E+00", CultureInfo.CurrentCulture)
            Dim intDigits = If(Math.Abs(d) >= 1, CInt(Math.Floor(Math.Log10(Math.Abs(d)))) + 1, 1)
            Dim intDecimals = Math.Max(0, Math.Min(15, 10 - intDigits))
            Return Math.Round(d, intDecimals).ToString("0." & New String("#"c, Math.Max(intDecimals, 1)), CultureInfo.CurrentCulture)
        End Function

        Private Function NetDate(f As String) As String
            Dim s = Regex.Replace(f, "\[[^\]]*\]", "").ToLowerInvariant()
            Dim bln12Hour = s.Contains("am/pm")
            s = s.Replace("am/pm", "tt")
            s = Regex.Replace(s, "m+", Function(m)
                                           Dim strBefore = s.Substring(0, m.Index).TrimEnd(":"c)
                                           Dim strAfter = s.Substring(m.Index + m.Length).TrimStart(":"c)
                                           If strBefore.EndsWith("h") OrElse strAfter.StartsWith("s") Then Return m.Value
                                           Return m.Value.ToUpperInvariant()
                                       End Function)
            If Not bln12Hour Then s = s.Replace("h", "H")
            Return s.Replace("/", "\/")
        End Function

        Friend Function Invariant(v As Object) As String
            If v Is Nothing Then Return ""
            If TypeOf v Is Double Then Return CDbl(v).ToString("R", CultureInfo.InvariantCulture)
            If TypeOf v Is Boolean Then Return If(CBool(v), "TRUE", "FALSE")
            If TypeOf v Is Date Then Return CDate(v).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
            Return CStr(v)
        End Function
#End Region

#Region " References "
        Private Const mcRef As String = "(?<![A-Za-z0-9_$.])(\$?)([A-Za-z]{1,3})(\$?)([0-9]{1,7})(?![A-Za-z0-9_(])"

        ''' <summary>Applies a replacement to the parts of a formula outside string literals.</summary>
        Private Function OutsideStrings(s As String, strPattern As String, ev As MatchEvaluator) As String
            Dim parts = Regex.Split(s, "(""[^""]*"")")
            For i = 0 To parts.Length - 1
                If Not parts(i).StartsWith("""") Then parts(i) = Regex.Replace(parts(i), strPattern, ev)
            Next
            Return String.Concat(parts)
        End Function

        Friend Function ToR1C1(s As String, r As Integer, c As Integer) As String
            Return OutsideStrings(s, mcRef, Function(m)
                                                Dim rr = CInt(m.Groups(4).Value), cc = Range.ColumnNumber(m.Groups(2).Value)
                                                Dim strR = If(m.Groups(3).Value = "$", "R" & rr, If(rr = r, "R", "R[" & (rr - r) & "]"))
                                                Dim strC = If(m.Groups(1).Value = "$", "C" & cc, If(cc = c, "C", "C[" & (cc - c) & "]"))
                                                Return strR & strC
                                            End Function)
        End Function

        Friend Function FromR1C1(s As String, r As Integer, c As Integer) As String
            Return OutsideStrings(s, "(?<![A-Za-z0-9_])[Rr](\[-?[0-9]+\]|[0-9]+)?[Cc](\[-?[0-9]+\]|[0-9]+)?(?![A-Za-z0-9_(])",
                                  Function(m)
                                      Dim Part = Function(g As String, intBase As Integer, ByRef blnAbs As Boolean) As Integer
                                                     blnAbs = g <> "" AndAlso Not g.StartsWith("[")
                                                     If g = "" Then Return intBase
                                                     If blnAbs Then Return CInt(g)
                                                     Return intBase + CInt(g.Trim("["c, "]"c))
                                                 End Function
                                      Dim blnAbsR, blnAbsC As Boolean
                                      Dim rr = Part(m.Groups(1).Value, r, blnAbsR), cc = Part(m.Groups(2).Value, c, blnAbsC)
                                      Return If(blnAbsC, "$", "") & Range.ColumnName(cc) & If(blnAbsR, "$", "") & rr
                                  End Function)
        End Function

        ''' <summary>Moves references after rows/columns were inserted or deleted (a reference into deleted cells moves to the first row/column after them).</summary>
        Friend Function ShiftRefs(s As String, blnVertical As Boolean, intBandFrom As Integer, intBandTo As Integer, Move As Func(Of Integer, Integer), intStart As Integer) As String
            Return OutsideStrings(s, mcRef, Function(m)
                                                Dim rr = CInt(m.Groups(4).Value), cc = Range.ColumnNumber(m.Groups(2).Value)
                                                If blnVertical AndAlso cc >= intBandFrom AndAlso cc <= intBandTo Then
                                                    rr = Move(rr) : If rr < 0 Then rr = intStart
                                                ElseIf Not blnVertical AndAlso rr >= intBandFrom AndAlso rr <= intBandTo Then
                                                    cc = Move(cc) : If cc < 0 Then cc = intStart
                                                End If
                                                Return m.Groups(1).Value & Range.ColumnName(cc) & m.Groups(3).Value & rr
                                            End Function)
        End Function
#End Region

#Region " Evaluation "
        Private Class FormulaError
            Inherits Exception
            Public Sub New(strCode As String)
                MyBase.New(strCode)
            End Sub
        End Class

        ''' <summary>Evaluates "=..." with numbers, "text", cell references, A1:B2 ranges, + - * / ^ &amp;, SUM and ROUND.</summary>
        Friend Function Evaluate(ws As Worksheet, strFormula As String, intDepth As Integer) As Object
            If intDepth > 100 Then Return 0.0
            Try
                Dim p As New Parser With {.Ws = ws, .Src = strFormula.Substring(1), .Depth = intDepth}
                Dim v = p.Expr()
                p.SkipWs()
                ' Syntax this parser lacks, such as =A1>0, 50% or Sheet2!A1, gives #NAME?, where
                ' Excel would compute a result.
                If p.Pos < p.Src.Length Then Throw New FormulaError("#NAME?")
                If TypeOf v Is Range Then v = DirectCast(v, Range).Value
                Return v
            Catch ex As FormulaError
                Return ex.Message
            End Try
        End Function

        Private Class Parser
            Public Ws As Worksheet, Src As String, Pos As Integer, Depth As Integer

            Public Sub SkipWs()
                Do While Pos < Src.Length AndAlso Src(Pos) = " "c : Pos += 1 : Loop
            End Sub

            Private Function Accept(ch As Char) As Boolean
                SkipWs()
                If Pos < Src.Length AndAlso Src(Pos) = ch Then Pos += 1 : Return True
                Return False
            End Function

            Private Function Num(v As Object) As Double
                If TypeOf v Is Range Then v = CellValue(DirectCast(v, Range))
                If v Is Nothing Then Return 0
                If TypeOf v Is Double Then Return CDbl(v)
                If TypeOf v Is Boolean Then Return If(CBool(v), 1, 0)
                If TypeOf v Is Date Then Return CDate(v).ToOADate()
                Dim d As Double
                Dim s = CStr(v)
                If s.StartsWith("#") Then Throw New FormulaError(s)
                If Double.TryParse(s, NumberStyles.Float, CultureInfo.CurrentCulture, d) Then Return d
                Throw New FormulaError("#VALUE!")
            End Function

            Private Function CellValue(r As Range) As Object
                Return Ws.ValueOf(r.R1, r.C1, Depth)
            End Function

            Public Function Expr() As Object
                Dim v = Sum()
                Do While Accept("&"c)
                    v = FormatText(If(TypeOf v Is Range, CellValue(DirectCast(v, Range)), v), "General") & FormatText(ValueOnly(Sum()), "General")
                Loop
                Return v
            End Function

            Private Function ValueOnly(v As Object) As Object
                Return If(TypeOf v Is Range, CellValue(DirectCast(v, Range)), v)
            End Function

            Private Function Sum() As Object
                Dim v = Product()
                Do
                    If Accept("+"c) Then
                        v = Num(v) + Num(Product())
                    ElseIf Accept("-"c) Then
                        v = Num(v) - Num(Product())
                    Else
                        Return v
                    End If
                Loop
            End Function

            Private Function Product() As Object
                Dim v = Unary()
                Do
                    If Accept("*"c) Then
                        v = Num(v) * Num(Unary())
                    ElseIf Accept("/"c) Then
                        Dim d = Num(Unary())
                        If d = 0 Then Throw New FormulaError("#DIV/0!")
                        v = Num(v) / d
                    Else
                        Return v
                    End If
                Loop
            End Function

            Private Function Unary() As Object
                ' Unary minus takes the whole power here, so =-2^2 gives -4; Excel applies
                ' negation before ^ and gives 4.
                If Accept("-"c) Then Return -Num(Unary())
                If Accept("+"c) Then Return Num(Unary())
                Dim v = Primary()
                Do While Accept("^"c)
                    v = Math.Pow(Num(v), Num(Primary()))
                Loop
                Return v
            End Function

            Private Function Primary() As Object
                SkipWs()
                If Accept("("c) Then
                    Dim v = Expr()
                    If Not Accept(")"c) Then Throw New FormulaError("#NAME?")
                    Return v
                End If
                If Accept(""""c) Then
                    ' A doubled quote inside a literal is not an escape here: "a""b" ends at the
                    ' first quote and the rest gives #NAME?, while Excel reads it as a"b.
                    Dim i = Src.IndexOf(""""c, Pos)
                    If i < 0 Then Throw New FormulaError("#NAME?")
                    Dim s = Src.Substring(Pos, i - Pos)
                    Pos = i + 1
                    Return s
                End If
                Dim m = Regex.Match(Src.Substring(Pos), "^[0-9]*\.?[0-9]+([eE][-+]?[0-9]+)?")
                If m.Success Then
                    Pos += m.Length
                    Return Double.Parse(m.Value, CultureInfo.InvariantCulture)
                End If
                m = Regex.Match(Src.Substring(Pos), "^([A-Za-z]+)\s*\(")
                If m.Success Then
                    Pos += m.Length
                    Dim args As New List(Of Object)
                    If Not Accept(")"c) Then
                        Do
                            args.Add(Expr())
                        Loop While Accept(","c)
                        If Not Accept(")"c) Then Throw New FormulaError("#NAME?")
                    End If
                    Return CallFunction(m.Groups(1).Value.ToUpperInvariant(), args)
                End If
                m = Regex.Match(Src.Substring(Pos), "^\$?[A-Za-z]{1,3}\$?[0-9]+(:\$?[A-Za-z]{1,3}\$?[0-9]+)?")
                If m.Success Then
                    Pos += m.Length
                    Return Range.Make(Ws, m.Value, Nothing)
                End If
                m = Regex.Match(Src.Substring(Pos), "^(TRUE|FALSE)\b", RegexOptions.IgnoreCase)
                If m.Success Then
                    Pos += m.Length
                    Return m.Value.ToUpperInvariant() = "TRUE"
                End If
                Throw New FormulaError("#NAME?")
            End Function

            Private Function CallFunction(strName As String, args As List(Of Object)) As Object
                Select Case strName
                    Case "SUM"
                        Dim d As Double
                        For Each a In args
                            If TypeOf a Is Range Then
                                For Each c As Range In DirectCast(a, Range)
                                    Dim v = CellValue(c)
                                    If TypeOf v Is Double Then d += CDbl(v)
                                    If TypeOf v Is String AndAlso CStr(v).StartsWith("#") Then Throw New FormulaError(CStr(v))
                                Next
                            Else
                                d += Num(a)
                            End If
                        Next
                        Return d
                    Case "ROUND"
                        If args.Count <> 2 Then Throw New FormulaError("#VALUE!")
                        ' Math.Round rejects a digit count below 0 or above 15 with
                        ' ArgumentOutOfRangeException, which the FormulaError catch does not take;
                        ' Excel accepts negative counts, so ROUND(1234,-2) gives 1200 there.
                        Return Math.Round(Num(args(0)), CInt(Num(args(1))), MidpointRounding.AwayFromZero)
                    ' Every other worksheet function, such as AVERAGE or IF, gives #NAME? here,
                    ' while Excel evaluates it.
                    Case Else
                        Throw New FormulaError("#NAME?")
                End Select
            End Function
        End Class
#End Region

    End Module

End Namespace
