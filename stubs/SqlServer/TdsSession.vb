' Stand-in for Microsoft SQL Server: one TDS 7.4 client connection, served by its own PostgreSQL connection (Npgsql).
' Messages served: PRELOGIN, LOGIN7, SQL batch, RPC sp_executesql, attention; typed result sets.
Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports System.Numerics
Imports System.Text
Imports Npgsql
Imports NpgsqlTypes

''' <summary>A value from an RPC call, passed on to PostgreSQL as a positional parameter.</summary>
Friend Class TdsParam
    Public Name As String
    Public Value As Object
    Public DbType As NpgsqlDbType = NpgsqlDbType.Unknown

    Public Function ToNpgsql() As NpgsqlParameter
        Return New NpgsqlParameter With {.NpgsqlDbType = DbType, .Value = If(Value, DBNull.Value)}
    End Function
End Class

Friend Class TdsSession

#Region "Fields"

    Private Const mcstrServer As String = "STANDIN"
    Private Shared ReadOnly mabytCollation As Byte() = {&H9, &H4, &HD0, &H0, &H34}   ' SQL_Latin1_General_CP1_CI_AS
    Private Shared ReadOnly mdtBase As New DateTime(1900, 1, 1)
    Private Shared mintSpidSeq As Integer = 50

    Private ReadOnly mcClient As TcpClient
    Private ReadOnly mintSpid As Integer
    Private ReadOnly mcOut As New MemoryStream     ' the reply being built (one TDS message)
    Private mcStream As NetworkStream
    Private mcPg As NpgsqlConnection
    Private mintPacketSize As Integer = 4096

#End Region

#Region "Session loop and packets"

    Public Sub New(cClient As TcpClient)
        mcClient = cClient
        mintSpid = Threading.Interlocked.Increment(mintSpidSeq)
    End Sub

    Public Sub Run()
        Try
            mcStream = mcClient.GetStream()
            Do
                Dim bytType As Byte, abytData As Byte() = Nothing
                If Not ReadMessage(bytType, abytData) Then Exit Do
                Select Case bytType
                    ' The PRELOGIN reply is one fixed byte sequence, sent whatever options the
                    ' client asked for, while SQL Server builds its reply from the client's
                    ' request, so no option is negotiated here.
                    Case &H12 : WBytes({0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF, &HF, 0, 7, &HD0, 0, 0, 2, 0, 0})
                    Case &H10 : If Not Login(abytData) Then Exit Do
                    Case &H1 : RunBatch(abytData)
                    Case &H3 : RunRpc(abytData)
                    ' An attention message only gets a DONE reply and nothing is cancelled,
                    ' because each message is fully answered before the next is read; SQL Server
                    ' would stop the running request.
                    Case &H6 : WriteDone(&HFD, &H20, 0, 0)
                    Case Else
                        WriteError(50000, 16, $"TDS message type {bytType} not supported")
                        WriteDone(&HFD, 2, 0, 0)
                End Select
                Flush()
            Loop
        Catch ex As Exception
            If Not (TypeOf ex Is IOException OrElse TypeOf ex Is SocketException) Then Console.Error.WriteLine(ex)
        Finally
            mcPg?.Dispose()
            mcClient.Dispose()
        End Try
    End Sub

    ''' <summary>Reads packets up to the one marked last; False at the end of the stream.</summary>
    Private Function ReadMessage(ByRef bytType As Byte, ByRef abytData As Byte()) As Boolean
        Dim ms As New MemoryStream, abytHead(7) As Byte
        Do
            If mcStream.ReadAtLeast(abytHead, 8, False) < 8 Then Return False
            bytType = abytHead(0)
            Dim abytBody(abytHead(2) * 256 + abytHead(3) - 9) As Byte
            mcStream.ReadExactly(abytBody)
            ms.Write(abytBody)
        Loop While (abytHead(1) And 1) = 0
        abytData = ms.ToArray()
        Return True
    End Function

    ''' <summary>Sends the reply built in mcOut as one tabular-result message cut into packets.</summary>
    Private Sub Flush()
        Dim abyt = mcOut.ToArray()
        mcOut.SetLength(0)
        Dim intPos = 0, intId = 1
        While intPos < abyt.Length
            Dim intChunk = Math.Min(mintPacketSize - 8, abyt.Length - intPos)
            Dim intLast = If(intPos + intChunk >= abyt.Length, 1, 0)
            mcStream.Write(New Byte() {4, intLast, (intChunk + 8) >> 8, (intChunk + 8) And 255, mintSpid >> 8, mintSpid And 255, intId And 255, 0})
            mcStream.Write(abyt, intPos, intChunk)
            intPos += intChunk : intId += 1
        End While
    End Sub

#End Region

#Region "Token writing"

    Private Sub WBytes(abyt As Byte())
        mcOut.Write(abyt, 0, abyt.Length)
    End Sub

    Private Sub WB(intValue As Integer)
        mcOut.WriteByte(CByte(intValue And 255))
    End Sub

    Private Sub WU16(intValue As Integer)
        WB(intValue) : WB(intValue >> 8)
    End Sub

    Private Sub WI32(intValue As Integer)
        WBytes(BitConverter.GetBytes(intValue))
    End Sub

    Private Sub WI64(lngValue As Long)
        WBytes(BitConverter.GetBytes(lngValue))
    End Sub

    Private Sub WBVar(strValue As String)
        WB(strValue.Length) : WBytes(Encoding.Unicode.GetBytes(strValue))
    End Sub

    Private Sub WriteDone(intToken As Integer, intStatus As Integer, intCurCmd As Integer, lngCount As Long)
        WB(intToken) : WU16(intStatus) : WU16(intCurCmd) : WI64(lngCount)
    End Sub

    Private Sub WriteError(intNumber As Integer, intClass As Integer, strMessage As String)
        If strMessage.Length > 4000 Then strMessage = strMessage.Substring(0, 4000)
        WB(&HAA) : WU16(4 + 1 + 1 + 2 + 2 * strMessage.Length + 1 + 2 * mcstrServer.Length + 1 + 4)
        WI32(intNumber) : WB(1) : WB(intClass)
        WU16(strMessage.Length) : WBytes(Encoding.Unicode.GetBytes(strMessage))
        WBVar(mcstrServer) : WBVar("") : WI32(1)
    End Sub

    Private Sub WriteEnvChange(intType As Integer, strNew As String, strOld As String)
        WB(&HE3) : WU16(3 + 2 * (strNew.Length + strOld.Length)) : WB(intType) : WBVar(strNew) : WBVar(strOld)
    End Sub

#End Region

#Region "Login"

    Private Function Login(d As Byte()) As Boolean
        Dim GetStr = Function(intAt As Integer) Encoding.Unicode.GetString(d, BitConverter.ToUInt16(d, intAt), BitConverter.ToUInt16(d, intAt + 2) * 2)
        ' Only a SQL login is handled: the user name and password from LOGIN7 are checked by
        ' PostgreSQL, and no integrated authentication is offered as SQL Server does.
        Dim strUser = GetStr(40), strDb = GetStr(68)
        Dim intPwAt = BitConverter.ToUInt16(d, 44), intPwLen = BitConverter.ToUInt16(d, 46) * 2
        Dim abytPw(intPwLen - 1) As Byte
        For k = 0 To intPwLen - 1
            Dim b = d(intPwAt + k) Xor &HA5
            abytPw(k) = CByte(((b << 4) Or (b >> 4)) And 255)
        Next
        Dim intPacket = BitConverter.ToInt32(d, 8)
        Dim cb As New NpgsqlConnectionStringBuilder With {.Host = gstrPgHost, .Port = gintPgPort, .Username = strUser,
            .Password = Encoding.Unicode.GetString(abytPw), .Database = strDb, .ApplicationName = GetStr(48), .Enlist = False, .Pooling = False}
        Try
            mcPg = New NpgsqlConnection(cb.ConnectionString)
            mcPg.Open()
        Catch ex As Exception
            mcPg?.Dispose() : mcPg = Nothing
            Dim pe = TryCast(ex, PostgresException)
            ' SQL Server gives the client only a generic login-failure text, but this stub appends
            ' PostgreSQL's reason to the message.
            WriteError(If(pe?.SqlState = "3D000", 4060, 18456), 14, $"Login failed for user '{strUser}'. {If(pe?.MessageText, ex.Message)}")
            WriteDone(&HFD, 2, 0, 0)
            Flush()
            Return False
        End Try
        If intPacket >= 512 AndAlso intPacket <= 32767 Then mintPacketSize = intPacket
        WriteEnvChange(1, strDb, "master")
        WBytes({&HE3, 8, 0, 7, 5}) : WBytes(mabytCollation) : WB(0)
        WriteEnvChange(4, mintPacketSize.ToString(CultureInfo.InvariantCulture), "4096")
        Const cstrProgram As String = "Microsoft SQL Server"
        ' LOGINACK always reports this program name and fixed version bytes, not anything from the
        ' PostgreSQL server behind it.
        WB(&HAD) : WU16(1 + 4 + 1 + 2 * cstrProgram.Length + 4) : WB(1) : WBytes({&H74, 0, 0, 4})
        WBVar(cstrProgram) : WBytes({&HF, 0, 7, &HD0})
        WriteDone(&HFD, 0, 0, 0)
        Return True
    End Function

#End Region

#Region "SQL batch and RPC"

    Private Sub RunBatch(d As Byte())
        Dim intHeaders = BitConverter.ToInt32(d, 0)
        If intHeaders < 0 OrElse intHeaders > d.Length Then intHeaders = 0
        RunStatements(Encoding.Unicode.GetString(d, intHeaders, d.Length - intHeaders), New List(Of TdsParam), False)
    End Sub

    Private Sub RunRpc(d As Byte())
        Dim p = BitConverter.ToInt32(d, 0)
        While p < d.Length
            Dim intNameLen As Integer = BitConverter.ToUInt16(d, p), strProc As String
            p += 2
            If intNameLen = &HFFFF Then
                Dim intId = BitConverter.ToUInt16(d, p)
                strProc = If(intId = 10, "sp_executesql", "procedure id " & intId)
                p += 2
            Else
                strProc = Encoding.Unicode.GetString(d, p, intNameLen * 2)
                p += intNameLen * 2
            End If
            p += 2                                               ' option flags
            Dim lst As New List(Of TdsParam)
            While p < d.Length AndAlso d(p) <> &HFF AndAlso d(p) <> &HFE AndAlso d(p) <> &H80
                lst.Add(ReadParam(d, p))
            End While
            Dim intMore = If(p < d.Length, 1, 0)
            p += 1
            ' Only sp_executesql runs, found by name or by procedure id 10. Any other stored
            ' procedure, which SQL Server would execute, gets error 2812 instead.
            If strProc.EndsWith("sp_executesql", StringComparison.OrdinalIgnoreCase) AndAlso lst.Count > 0 Then
                ' The second argument, the declaration list, is skipped, so declared types and
                ' OUTPUT parameters have no effect. Values go to PostgreSQL by position, typed
                ' from their TDS type.
                Dim blnOk = RunStatements(CStr(lst(0).Value), lst.Skip(2).ToList(), True)
                WB(&H79) : WI32(If(blnOk, 0, -6))
                WriteDone(&HFE, intMore Or If(blnOk, 0, 2), 0, 0)
            Else
                WriteError(2812, 16, $"Could not find stored procedure '{strProc}'.")
                WriteDone(&HFE, intMore Or 2, 0, 0)
            End If
        End While
    End Sub

    ''' <summary>Reads one RPC parameter (name, status, TYPE_INFO, value) at p.</summary>
    Private Function ReadParam(d As Byte(), ByRef p As Integer) As TdsParam
        Dim prm As New TdsParam With {.Name = Encoding.Unicode.GetString(d, p + 1, d(p) * 2)}
        p += 1 + d(p) * 2 + 1                                    ' name, status
        Dim intType As Integer = d(p)
        p += 1
        Select Case intType
            Case &H26, &H68, &H6D, &H6F, &H24                   ' INTN, BITN, FLTN, DATETIMN, GUID
                Dim intLen As Integer = d(p + 1)
                p += 2
                Select Case intType
                    Case &H26 : prm.DbType = If(intLen = 8, NpgsqlDbType.Bigint, If(intLen = 4, NpgsqlDbType.Integer, NpgsqlDbType.Smallint))
                    Case &H68 : prm.DbType = NpgsqlDbType.Boolean
                    Case &H6D : prm.DbType = If(intLen = 4, NpgsqlDbType.Real, NpgsqlDbType.Double)
                    Case &H6F : prm.DbType = NpgsqlDbType.Timestamp
                    Case &H24 : prm.DbType = NpgsqlDbType.Uuid
                End Select
                If intLen > 0 Then prm.Value = FixedValue(intType, d, p, intLen)
                p += intLen
            Case &H6A, &H6C                                      ' DECIMALN, NUMERICN
                Dim intScale As Integer = d(p + 2), intLen As Integer = d(p + 3)
                p += 4
                prm.DbType = NpgsqlDbType.Numeric
                If intLen > 0 Then
                    Dim abyt(11) As Byte
                    Array.Copy(d, p + 1, abyt, 0, Math.Min(12, intLen - 1))
                    prm.Value = New Decimal(BitConverter.ToInt32(abyt, 0), BitConverter.ToInt32(abyt, 4), BitConverter.ToInt32(abyt, 8), d(p) = 0, CByte(intScale))
                End If
                p += intLen
            Case &HE7, &HA7, &HAF, &HEF, &HA5, &HAD              ' (N)VARCHAR, (N)CHAR, VARBINARY, BINARY
                Dim intMax As Integer = BitConverter.ToUInt16(d, p)
                p += 2
                Dim blnBinary = intType = &HA5 OrElse intType = &HAD
                ' The five collation bytes are skipped, and CHAR, VARCHAR and TEXT bytes are later
                ' read as Latin-1 whatever collation the client sent.
                If Not blnBinary Then p += 5
                Dim abyt As Byte() = Nothing
                If intMax = &HFFFF Then
                    abyt = ReadPlp(d, p)
                Else
                    Dim intLen As Integer = BitConverter.ToUInt16(d, p)
                    p += 2
                    If intLen <> &HFFFF Then abyt = d.AsSpan(p, intLen).ToArray() : p += intLen
                End If
                SetVarValue(prm, intType, abyt)
            Case &H63, &H23, &H22                                ' NTEXT, TEXT, IMAGE
                p += If(intType = &H22, 4, 9)
                Dim intLen = BitConverter.ToInt32(d, p)
                p += 4
                SetVarValue(prm, intType, If(intLen < 0, Nothing, d.AsSpan(p, intLen).ToArray()))
                p += Math.Max(intLen, 0)
            Case Else
                ' Types outside this list, such as MONEYN, DATEN or DATETIME2N, throw here, and
                ' Run then logs the exception and closes the connection; SQL Server accepts those
                ' types.
                Throw New NotSupportedException($"TDS parameter type {intType} not supported")
        End Select
        Return prm
    End Function

    Private Shared Function FixedValue(intType As Integer, d As Byte(), p As Integer, intLen As Integer) As Object
        Select Case intType
            Case &H26
                Select Case intLen
                    Case 1 : Return CShort(d(p))
                    Case 2 : Return BitConverter.ToInt16(d, p)
                    Case 4 : Return BitConverter.ToInt32(d, p)
                    Case Else : Return BitConverter.ToInt64(d, p)
                End Select
            Case &H68 : Return d(p) <> 0
            Case &H6D : Return If(intLen = 4, CObj(BitConverter.ToSingle(d, p)), BitConverter.ToDouble(d, p))
            Case &H6F
                If intLen = 4 Then Return mdtBase.AddDays(BitConverter.ToUInt16(d, p)).AddMinutes(BitConverter.ToUInt16(d, p + 2))
                Return mdtBase.AddDays(BitConverter.ToInt32(d, p)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(d, p + 4) * 10 / 3.0))
            Case Else : Return New Guid(d.AsSpan(p, 16))
        End Select
    End Function

    Private Shared Sub SetVarValue(prm As TdsParam, intType As Integer, abyt As Byte())
        Select Case intType
            Case &HA5, &HAD, &H22 : prm.DbType = NpgsqlDbType.Bytea : prm.Value = abyt
            Case &HA7, &HAF, &H23 : prm.Value = If(abyt Is Nothing, Nothing, Encoding.Latin1.GetString(abyt))
            Case Else : prm.Value = If(abyt Is Nothing, Nothing, Encoding.Unicode.GetString(abyt))
        End Select
    End Sub

    Private Shared Function ReadPlp(d As Byte(), ByRef p As Integer) As Byte()
        Dim lngTotal = BitConverter.ToUInt64(d, p)
        p += 8
        If lngTotal = UInt64.MaxValue Then Return Nothing
        Dim ms As New MemoryStream
        Do
            Dim intChunk = BitConverter.ToInt32(d, p)
            p += 4
            If intChunk = 0 Then Exit Do
            ms.Write(d, p, intChunk)
            p += intChunk
        Loop
        Return ms.ToArray()
    End Function

