' Stand-in for Microsoft SQL Server: T-SQL text handling - statement splitting, @name -> $n, TOP -> LIMIT,
' LIKE -> ILIKE (case-insensitive as SQL Server's _CI_ collations), alias DO -> "do", column-name casing.
Imports System.Text

Friend Class SqlStatement
    Public Text As String                              ' rewritten text for PostgreSQL
    Public Used As New List(Of Integer)                ' RPC parameter indexes in $n order
    Public Words As New List(Of String)                ' identifiers as written, for column-name casing
    Public IsSetOption As Boolean                      ' SET option: acknowledged, not executed
End Class

Friend Module SqlText

#Region "Splitting"

    ''' <summary>Cuts the text at every ; outside quotes and comments; comments become a space.</summary>
    Public Function SplitStatements(strSql As String) As List(Of String)
        Dim lst As New List(Of String), sb As New StringBuilder, i = 0, n = strSql.Length
        While i < n
            Dim c = strSql(i)
            ' Square brackets are not read as delimiters here, so a ; or quote inside a [name]
            ' identifier is treated as code and can split the text, unlike SQL Server, where [ ]
            ' quotes an identifier.
            If c = "'"c OrElse c = """"c Then
                Dim j = strSql.IndexOf(c, i + 1)
                If j < 0 Then j = n - 1
                sb.Append(strSql, i, j - i + 1) : i = j + 1
            ElseIf c = "-"c AndAlso i + 1 < n AndAlso strSql(i + 1) = "-"c Then
                Dim j = strSql.IndexOf(vbLf, i)
                i = If(j < 0, n, j) : sb.Append(" "c)
            ElseIf c = "/"c AndAlso i + 1 < n AndAlso strSql(i + 1) = "*"c Then
                Dim j = strSql.IndexOf("*/", i + 2, StringComparison.Ordinal)
                i = If(j < 0, n, j + 2) : sb.Append(" "c)
            ElseIf c = ";"c Then
                lst.Add(sb.ToString()) : sb.Clear() : i += 1
            Else
                sb.Append(c) : i += 1
            End If
        End While
        lst.Add(sb.ToString())
        lst.RemoveAll(Function(s) s.Trim().Length = 0)
        Return lst
    End Function

#End Region

#Region "Rewriting"

    Private ReadOnly mastrSetOptions As String() = {"NOCOUNT", "FMTONLY", "NO_BROWSETABLE", "ARITHABORT", "QUOTED_IDENTIFIER",
        "CONCAT_NULL_YIELDS_NULL", "TEXTSIZE", "XACT_ABORT", "DATEFORMAT", "LANGUAGE", "NUMERIC_ROUNDABORT"}

    Private Function IsWordChar(c As Char) As Boolean
        Return Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "$"c OrElse c = "#"c
    End Function

    ''' <summary>Rewrites one comment-free statement; astrNames are the RPC parameter names (with @).</summary>
    Public Function Rewrite(strStmt As String, astrNames As IList(Of String)) As SqlStatement
        Dim st As New SqlStatement, sb As New StringBuilder, i = 0, n = strStmt.Length
        Dim strPrev = "", strLimit As String = Nothing
        ' reads the word or @name starting at i
        Dim ReadWord = Function(k As Integer) As String
                           Dim j = k + 1
                           While j < n AndAlso (IsWordChar(strStmt(j)) OrElse (strStmt(j) = "@"c AndAlso j = k + 1 AndAlso strStmt(k) = "@"c)) : j += 1 : End While
                           Return strStmt.Substring(k, j - k)
                       End Function
        ' maps @name to $n when it is an RPC parameter
        Dim MapParam = Function(strName As String) As String
                           Dim k = -1
                           For p = 0 To astrNames.Count - 1
                               If String.Equals(astrNames(p), strName, StringComparison.OrdinalIgnoreCase) Then k = p : Exit For
                           Next
                           If k < 0 OrElse strName.StartsWith("@@") Then Return strName
                           If Not st.Used.Contains(k) Then st.Used.Add(k)
                           Return "$" & (st.Used.IndexOf(k) + 1)
                       End Function
        While i < n
            Dim c = strStmt(i)
            If c = "'"c OrElse c = """"c Then
                Dim j = strStmt.IndexOf(c, i + 1)
                If j < 0 Then j = n - 1
                sb.Append(strStmt, i, j - i + 1) : i = j + 1
            ElseIf c = "@"c Then
                Dim w = ReadWord(i)
                sb.Append(MapParam(w)) : i += w.Length
            ElseIf Char.IsDigit(c) Then
                Dim j = i
                While j < n AndAlso (Char.IsLetterOrDigit(strStmt(j)) OrElse strStmt(j) = "."c) : j += 1 : End While
                sb.Append(strStmt, i, j - i) : i = j
            ElseIf IsWordChar(c) Then
                Dim w = ReadWord(i), u = w.ToUpperInvariant()
                i += w.Length
                st.Words.Add(w)
                ' LIKE always becomes case-insensitive here, while SQL Server compares
                ' case-sensitively under a _CS_ collation.
                If u = "LIKE" Then
                    sb.Append("ILIKE")
                ElseIf u = "TOP" AndAlso (strPrev = "SELECT" OrElse strPrev = "DISTINCT" OrElse strPrev = "ALL") Then
                    While i < n AndAlso Char.IsWhiteSpace(strStmt(i)) : i += 1 : End While
                    Dim j = i
                    If i < n AndAlso strStmt(i) = "("c Then
                        j = strStmt.IndexOf(")"c, i) : If j < 0 Then j = n - 1
                        strLimit = strStmt.Substring(i + 1, j - i - 1).Trim() : i = j + 1
                    Else
                        While j < n AndAlso Not Char.IsWhiteSpace(strStmt(j)) : j += 1 : End While
                        strLimit = strStmt.Substring(i, j - i) : i = j
                    End If
                    If strLimit.StartsWith("@") Then strLimit = MapParam(strLimit)
                ElseIf u = "DO" AndAlso st.Words.Count > 1 AndAlso strPrev <> "CONFLICT" Then
                    sb.Append("""do""")
                Else
                    sb.Append(w)
                End If
                strPrev = u
            Else
                sb.Append(c) : i += 1
            End If
        End While
        If strLimit IsNot Nothing Then sb.Append(" LIMIT ").Append(strLimit)
        st.Text = sb.ToString().Trim()
        If st.Words.Count > 1 AndAlso st.Words(0).ToUpperInvariant() = "SET" Then
            Dim u = st.Words(1).ToUpperInvariant()
            st.IsSetOption = u.StartsWith("ANSI_") OrElse Array.IndexOf(mastrSetOptions, u) >= 0
        End If
        Return st
    End Function

#End Region

#Region "Column names"

    ''' <summary>SQL Server keeps names as written: take the spelling of the first identifier in the text that matches.</summary>
    Public Function ColumnName(strPgName As String, lstWords As List(Of String)) As String
        If strPgName = "?column?" Then Return ""
        If strPgName <> strPgName.ToLowerInvariant() Then Return strPgName
        For Each w In lstWords
            If String.Equals(w, strPgName, StringComparison.OrdinalIgnoreCase) Then Return w
        Next
        Return strPgName
    End Function

#End Region

End Module
