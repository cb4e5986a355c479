' Checks the wizard's costing fields (a nominal and one or two accounts) against the nominal,
' account and ledger tables before an item is accepted. CompleteMasks turns typed masks into real
' codes. It expands the mask letters into SQL LIKE patterns, lets the user pick a match from a
' search list, and confirms the pick with an exact count query. It then writes the code back into
' the text box and reports any field it could not resolve. ValidateMasks re-reads the same three
' text boxes and returns a numeric code for the first failed check, so it judges whatever
' CompleteMasks left there. ValidateReferenceFields separately requires a value in each ticked
' reference field, and all three work only through form controls and gdl settings.
Imports System.Data.SqlClient
Imports FenbeNix.Common
Imports FenbeNix.Net

Partial Public Class frmWizard
    Inherits FenbeNix.Net.frmMasterWizardForm

#Region "Form Functions"
    ''' <summary>
    ''' Returns True when every field it checked resolved to an open code, and False after one
    ''' warning that names the failing fields. A failed nominal jumps straight to Done, so the
    ''' accounts are then neither resolved nor reported. An empty ledger clears the account boxes
    ''' and leaves them counted as passing.
    ''' </summary>
    Private Function CompleteMasks() As Boolean
        Dim wild As Boolean, result As Boolean
        Dim strCmd As String, strNomMask As String, strAcc1Mask As String, strAcc2Mask As String, strDept As String
        Dim blnNomOK As Boolean, blnAcc1OK As Boolean, blnAcc2OK As Boolean, strMsg As String
        Dim blnWildCardLedger As Boolean, strLedger As String
        Dim sqlConn As SqlClient.SqlConnection
        Dim sqlcmd As SqlClient.SqlCommand
        Dim sqladpt As SqlClient.SqlDataAdapter
        Dim ds As DataSet
        Dim msg As String
        Dim cols() As String
        Dim rslt As clsSearchResult

        ' All flags start as passing, and a field fails only when its exact-match count is zero
        ' and no retry remains. Any field that is skipped is therefore never reported.
        result = True
        blnNomOK = True
        blnAcc1OK = True
        blnAcc2OK = True

        'Create the connection to DREAM.
        sqlConn = New SqlClient.SqlConnection
        ' The connection is opened once and reused by every count query in the three loops below;
        ' it is closed at the end, after Done.
        sqlConn.ConnectionString = gdl.ConnectString
        sqlConn.Open()


        ' The selected department code is what each 'm' in any of the three masks is replaced
        ' with.
        strDept = CStr(cboDepts.SelectedValue)
        strNomMask = txtNominal.Text

        'Do the nominal.
        'If the mask contains the department code then replace it.
        If InStr(1, strNomMask, "m") > 0 Then
            ' Replace's fourth argument is the start position, not a count, so every 'm' is
            ' swapped. Example: mask 'm10' with department '45' becomes '4510'. The flag grants
            ' one retry later that widens 'm' to '%' if this department-specific code does not
            ' exist.
            strNomMask = Replace(strNomMask, "m", strDept, 1)
            blnWildCardLedger = True
        End If

        'If the mask contains meta-wildcards then replace them with wildcards.
        If InStr(1, strNomMask, "n") > 0 Then
            'SQL-style.
            strNomMask = Replace(strNomMask, "n", "%")
            ' 'n' becomes '%', any run of characters. This runs after the department swap, so an
            ' 'n' or 'a' inside the department code is converted as well.
            wild = True
        End If
        ' 'a' becomes '_', exactly one character. Example: '45aan' becomes '45__%', matching 45,
        ' then any two characters, then anything.
        If InStr(1, strNomMask, "a") > 0 Then
            'SQL-style.
            strNomMask = Replace(strNomMask, "a", "_")
            wild = True
        End If

        'Get a nominal to complete the input mask.

        'If the mask contains wildcards or meta-wildcards then launch a search to find the correct entry.
        If wild = True Then
            ' The search list is given this query as text, so single quotes in the company code
            ' and mask are doubled to keep each literal intact; only codes open for input are
            ' offered.
            strCmd = "SELECT NOMINAL, TITLE FROM SQSDBA.M_NOMINAL WHERE COMPANYCODE = '" & Replace(gdl.CompanyCode, "'", "''") & "' AND INPUTALLOWED = 'Y'"
            strCmd = strCmd & " AND NOMINAL LIKE '" & Replace(strNomMask, "'", "''") & "'"

            cols = New String() {"Nominal", "Title"}
            ' A DreamVersion of 0 uses the wording 'expense code' and any other value uses
            ' 'nominal'; the same split labels the failure message at Done.
            If gdl.DreamVersion = 0 Then
                msg = "Select a valid expense code"
            Else
                msg = "Select a valid nominal"
            End If
            rslt = clsCommonForms.ShowSearchListDoubleForm(gdl, "Select Nominal", msg, cols, strCmd, False, "", True, Nothing)
            If rslt IsNot Nothing Then
                ' A cancelled or empty pick leaves the pattern itself in strNomMask, which then
                ' fails the exact count below unless a code literally equals it.
                If rslt.strCode <> "" Then strNomMask = rslt.strCode
            End If
        End If

        ' Runs at most twice. The first pass tests the resolved code. Only if that code is missing
        ' and the mask held 'm' does a second search run before the test repeats, and the flag is
        ' then cleared so a second miss ends the loop.
        Do

            'Create pick entry command.
            strCmd = "SELECT COUNT(*) FROM SQSDBA.M_NOMINAL" & vbCrLf
            strCmd = strCmd & " WHERE NOMINAL = @Nominal" & vbCrLf
            strCmd = strCmd & " AND INPUTALLOWED = 'Y'" & vbCrLf
            strCmd = strCmd & " AND COMPANYCODE = @CompanyCode"


            ' Exact match on the chosen code, passed as parameters. COUNT(*) with no GROUP BY
            ' always yields one row, so Rows(0) exists even when nothing matches.
            sqlcmd = New SqlClient.SqlCommand(strCmd, sqlConn)
            sqlcmd.Parameters.AddWithValue("@Nominal", strNomMask)
            sqlcmd.Parameters.AddWithValue("@CompanyCode", gdl.CompanyCode)
            sqladpt = New SqlClient.SqlDataAdapter
            ds = New DataSet("dsLookup")

            sqladpt.SelectCommand = sqlcmd
            sqladpt.Fill(ds, "Lookup")

            'Update the field by the value in the text box.
            With ds.Tables(0)
                ' A zero count covers both a missing code and one closed for input; the two cases
                ' are not told apart here.
                If CInt(.Rows(0)(0)) = 0 Then
                    blnNomOK = False
                    If blnWildCardLedger = True Then
                        ' Set back to passing because the loop re-tests the new pick; it only
                        ' stays True if that pick exists.
                        blnNomOK = True
                        strNomMask = txtNominal.Text
                        ' The retry starts again from the typed text and widens only 'm', to '%';
                        ' any 'n' or 'a' stays a literal letter this time. Example: 'm10' becomes
                        ' '%10', so codes for any department ending in 10 are offered.
                        strNomMask = Replace(strNomMask, "m", "%")

                        strCmd = "SELECT NOMINAL, TITLE FROM SQSDBA.M_NOMINAL WHERE COMPANYCODE = '" & Replace(gdl.CompanyCode, "'", "''") & "' AND INPUTALLOWED = 'Y'"
                        strCmd = strCmd & " AND NOMINAL LIKE '" & Replace(strNomMask, "'", "''") & "'"

                        cols = New String() {"Nominal", "Title"}
                        If gdl.DreamVersion = 0 Then
                            msg = "Select a valid expense code"
                        Else
                            msg = "Select a valid nominal"
                        End If

                        rslt = clsCommonForms.ShowSearchListDoubleForm(gdl, "Select Nominal", msg, cols, strCmd, False, "", True, Nothing)
                        If rslt IsNot Nothing Then
                            If rslt.strCode <> "" Then strNomMask = rslt.strCode
                        End If

                        blnWildCardLedger = False
                    Else
                        ' The nominal is unusable, so the ledger and account steps are skipped
                        ' entirely and Done reports only the nominal.
                        GoTo Done
                    End If
                Else
                    ' Only a confirmed code is written back, so the text box keeps what was typed
                    ' when the nominal fails.
                    txtNominal.Text = strNomMask
                    Exit Do
                End If
            End With


        Loop

        sqladpt = Nothing
        ds = Nothing


        ' Both flags are reset because each field's mask is judged on its own letters.
        blnWildCardLedger = False
        wild = False

        'Get the corresponding ledger.
        strLedger = clsDreamLookups.GetLedgerFromNominal(gdl, strNomMask, "", "", False)
        ' The ledger comes from the resolved nominal, with False here and True for the second
        ' account later. An empty result is treated as needing no accounts, so both boxes are
        ' cleared and both account flags stay passing.
        If strLedger = "" Then
            txt1Acc.Text = ""
            txt2Acc.Text = ""
        Else

            'Do the account.

            'Get the account mask.
            strAcc1Mask = txt1Acc.Text

            'If the mask contains the department code then replace it.
            If InStr(1, strAcc1Mask, "m") > 0 Then
                ' Same mask rules as the nominal: every 'm' becomes the department code, then 'n'
                ' and 'a' become LIKE wildcards.
                strAcc1Mask = Replace(strAcc1Mask, "m", strDept, 1)
                blnWildCardLedger = True
            End If
            'If the mask contains meta-wildcards then replace them with wildcards.
            If InStr(1, strAcc1Mask, "n") > 0 Then
                'SQL-style.
                strAcc1Mask = Replace(strAcc1Mask, "n", "%")
                wild = True
            End If
            If InStr(1, strAcc1Mask, "a") > 0 Then
                'SQL-style.
                strAcc1Mask = Replace(strAcc1Mask, "a", "_")
                wild = True
            End If

            'Get an account to complete the input mask.

            'If the mask contains wildcards or meta-wildcards then launch a search to find the correct entry.
            If wild = True Then
                ' Candidates are limited to open accounts in the ledger belonging to the resolved
                ' nominal.
                strCmd = "SELECT ACCOUNT, TITLE FROM SQSDBA.M_ACCOUNT WHERE LEDGER = '" & Replace(strLedger, "'", "''") & "' AND INPUTALLOWED = 'Y'"
                strCmd = strCmd & " AND ACCOUNT LIKE '" & Replace(strAcc1Mask, "'", "''") & "'"

                cols = New String() {"Account", "Title"}
                msg = "Select a valid account"
                rslt = clsCommonForms.ShowSearchListDoubleForm(gdl, "Select Account", msg, cols, strCmd, False, "", True, Nothing)
                If rslt IsNot Nothing Then
                    If rslt.strCode <> "" Then strAcc1Mask = rslt.strCode
                End If
            End If

            ' Same two-pass loop as the nominal, but a final miss only exits the loop. That leaves
            ' blnAcc1OK False and moves on to the second account rather than jumping to Done.
            Do

                'Create pick entry command.
                strCmd = "SELECT COUNT(*) FROM SQSDBA.M_ACCOUNT" & vbCrLf
                strCmd = strCmd & " WHERE LEDGER = @Ledger" & vbCrLf
                strCmd = strCmd & " AND INPUTALLOWED = 'Y'" & vbCrLf
                strCmd = strCmd & " AND ACCOUNT = @Account" & vbCrLf


                sqlcmd = New SqlClient.SqlCommand(strCmd, sqlConn)
                sqlcmd.Parameters.AddWithValue("@Ledger", strLedger)
                sqlcmd.Parameters.AddWithValue("@Account", strAcc1Mask)
                sqladpt = New SqlClient.SqlDataAdapter
                ds = New DataSet("dsLookup")

                sqladpt.SelectCommand = sqlcmd
                sqladpt.Fill(ds, "Lookup")

                'Update the field by the value in the text box.
                With ds.Tables(0)
                    If CInt(.Rows(0)(0)) = 0 Then
                        blnAcc1OK = False
                        If blnWildCardLedger = True Then
                            blnAcc1OK = True
                            strAcc1Mask = txt1Acc.Text
                            ' As with the nominal, only 'm' is widened on the retry.
                            strAcc1Mask = Replace(strAcc1Mask, "m", "%")

                            strCmd = "SELECT ACCOUNT, TITLE FROM SQSDBA.M_ACCOUNT WHERE LEDGER = '" & Replace(strLedger, "'", "''") & "' AND INPUTALLOWED = 'Y'"
                            strCmd = strCmd & " AND ACCOUNT LIKE '" & Replace(strAcc1Mask, "'", "''") & "'"

                            cols = New String() {"Account", "Title"}
                            msg = "Select a valid account"
                            rslt = clsCommonForms.ShowSearchListDoubleForm(gdl, "Select Account", msg, cols, strCmd, False, "", True, Nothing)
                            If rslt IsNot Nothing Then
                                If rslt.strCode <> "" Then strAcc1Mask = rslt.strCode
                            End If

                            blnWildCardLedger = False
                        Else
                            ' The typed text stays in txt1Acc and the failure is reported at Done.
                            Exit Do
                        End If
                    Else
                        ' The box is updated only with a confirmed code.
                        txt1Acc.Text = strAcc1Mask
                        Exit Do
                    End If
                End With

            Loop

            sqladpt = Nothing
            ds = Nothing


            'Do the 2nd account, if this version has it.
            If gdl.DreamVersion > 0 Then
                ' The second account is resolved only when DreamVersion is above 0; otherwise
                ' blnAcc2OK stays True and is never reported.
                blnWildCardLedger = False
                wild = False

                'Get the corresponding ledger.
                strLedger = clsDreamLookups.GetLedgerFromNominal(gdl, strNomMask, "", "", True)
                ' With no second ledger the box is cleared and Done is reached, with the first
                ' account's result already recorded.
                If strLedger = "" Then txt2Acc.Text = "" : GoTo Done

                'Get the account mask.
                strAcc2Mask = txt2Acc.Text

                'If the mask contains the department code then replace it.
                If InStr(1, strAcc2Mask, "m") > 0 Then
                    strAcc2Mask = Replace(strAcc2Mask, "m", strDept, 1)
                    blnWildCardLedger = True
                End If

                'If the mask contains meta-wildcards then replace them with wildcards.
                If InStr(1, strAcc2Mask, "n") > 0 Then
                    'SQL-style.
                    strAcc2Mask = Replace(strAcc2Mask, "n", "%")
                    wild = True
                End If
                If InStr(1, strAcc2Mask, "a") > 0 Then
                    'SQL-style.
                    strAcc2Mask = Replace(strAcc2Mask, "a", "_")
                    wild = True
                End If

                'Get a 2nd account to complete the input mask.

                'If the mask contains wildcards or meta-wildcards then launch a search to find the correct entry.
                If wild = True Then
                    strCmd = "SELECT ACCOUNT, TITLE FROM SQSDBA.M_ACCOUNT WHERE LEDGER = '" & Replace(strLedger, "'", "''") & "' AND INPUTALLOWED = 'Y'"
                    strCmd = strCmd & " AND ACCOUNT LIKE '" & Replace(strAcc2Mask, "'", "''") & "'"

                    cols = New String() {"Account", "Title"}
                    msg = "Select a valid account"
                    rslt = clsCommonForms.ShowSearchListDoubleForm(gdl, "Select Account", msg, cols, strCmd, False, "", True, Nothing)
                    If rslt IsNot Nothing Then
                        If rslt.strCode <> "" Then strAcc2Mask = rslt.strCode
                    End If
                End If

                ' Same two-pass loop as the first account, checked against the second ledger.
                Do

                    'Create pick entry command.
                    strCmd = "SELECT COUNT(*) FROM SQSDBA.M_ACCOUNT" & vbCrLf
                    strCmd = strCmd & " WHERE LEDGER = @Ledger" & vbCrLf
                    strCmd = strCmd & " AND INPUTALLOWED = 'Y'" & vbCrLf
                    strCmd = strCmd & " AND ACCOUNT = @Account" & vbCrLf

                    sqlcmd = New SqlClient.SqlCommand(strCmd, sqlConn)
                    sqlcmd.Parameters.AddWithValue("@Ledger", strLedger)
                    sqlcmd.Parameters.AddWithValue("@Account", strAcc2Mask)
                    sqladpt = New SqlClient.SqlDataAdapter
                    ds = New DataSet("dsLookup")

                    sqladpt.SelectCommand = sqlcmd
                    sqladpt.Fill(ds, "Lookup")

                    'Update the field by the value in the text box.
                    With ds.Tables(0)
                        If CInt(.Rows(0)(0)) = 0 Then
                            blnAcc2OK = False
                            If blnWildCardLedger = True Then
                                blnAcc2OK = True
                                strAcc2Mask = txt2Acc.Text
                                strAcc2Mask = Replace(strAcc2Mask, "m", "%")

                                strCmd = "SELECT ACCOUNT, TITLE FROM SQSDBA.M_ACCOUNT WHERE LEDGER = '" & Replace(strLedger, "'", "''") & "' AND INPUTALLOWED = 'Y'"
                                strCmd = strCmd & " AND ACCOUNT LIKE '" & Replace(strAcc2Mask, "'", "''") & "'"

                                cols = New String() {"Account", "Title"}

                                msg = "Select a valid account"
                                rslt = clsCommonForms.ShowSearchListDoubleForm(gdl, "Select Account", msg, cols, strCmd, False, "", True, Nothing)
                                If rslt IsNot Nothing Then
                                    If rslt.strCode <> "" Then strAcc2Mask = rslt.strCode
                                End If

                                blnWildCardLedger = False
                            Else
                                ' A final miss leaves blnAcc2OK False, and leaving the loop leads
                                ' straight on to Done.
                                Exit Do
                            End If
                        Else
                            txt2Acc.Text = strAcc2Mask
                            Exit Do
                        End If
                    End With

                Loop

            End If
            result = True
        End If