#End Region

#Region "Running statements"

    ''' <summary>Runs the statements one by one; stops at the first error (ERROR + DONE_ERROR). True when all succeeded.</summary>
    Private Function RunStatements(strSql As String, lstParams As List(Of TdsParam), blnInProc As Boolean) As Boolean
        ' The batch ends at the first failing statement, while SQL Server carries on after many
        ' statement-level errors such as a key violation.
        Dim lst = SqlText.SplitStatements(strSql)
        Dim intDone = If(blnInProc, &HFF, &HFD)
        Dim lstNames = lstParams.Select(Function(x) x.Name).ToList()
        If lst.Count = 0 AndAlso Not blnInProc Then WriteDone(&HFD, 0, 0, 0)
        For i = 0 To lst.Count - 1
            Dim intMore = If(blnInProc OrElse i < lst.Count - 1, 1, 0)
            Dim lngStart = mcOut.Length
            Try
                Dim st = SqlText.Rewrite(lst(i), lstNames)
                If st.IsSetOption Then
                    WriteDone(intDone, intMore, 0, 0)
                Else
                    Execute(st, lstParams, intDone, intMore)
                End If
            Catch ex As Exception
                mcOut.SetLength(lngStart)
                Dim pe = TryCast(ex, PostgresException)
                WriteError(ErrorNumber(pe?.SqlState), 16, If(pe?.MessageText, ex.Message))
                WriteDone(intDone, 2 Or If(blnInProc, 1, 0), 0, 0)
                Return False
            End Try
        Next
        Return True
    End Function

    ''' <summary>
    ''' Only these SQLSTATE codes map to SQL Server error numbers. Every other failure becomes
    ''' 50000, and RunStatements always sends severity 16.
    ''' </summary>
    Private Shared Function ErrorNumber(strState As String) As Integer
        Select Case strState
            Case "23505" : Return 2627
            Case "23503" : Return 547
            Case "23502" : Return 515
            Case "42P01" : Return 208
            Case "42703" : Return 207
            Case "42601" : Return 102
            Case "42883" : Return 195
            Case "22P02" : Return 245
            Case "22007" : Return 241
            Case "22008" : Return 242
            Case "22012" : Return 8134
            Case Else : Return 50000
        End Select
    End Function

    Private Sub Execute(st As SqlStatement, lstParams As List(Of TdsParam), intDone As Integer, intMore As Integer)
        Using cmd As New NpgsqlCommand(st.Text, mcPg)
            For Each k In st.Used
                cmd.Parameters.Add(lstParams(k).ToNpgsql())
            Next
            Using rd = cmd.ExecuteReader()
                If rd.FieldCount = 0 Then
                    Dim n = rd.RecordsAffected
                    WriteDone(intDone, intMore Or If(n >= 0, &H10, 0), &HC3, Math.Max(n, 0))
                    Return
                End If
                Dim lstRows As New List(Of Object())
                While rd.Read()
                    Dim aobj(rd.FieldCount - 1) As Object
                    rd.GetValues(aobj)
                    lstRows.Add(aobj)
                End While
                WriteResult(rd, lstRows, st.Words)
                WriteDone(intDone, intMore Or &H10, &HC1, lstRows.Count)
            End Using
        End Using
    End Sub

#End Region

#Region "Result sets"

    ''' <summary>COLMETADATA and ROWs; types follow the .NET type Npgsql reports.</summary>
    Private Sub WriteResult(rd As NpgsqlDataReader, lstRows As List(Of Object()), lstWords As List(Of String))
        Dim n = rd.FieldCount
        Dim aintType(n - 1) As Integer, aintSize(n - 1) As Integer, aintScale(n - 1) As Integer, ablnMax(n - 1) As Boolean
        ' Column types come only from the .NET type. Text is always NVARCHAR, dates and timestamps
        ' always DATETIME, and decimals always precision 38 with the largest scale seen in the
        ' rows, so these types can differ from what SQL Server would report.
        For c = 0 To n - 1
            Dim t = rd.GetFieldType(c)
            If t Is GetType(DateOnly) Then t = GetType(DateTime)
            Select Case If(t Is GetType(Guid), TypeCode.Object, Type.GetTypeCode(t))
                Case TypeCode.Int16 : aintType(c) = &H26 : aintSize(c) = 2
                Case TypeCode.Int32 : aintType(c) = &H26 : aintSize(c) = 4
                Case TypeCode.Int64 : aintType(c) = &H26 : aintSize(c) = 8
                Case TypeCode.Boolean : aintType(c) = &H68 : aintSize(c) = 1
                Case TypeCode.Single : aintType(c) = &H6D : aintSize(c) = 4
                Case TypeCode.Double : aintType(c) = &H6D : aintSize(c) = 8
                Case TypeCode.DateTime : aintType(c) = &H6F
                Case TypeCode.Decimal : aintType(c) = &H6A
                Case Else : aintType(c) = If(t Is GetType(Guid), &H24, If(t Is GetType(Byte()), &HA5, &HE7))
            End Select
            For Each r In lstRows
                Dim v = r(c)
                If v Is DBNull.Value Then Continue For
                If TypeOf v Is DateOnly Then r(c) = DirectCast(v, DateOnly).ToDateTime(TimeOnly.MinValue)
                Select Case aintType(c)
                    Case &H6A : aintScale(c) = Math.Max(aintScale(c), (Decimal.GetBits(v)(3) >> 16) And 255)
                    Case &HA5 : If DirectCast(v, Byte()).Length > 8000 Then ablnMax(c) = True
                    Case &HE7
                        r(c) = Convert.ToString(v, CultureInfo.InvariantCulture)
                        If r(c).Length > 4000 Then ablnMax(c) = True
                End Select
            Next
        Next
        WB(&H81) : WU16(n)
        For c = 0 To n - 1
            WI32(0) : WU16(1) : WB(aintType(c))
            Select Case aintType(c)
                Case &H26, &H68, &H6D : WB(aintSize(c))
                Case &H6F : WB(8)
                Case &H6A : WB(17) : WB(38) : WB(aintScale(c))
                Case &H24 : WB(16)
                Case &HA5 : WU16(If(ablnMax(c), &HFFFF, 8000))
                Case &HE7 : WU16(If(ablnMax(c), &HFFFF, 8000)) : WBytes(mabytCollation)
            End Select
            WBVar(SqlText.ColumnName(rd.GetName(c), lstWords))
        Next
        For Each r In lstRows
            WB(&HD1)
            For c = 0 To n - 1
                WriteValue(aintType(c), aintSize(c), aintScale(c), ablnMax(c), r(c))
            Next
        Next
    End Sub

    Private Sub WriteValue(intType As Integer, intSize As Integer, intScale As Integer, blnMax As Boolean, v As Object)
        Dim blnNull = v Is DBNull.Value OrElse v Is Nothing
        Select Case intType
            Case &HA5, &HE7
                Dim abyt As Byte() = If(blnNull, Nothing, If(intType = &HA5, DirectCast(v, Byte()), Encoding.Unicode.GetBytes(CStr(v))))
                If Not blnMax Then
                    If abyt Is Nothing Then WU16(&HFFFF) Else WU16(abyt.Length) : WBytes(abyt)
                ElseIf abyt Is Nothing Then
                    WI64(-1)
                Else
                    WI64(abyt.Length)
                    If abyt.Length > 0 Then WI32(abyt.Length) : WBytes(abyt)
                    WI32(0)
                End If
                Return
        End Select
        If blnNull Then WB(0) : Return
        Select Case intType
            Case &H26 : WB(intSize) : mcOut.Write(BitConverter.GetBytes(CLng(v)), 0, intSize)
            Case &H68 : WB(1) : WB(If(CBool(v), 1, 0))
            Case &H6D : WB(intSize) : WBytes(If(intSize = 4, BitConverter.GetBytes(CSng(v)), BitConverter.GetBytes(CDbl(v))))
            Case &H24 : WB(16) : WBytes(DirectCast(v, Guid).ToByteArray())
            Case &H6F
                Dim dt As DateTime = v
                Dim intDays = (dt.Date - mdtBase).Days
                Dim lngTicks = CLng(Math.Round(dt.TimeOfDay.Ticks * 300.0 / TimeSpan.TicksPerSecond, MidpointRounding.AwayFromZero))
                If lngTicks >= 25920000 Then intDays += 1 : lngTicks = 0
                WB(8) : WI32(intDays) : WI32(CInt(lngTicks))
            Case &H6A
                Dim dec As Decimal = v
                Dim aint = Decimal.GetBits(dec)
                Dim big = (New BigInteger(aint(2) And &HFFFFFFFFL) << 64) + (New BigInteger(aint(1) And &HFFFFFFFFL) << 32) + New BigInteger(aint(0) And &HFFFFFFFFL)
                big *= BigInteger.Pow(10, intScale - ((aint(3) >> 16) And 255))
                Dim abyt(15) As Byte, abytBig = big.ToByteArray()
                Array.Copy(abytBig, abyt, Math.Min(16, abytBig.Length))
                WB(17) : WB(If(dec < 0, 0, 1)) : WBytes(abyt)
        End Select
    End Sub

#End Region

End Class
