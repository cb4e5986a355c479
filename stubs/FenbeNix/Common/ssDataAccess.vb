' Stand-in for the maker's framework (FenbeNix.Common): shared SqlClient plumbing for the data classes and combo fillers (internal).
Namespace FenbeNix.Common

    ''' <summary>Runs parameterised SQL through System.Data.SqlClient. Parameters are name/value pairs:
    ''' "@A", valueA, "@B", valueB ...; Nothing goes as NULL.</summary>
    Friend Module ssDataAccess

        Friend Function NewCommand(con As SqlConnection, strSQL As String, arrParams() As Object) As SqlCommand
            Dim cmd As New SqlCommand(strSQL, con)
            For intIndex As Integer = 0 To UBound(arrParams) - 1 Step 2
                cmd.Parameters.AddWithValue(CStr(arrParams(intIndex)), If(arrParams(intIndex + 1), DBNull.Value))
            Next
            Return cmd
        End Function

        Friend Function GetTable(strConnect As String, strSQL As String, ParamArray arrParams() As Object) As DataTable
            Dim dt As New DataTable("Lookup")
            Using con As New SqlConnection(strConnect)
                con.Open()
                Using da As New SqlDataAdapter(NewCommand(con, strSQL, arrParams))
                    da.Fill(dt)
                End Using
            End Using
            Return dt
        End Function

        ''' <summary>First row of the result, or Nothing.</summary>
        Friend Function GetRow(strConnect As String, strSQL As String, ParamArray arrParams() As Object) As DataRow
            Dim dt As DataTable = GetTable(strConnect, strSQL, arrParams)
            Return If(dt.Rows.Count > 0, dt.Rows(0), Nothing)
        End Function

        Friend Function GetValue(strConnect As String, strSQL As String, ParamArray arrParams() As Object) As Object
            Using con As New SqlConnection(strConnect)
                con.Open()
                Return NewCommand(con, strSQL, arrParams).ExecuteScalar()
            End Using
        End Function

        ''' <summary>Runs a statement; returns the rows affected.</summary>
        Friend Function Execute(strConnect As String, strSQL As String, ParamArray arrParams() As Object) As Integer
            Using con As New SqlConnection(strConnect)
                con.Open()
                Return NewCommand(con, strSQL, arrParams).ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>Text of a nullable column ("" for NULL), trimmed of the padding of CHAR columns.</summary>
        Friend Function Text(objValue As Object) As String
            If objValue Is Nothing OrElse IsDBNull(objValue) Then Return ""
            Return CStr(objValue).TrimEnd()
        End Function

        ''' <summary>Binds a combo to the lookup table (ValueMember CODE, DisplayMember DESCRIPTION) after putting
        ''' a placeholder row first; returns the number of real rows. A failed query leaves only the placeholder.
        ''' The query must return SEQ, CODE, DESCRIPTION (or CODE, DESCRIPTION), so that ssControls'
        ''' column numbers find CODE in column 1 (or 0).</summary>
        Friend Function FillCombo(cbo As ComboBox, strPlaceholder As String, objPlaceholderCode As Object, strConnect As String, strSQL As String, ParamArray arrParams() As Object) As Integer
            Dim dt As DataTable
            Try
                dt = GetTable(strConnect, strSQL, arrParams)
            Catch ex As Exception
                Console.Error.WriteLine("FenbeNix combo fill failed: " & ex.Message)
                dt = New DataTable("Lookup")
                If strSQL.Contains(" AS SEQ") Then dt.Columns.Add("SEQ", GetType(Integer))
                dt.Columns.Add("CODE", objPlaceholderCode.GetType())
                dt.Columns.Add("DESCRIPTION", GetType(String))
            End Try
            Dim intCount As Integer = dt.Rows.Count
            Dim drFirst As DataRow = dt.NewRow()
            If dt.Columns.Contains("SEQ") Then drFirst("SEQ") = 1
            drFirst("CODE") = objPlaceholderCode
            drFirst("DESCRIPTION") = strPlaceholder
            dt.Rows.InsertAt(drFirst, 0)
            cbo.DataSource = Nothing
            cbo.DisplayMember = "DESCRIPTION"
            cbo.ValueMember = "CODE"
            cbo.DataSource = dt
            Return intCount
        End Function

    End Module

End Namespace