' Reached by normal flow and by each GoTo. One message is built from whichever flags are False.
Done:
        'Check the nominal.
        strMsg = ""
        If gdl.DreamVersion = 0 Then
            If blnNomOK = False Then
                strMsg = "expense code"
            End If
        Else
            If blnNomOK = False Then
                strMsg = "nominal"
            End If
        End If

        'Check the accounts.

        If gdl.DreamVersion = 0 Then
            If blnAcc1OK = False Then
                If strMsg = "" Then strMsg = "account" Else strMsg = strMsg & " and account"
            End If
        Else
            ' Example: with DreamVersion above 0 and both accounts failing, the text reads 'cost
            ' centre and 2nd account'; with DreamVersion 0 and the nominal and account failing, it
            ' reads 'expense code and account'.
            If blnAcc1OK = False Then
                If strMsg = "" Then strMsg = "cost centre" Else strMsg = strMsg & " and cost centre"
            End If
        End If

        If gdl.DreamVersion > 0 Then
            If blnAcc2OK = False Then
                If strMsg = "" Then strMsg = "2nd account" Else strMsg = strMsg & " and 2nd account"
            End If
        End If

        ' Any failure shows a single warning and turns the result False.
        If strMsg <> "" Then
            MessageBox.Show("Your item can't be added because the" & vbNewLine & strMsg & vbNewLine & _
            "can't be found in the database." & vbNewLine & _
            "The choices you have entered do not match the item's costing requirements." & vbNewLine & _
            "Please note that this is NOT A BUG. You need to select valid data.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)

            result = False
        End If

        ' Closed here on every path that reaches Done.
        sqlConn.Close()

        Return result
    End Function


    ''' <summary>
    ''' Returns 20 when the nominal and accounts pass, otherwise the code of the first failure
    ''' found. 1 means the nominal is missing and 2 that it is closed. 4 means a first account was
    ''' entered for a nominal with no ledger. 3 means a second account was entered while its ledger,
    ''' or the first, is "None". 5 and 9 mean the first or second ledger is closed. 7 and 11 mean
    ''' the first or second account is missing. 8 and 12 mean the first or second account is closed.
    ''' 6 and 10 mean the first or second account is blank where its ledger needs one. The order of
    ''' the checks decides which code comes back.
    ''' </summary>
    Private Function ValidateMasks() As Integer

        Dim strNom As String, strAcc1 As String, strAcc2 As String
        Dim sqlConn As New SqlClient.SqlConnection
        ' Index 0 holds the ledger for the first account and index 1 the L3LEDGER value for the
        ' second.
        Dim astrLedger(1) As String
        Dim sqlCmd As SqlClient.SqlCommand
        Dim sqlAdpt As SqlClient.SqlDataAdapter
        Dim ds As DataSet
        Dim dr As DataRow
        Dim strCmd As String

        'Get the current nominal and accounts.
        strNom = txtNominal.Text
        strAcc1 = txt1Acc.Text
        strAcc2 = txt2Acc.Text

        'Create the connection to DREAM.
        sqlConn.ConnectionString = gdl.ConnectString
        sqlConn.Open()

        ' Every return below, early ones included, closes the connection on the way out.
        Try

            'Validate the masks against the current data. First the nominal.

            'Get the validation information from the database.
            strCmd = "SELECT COUNT(*), MIN(INPUTALLOWED)"
            strCmd = strCmd & " FROM SQSDBA.M_NOMINAL"
            strCmd = strCmd & " WHERE NOMINAL = @Nominal"
            strCmd = strCmd & " AND COMPANYCODE = @CompanyCode"

            sqlCmd = New SqlClient.SqlCommand(strCmd, sqlConn)
            sqlCmd.Parameters.AddWithValue("@Nominal", strNom)
            sqlCmd.Parameters.AddWithValue("@CompanyCode", gdl.CompanyCode)
            sqlAdpt = New SqlClient.SqlDataAdapter
            ds = New DataSet("dsLookup")

            sqlAdpt.SelectCommand = sqlCmd
            sqlAdpt.Fill(ds, "Lookup")

            ' An aggregate query always returns one row. MIN(INPUTALLOWED) is 'N' if any matching
            ' row is 'N', since 'N' sorts before 'Y'.
            dr = ds.Tables(0).Rows(0)

            ' The count is tested before the flag because MIN is NULL when no rows match.
            If dr(0) = 0 Then
                'This nominal doesn't exist.
                Return 1
            Else
                If dr(1) = "N" Then
                    'This nominal isn't open for input.
                    Return 2
                End If
            End If

            'Get the corresponding ledger.
            strCmd = "SELECT ISNULL(LEDGER,'None'),"
            ' ISNULL maps a missing ledger to the text 'None', which the checks below treat as no
            ' ledger required.
            strCmd = strCmd & " ISNULL(L3LEDGER,'None')"
            strCmd = strCmd & " FROM SQSDBA.M_NOMINAL"
            strCmd = strCmd & " WHERE NOMINAL = @Nominal"
            strCmd = strCmd & " AND COMPANYCODE = @CompanyCode"

            sqlCmd = New SqlClient.SqlCommand(strCmd, sqlConn)
            sqlCmd.Parameters.AddWithValue("@Nominal", strNom)
            sqlCmd.Parameters.AddWithValue("@CompanyCode", gdl.CompanyCode)
            sqlAdpt = New SqlClient.SqlDataAdapter
            ds = New DataSet("dsLookup")

            sqlAdpt.SelectCommand = sqlCmd
            sqlAdpt.Fill(ds, "Lookup")

            ' The nominal was confirmed to exist above, so this row is present.
            dr = ds.Tables(0).Rows(0)

            astrLedger(0) = dr(0)
            astrLedger(1) = dr(1)

            'If no ledger is required then do nothing.

            If astrLedger(0) = "None" Then
                ' With no first ledger, the second ledger is not examined. A blank pair passes
                ' outright, a second account alone gives 3, and a first account gives 4 even if
                ' the second is also filled.
                If strAcc1 = "" Then
                    If strAcc2 = "" Then
                        Return 20
                    Else
                        Return 3
                    End If
                Else
                    Return 4
                End If
            Else

                'Validate the ledger.
                If gdl.DreamVersion > 0 Then
                    ' The ledger's own open flag is checked only when DreamVersion is above 0;
                    ' with 0, a closed ledger passes here.
                    strCmd = "SELECT INPUTALLOWED"
                    strCmd = strCmd & " FROM SQSDBA.M_LEDGER"
                    strCmd = strCmd & " WHERE LEDGER = @Ledger"

                    sqlCmd = New SqlClient.SqlCommand(strCmd, sqlConn)
                    sqlCmd.Parameters.AddWithValue("@Ledger", astrLedger(0))
                    sqlAdpt = New SqlClient.SqlDataAdapter
                    ds = New DataSet("dsLookup")

                    sqlAdpt.SelectCommand = sqlCmd
                    sqlAdpt.Fill(ds, "Lookup")

                    dr = ds.Tables(0).Rows(0)

                    'Check that the ledger is open for input.
                    If dr(0) = "N" Then
                        Return 5
                    End If
                End If

                'Then the account.

                If strAcc1 = "" Then
                    ' A blank account is tested only after the ledger passes, so a closed ledger
                    ' reports 5, not 6.
                    Return 6
                End If

                'Get the validation information from the database.
                strCmd = "SELECT COUNT(*), MIN(INPUTALLOWED)"
                strCmd = strCmd & " FROM SQSDBA.M_ACCOUNT"
                strCmd = strCmd & " WHERE LEDGER = @Ledger"
                strCmd = strCmd & " AND ACCOUNT = @Account"

                sqlCmd = New SqlClient.SqlCommand(strCmd, sqlConn)
                sqlCmd.Parameters.AddWithValue("@Ledger", astrLedger(0))
                sqlCmd.Parameters.AddWithValue("@Account", strAcc1)
                sqlAdpt = New SqlClient.SqlDataAdapter
                ds = New DataSet("dsLookup")

                sqlAdpt.SelectCommand = sqlCmd
                sqlAdpt.Fill(ds, "Lookup")

                dr = ds.Tables(0).Rows(0)

                ' Same count-then-flag order as the nominal.
                If dr(0) = 0 Then
                    'This account doesn't exist.
                    Return 7
                Else
                    If dr(1) = "N" Then
                        'This account isn't open for input.
                        Return 8
                    End If
                End If
            End If


            'Then the 2nd account.

            'If no ledger is required then do nothing.

            If astrLedger(1) = "None" Then
                ' Reached only after the first account passed; a missing second ledger still
                ' rejects a filled second account with 3.
                If strAcc2 = "" Then
                    Return 20
                Else
                    Return 3
                End If
            Else

                'Validate the ledger.
                If gdl.DreamVersion > 0 Then
                    ' Mirrors the first ledger check, returning 9 instead of 5.
                    strCmd = "SELECT INPUTALLOWED"
                    strCmd = strCmd & " FROM SQSDBA.M_LEDGER"
                    strCmd = strCmd & " WHERE LEDGER = @Ledger"

                    sqlCmd = New SqlClient.SqlCommand(strCmd, sqlConn)
                    sqlCmd.Parameters.AddWithValue("@Ledger", astrLedger(1))
                    sqlAdpt = New SqlClient.SqlDataAdapter
                    ds = New DataSet("dsLookup")

                    sqlAdpt.SelectCommand = sqlCmd
                    sqlAdpt.Fill(ds, "Lookup")

                    dr = ds.Tables(0).Rows(0)

                    'Check that the ledger is open for input.
                    If dr(0) = "N" Then
                        Return 9
                    End If
                End If

                ' A blank second account fails only after its ledger passes, so a closed second
                ' ledger reports 9, not 10.
                If strAcc2 = "" Then
                    Return 10
                End If

                'Get the validation information from the database.
                strCmd = "SELECT COUNT(*), MIN(INPUTALLOWED)"
                strCmd = strCmd & " FROM SQSDBA.M_ACCOUNT"
                strCmd = strCmd & " WHERE LEDGER = @Ledger"
                strCmd = strCmd & " AND ACCOUNT = @Account"

                sqlCmd = New SqlClient.SqlCommand(strCmd, sqlConn)
                sqlCmd.Parameters.AddWithValue("@Ledger", astrLedger(1))
                sqlCmd.Parameters.AddWithValue("@Account", strAcc2)
                sqlAdpt = New SqlClient.SqlDataAdapter
                ds = New DataSet("dsLookup")

                sqlAdpt.SelectCommand = sqlCmd
                sqlAdpt.Fill(ds, "Lookup")

                dr = ds.Tables(0).Rows(0)

                ' Same count-then-flag order, returning 11 or 12.
                If dr(0) = 0 Then
                    'This account doesn't exist.
                    Return 11
                Else
                    If dr(1) = "N" Then
                        'This account isn't open for input.
                        Return 12
                    End If
                End If
            End If

            'If we get this far then everything is OK.
            Return 20
        Finally
            sqlConn.Close()
        End Try

    End Function

    ''' <summary>
    ''' Checks the six reference slots in order and stops at the first ticked slot whose visible
    ''' combo or text box is empty. It warns with that slot's label and returns False. Unticked
    ''' slots and hidden controls are ignored, and a value of only spaces counts as filled. If both
    ''' controls are visible and empty, the combo check fires first, with the same message.
    ''' </summary>
    Private Function ValidateReferenceFields() As Boolean

        If chkRef1.Checked = True Then
            If cboRef1.Visible = True And cboRef1.Text = "" Then
                MessageBox.Show("You must enter data under '" & lblRef1.Text & "'.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            If txtRef1.Visible = True And txtRef1.Text = "" Then
                MessageBox.Show("You must enter data under '" & lblRef1.Text & "'.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
        End If

        If chkRef2.Checked = True Then
            If cboRef2.Visible = True And cboRef2.Text = "" Then
                MessageBox.Show("You must enter data under '" & lblRef2.Text & "'.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            If txtRef2.Visible = True And txtRef2.Text = "" Then
                MessageBox.Show("You must enter data under '" & lblRef2.Text & "'.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
        End If

        If chkRef3.Checked = True Then
            If cboRef3.Visible = True And cboRef3.Text = "" Then
                MessageBox.Show("You must enter data under '" & lblRef3.Text & "'.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            If txtRef3.Visible = True And txtRef3.Text = "" Then
                MessageBox.Show("You must enter data under '" & lblRef3.Text & "'.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
        End If

        If chkRef4.Checked = True Then
            If cboRef4.Visible = True And cboRef4.Text = "" Then
                MessageBox.Show("You must enter data under '" & lblRef4.Text & "'.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            If txtRef4.Visible = True And txtRef4.Text = "" Then
                MessageBox.Show("You must enter data under '" & lblRef4.Text & "'.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
        End If

        If chkRef5.Checked = True Then
            If cboRef5.Visible = True And cboRef5.Text = "" Then
                MessageBox.Show("You must enter data under '" & lblRef5.Text & "'.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            If txtRef5.Visible = True And txtRef5.Text = "" Then
                MessageBox.Show("You must enter data under '" & lblRef5.Text & "'.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
        End If

        If chkRef6.Checked = True Then
            If cboRef6.Visible = True And cboRef6.Text = "" Then
                MessageBox.Show("You must enter data under '" & lblRef6.Text & "'.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            If txtRef6.Visible = True And txtRef6.Text = "" Then
                MessageBox.Show("You must enter data under '" & lblRef6.Text & "'.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
        End If


        ' True only when no ticked slot had an empty visible field.
        Return True

    End Function

#End Region

End Class
