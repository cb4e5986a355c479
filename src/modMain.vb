' Holds the session-level routines of this Excel add-in: it logs on to the SQL Server database
' through the shared logon object gdl, records or clears the user's session, loads the account
' lookup table, and saves or mails the requisition workbook open in Excel. ConnectToDatabase must
' run first, because every other routine reads gdl's connect string, versions or user details.
' SetUpCurrentUser then records the session that DisconnectFromDatabase later removes, before gdl
' is released. The options object gcRWUO carries the server, database, user kind and output
' settings between these calls, and gcRWS supplies the ledger and the purchasing e-mail address.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Deployment.Application
Imports FenbeNix.Common
Imports FenbeNix.Net
Imports FenbeNix.Pro
Imports Excel = Microsoft.Office.Interop.Excel

Module modMain

    Public Function GetAppVersion(intLevel As Integer) As String

        Select Case intLevel
            Case 1
                Return My.Application.Info.Version.Major
            Case 2
                Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor
            Case 3
                Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor &
                    "." & My.Application.Info.Version.Build
            Case 4
                Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor &
                    "." & My.Application.Info.Version.Build & "." & My.Application.Info.Version.Revision
            Case Else ' shouldn't happen
                Return ""
        End Select

    End Function

    ''' <summary>
    ''' Returns the ClickOnce update location when the application was network deployed, and an
    ''' empty string otherwise.
    ''' </summary>
    Public Function GetDeploymentPath() As String

        Dim strDeploymentPath As String = ""

        If ApplicationDeployment.IsNetworkDeployed Then
            strDeploymentPath = ApplicationDeployment.CurrentDeployment.UpdateLocation.ToString()
        End If

        Return strDeploymentPath

    End Function

    ''' <summary>
    ''' Replaces the global logon object gdl with a new one, sets it up for SQL Server with the
    ''' given details and connects, returning True on success. Connect's result code picks the
    ''' outcome: 0 also copies the server, database and user kind back into gcRWUO, and 6 and 7
    ''' return True without doing so. The listed failure codes show a message, 99 also writes to the
    ''' error log, and every other code returns False without a message.
    ''' </summary>
    Public Function ConnectToDatabase _
    (
        ByVal strServer As String,
        ByVal strDatabase As String,
        ByVal strUserName As String,
        ByVal strPassword As String,
        ByVal blnExistingUser As Boolean,
        ByVal blnClearDefs As Boolean
    ) As Boolean

        Dim blnOK As Boolean = False

        ':: Create and initialise the new logon object
        gdl = New clsDatabaseLogon(False)
        gdl.LogonProgram = gstrAppTitle
        gdl.LogonProgramVersion = GetAppVersion(2)
        gdl.LogonComment = "Use the credentials and settings your system administrator has given " &
            "you to log on to " & gstrAppTitle
        gdl.MelvizaLogoVisible = True
        gdl.SystemDBMS = "MSSQL"
        gdl.MSSQLOnly = True
        gdl.RequireProactis = True
        gdl.RequireDream = True
        gdl.AllowDreamOnly = False
        gdl.DebugModeAllowed = False
        gdl.AllowBlankPassword = True
        gdl.ReqUserAllowed = True
        ' In test mode with an already logged-on user, only the database is forced and the
        ' password is blank. A test of a user who is not logged on jumps into the Else branch and
        ' logs on with the supplied details, the same as outside test mode.
        If ssTesting.AllowTestMode Then
            If gcRWUO.ExistingUser Then  ' testing off a logged on user
                gdl.ForceDatabase = strDatabase
                gdl.Password = ""
            Else ' testing off a not logged on user, e.g. a new user
                GoTo NotTestMode
            End If
        Else
NotTestMode:
            ' The logon screen is skipped, so the caller's values are the only credentials used.
            ' UseReqUser is set for users who are not existing users, and DisconnectFromDatabase
            ' later reads it to choose how to end the session.
            gdl.SkipLogonScreen = True
            gdl.Server = strServer
            gdl.Database = strDatabase
            gdl.UserName = strUserName
            gdl.Password = strPassword
            gdl.UseReqUser = Not gcRWUO.ExistingUser
        End If
        gdl.ClearDefs = blnClearDefs

        ' Copies three registry keys, so gstrSystemKeys needs elements 0 to 2.
        For intCount As Integer = 0 To 2
            gdl.RegistryKeys(intCount) = gstrSystemKeys(intCount)
        Next

        ' This loop gets the different app versions into one easy to use array
        For intCount As Integer = 1 To 4
            ' AppVersion(n) holds the n-level version from GetAppVersion, and AppAndVersion(n)
            ' adds the title in front, e.g. "<title> 3.2" at level 2, which every message box here
            ' uses as its caption.
            gdl.AppVersion(intCount) = GetAppVersion(intCount)
            gdl.AppAndVersion(intCount) = gstrAppTitle & " " & gdl.AppVersion(intCount)
        Next

        gdl.ErrorLogFile = gstrErrorLogFile
        gdl.DebugLogFile = gstrDebugLogFile

        Select Case gdl.Connect(False, False, False, False, False)

            Case -1

            Case 0
                ' The options hold the server, database and kind of user that the logon used.
                gcRWUO.ServerName = gdl.Server
                gcRWUO.DatabaseName = gdl.Database
                gcRWUO.ExistingUser = Not gdl.UseReqUser
                ' Set gdl.UserName to the actual logon if an existing user.  Do this in the calling
                ' program to be more appropriate.
                If gcRWUO.ExistingUser Then
                    gcRWUO.UserName = gdl.UserName
                Else
                    gcRWUO.UserName = gdl.ReqUserName
                End If
                ' Members of any of the three listed groups count as administrators;
                ' SetUpCurrentUser later reads gblnAdminUser to offer to end another session
                ' instead of refusing.
                gblnAdminUser = gdl.UserGroup = "DSDBA" Or gdl.UserGroup = "SQSDBA" Or gdl.UserGroup = "PSFADMIN"
                If gblnAdminUser Then
                    ' An administrator on a database whose name contains TEST, in any letter case,
                    ' returns True here at once; this is the same True that the other path reaches
                    ' through blnOK.
                    If gdl.Database.ToUpper.Contains("TEST") Then
                        Return True
                    End If
                End If
                blnOK = True

            Case 1
                MessageBox.Show("Can't connect to specified database - no user name specified!",
                    gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)

            Case 2
                MessageBox.Show("Can't Connect - no password specified!",
                    gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)

            Case 3
                MessageBox.Show("Can't connect to specified database - no database specified!",
                    gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)

            Case 4
                MessageBox.Show("Can't connect to specified database - no server specified!",
                    gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)

            Case 5
                MessageBox.Show("Can't connect to specified database - no server type specified!",
                    gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)

            ' Codes 6 and 7 count as a successful connection but leave gcRWUO unchanged.
            Case 6
                blnOK = True

            Case 7
                blnOK = True

            Case 21
                MessageBox.Show("Your login failed - please correct the username and password then " &
                    "Try again.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)

            Case 22
                MessageBox.Show("Invalid database - please correct the database name then Try " &
                    "again.", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)

            Case 23
                MessageBox.Show("Invalid server - please correct the server name then Try again.",
                 gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)

            Case 24
                MessageBox.Show("Can't connect - Incorrect user name or password entered!",
                 gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Error)

            Case 25
                MessageBox.Show("You must be set up as a user of " & gstrShortTitle & " to use this " &
                    "program!", gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Error)

            Case 26
                MessageBox.Show("You must be set up as a user of Dream to use this program!",
                 gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Error)

            Case 31
                MessageBox.Show("Can't connect - Incorrect database entered!",
                 gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Error)

            Case 32
                MessageBox.Show("Can't connect - Incorrect server entered!",
                 gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Error)

            Case 33
                MessageBox.Show("Can't connect - Permissions on Dream tables need to be set!",
                 gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Error)

            Case 98
                ' OK Do nothing

            Case 99
                MessageBox.Show("Can't connect - unexpected error.", gdl.AppAndVersion(2),
                 MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Besides the message, code 99 appends gdl.MiscErrorMessage with a timestamp to
                ' the error log, so the cause is kept.
                ssLogFiles.AddToFileWithTimestamp(gdl.ErrorLogFile, "*** Error 99: " & gdl.MiscErrorMessage)

            ' These codes, like -1 and 98, show nothing and leave blnOK False.
            Case 8

            Case 9

            Case 10

            Case 11

            Case 12

            Case 13

            Case 14

            Case 15

            Case 16

            Case 17

            Case 18

            Case 19

            Case 20

            Case 27

            Case 28

            Case 29

            Case 30

        End Select

        ' False unless Connect returned 0, 6 or 7.
        Return blnOK

    End Function

    '----------------------------------------------------------------------------------------------------
    Public Function DisconnectFromDatabase() As Boolean

        ' Ends the session opened by ConnectToDatabase and SetUpCurrentUser: it drops the supplier
        ' table, clears the session record chosen by the user kind, then releases gdl. gdl is
        ' released last because both clearing routines read it. Any exception skips the remaining
        ' steps and returns False.
        Dim blnOK As Boolean = False

        Try
            ' Destroy the suppliers datatable
            gdtSuppliers = Nothing

            ' Existing users have a session row to delete. Other users have LOGGED_ON_AT reset to
            ' 'NONE' instead. The session's own kind of user decides, whatever the options say now.
            If Not gdl.UseReqUser Then
                ' Clear current user
                ClearCurrentUser()
            Else
                ' Clear external user login
                UpdateExternalUserLogin("N")
            End If

            ' Destroy logon object
            gdl = Nothing

            blnOK = True

        Catch ex As Exception
            ' Do nothing
        End Try
        Return blnOK

    End Function

    ''' <summary>
    ''' Records this logon as a session row when gdl.ProactisVersion is at least 2101. It returns
    ''' False if the user declines or may not take over an existing session, or if the row cannot be
    ''' added. Test mode, and a read-only user group when gdl.DreamVersion is 0, return True without
    ''' any record. ClearCurrentUser applies the same checks, so it only deletes what was added
    ''' here.
    ''' </summary>
    Public Function SetUpCurrentUser() As Boolean
        'See set up options modeless screen

        If ssTesting.AllowTestMode Then
            Return True
        End If

        ' An error reading the user group is ignored, and the logon carries on as for a normal
        ' user.
        If gdl.DreamVersion = 0 Then
            Try
                If gdl.FenbeNixUserGroup.GroupIsReadOnly = "Y" Then
                    Return True
                End If
            Catch ex As Exception
                ' Do nothing - carry on
            End Try
        End If

        If gdl.ProactisVersion >= 2101 Then
            gcCU = New clsProactisCurrentUser With {
                .ConnectString = gdl.ConnectString,
                .Userid = gdl.UserName,
                .LogonApplication = gstrAppTitle
            }
            ' CheckExisting looks for a session already recorded for this user. Codes 1 and 2 are
            ' handled below; 0, or any other value, goes straight on to add the new row.
            Select Case CShort(gcCU.CheckExisting(My.Computer.Name))
                Case 0
                    ' Continue
                Case 1
                    ' In gdl.TestMode the earlier session is cleared without asking. After any
                    ' clear, a fresh gcCU replaces the one CheckExisting was called on, so the row
                    ' added below starts from a new object.
                    If gdl.TestMode Then    ' i.e. discount software
                        gcCU.ClearAllForUser()
                        gcCU = New clsProactisCurrentUser With {
                            .ConnectString = gdl.ConnectString,
                            .Userid = gdl.UserName,
                            .LogonApplication = gstrAppTitle
                        }
                    Else
                        If MessageBox.Show("User " & UCase(gdl.UserName) & " is already logged on to " &
                            gstrAppTitle & " on this computer" & vbCrLf &
                            "(logon time " & gcCU.LogonTime & ")." & vbCrLf &
                            "Do you wish to terminate the other session?",
                            gdl.AppAndVersion(2), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                            gcCU = Nothing
                            Return False
                        Else
                            gcCU.ClearAllForUser()
                            gcCU = New clsProactisCurrentUser With {
                            .ConnectString = gdl.ConnectString,
                            .Userid = gdl.UserName,
                            .LogonApplication = gstrAppTitle
                        }
                        End If
                    End If
                ' For code 2, test and pseudo-test modes clear the earlier session without asking,
                ' and an administrator is asked as for code 1. Any other user is refused, with the
                ' name held in gcCU.OtherComputer.
                Case 2
                    If gdl.TestMode Then    ' i.e. discount software
                        gcCU.ClearAllForUser()
                        gcCU = New clsProactisCurrentUser With {
                            .ConnectString = gdl.ConnectString,
                            .Userid = gdl.UserName,
                            .LogonApplication = gstrAppTitle
                        }
                    ElseIf ssTesting.AllowPseudoTestMode Then
                        gcCU.ClearAllForUser()
                        gcCU = New clsProactisCurrentUser With {
                            .ConnectString = gdl.ConnectString,
                            .Userid = gdl.UserName,
                            .LogonApplication = gstrAppTitle
                        }
                    Else
                        If gblnAdminUser Then
                            If MessageBox.Show("User " & UCase(gdl.UserName) & " is already logged on to " &
                                gstrAppTitle & " on this computer" & vbCrLf &
                            "(logon time " & gcCU.LogonTime & ")." & vbCrLf &
                            "Do you wish to terminate the other session?",
                                gdl.AppAndVersion(2), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                                gcCU = Nothing
                                Return False
                            Else
                                gcCU.ClearAllForUser()
                                gcCU = New clsProactisCurrentUser With {
                                    .ConnectString = gdl.ConnectString,
                                    .Userid = gdl.UserName,
                                    .LogonApplication = gstrAppTitle
                                }
                            End If
                        Else
                            MessageBox.Show("User " & UCase(gdl.UserName) & " is already logged on to " &
                                gstrAppTitle & " at computer '" & gcCU.OtherComputer & "'." & vbCrLf &
                                "Please log on at that computer or ask your administrator to clear the logon.",
                                gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            gcCU = Nothing
                            Return False
                        End If
                    End If
            End Select
            ' The new row records this computer, the current time, the current value of the LOGON
            ' sequence and the full four-part version.
            gcCU.Computer = My.Computer.Name
            gcCU.LogonTime = Date.Now
            gcCU.LogonSeq = clsProactisLookups.GetProactisSequence(gdl, "LOGON")
            gcCU.LogonVersion = gdl.AppVersion(4)
            If gcCU.Add Then
                ' The LOGON sequence is updated only after Add succeeds, so a failed add leaves it
                ' untouched here.
                clsProactisLookups.UpdateProactisSequence(gdl, "LOGON")
                Return True
            Else
                MessageBox.Show("Could not add your logon sequence details. " &
                        "Please contact support!",
                        gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Error)
                gcCU = Nothing
                Return False
            End If

        Else
            ' Below version 2101 no session row is kept, and the logon always succeeds.
            Return True
        End If
    End Function

    ''' <summary>
    ''' Deletes the session row added by SetUpCurrentUser. It skips the same test mode, read-only
    ''' group and version cases, so it acts only where a row was added, and gcCU must still hold the
    ''' object set there.
    ''' </summary>
    Public Sub ClearCurrentUser()

        If ssTesting.AllowTestMode Then
            Exit Sub
        End If

        If gdl.DreamVersion = 0 Then
            Try
                If gdl.FenbeNixUserGroup.GroupIsReadOnly = "Y" Then
                    Exit Sub
                End If
            Catch ex As Exception
                ' Do nothing - carry on
            End Try
        End If

        If gdl.ProactisVersion >= 2101 Then
            gcCU.Delete()
            gcCU = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Sets LOGGED_ON_AT for gdl.ReqUserName in DSDBA.PRW_USERS: "Y" stores this computer's name
    ''' and any other value stores 'NONE'. A Nothing ReqUserName is sent as an empty string. Every
    ''' database error is swallowed, so callers get no sign of failure.
    ''' </summary>
    Public Sub UpdateExternalUserLogin(ByVal strYN As String)

        Dim conSQLData As New SqlConnection
        Dim strSQL As String
        Dim com As New SqlCommand

        Try

            ' Initialise the connection object to our data
            conSQLData.ConnectionString = gdl.ConnectString

            ' Open the database connection
            conSQLData.Open()

            strSQL = "UPDATE DSDBA.PRW_USERS"
            ' Only the "Y" case adds the @LoggedOnAt parameter, so the parameters match the
            ' placeholders in the text in both cases.
            If strYN = "Y" Then
                strSQL = strSQL & " SET LOGGED_ON_AT = @LoggedOnAt"
                com.Parameters.AddWithValue("@LoggedOnAt", My.Computer.Name())
            Else
                strSQL = strSQL & " SET LOGGED_ON_AT = 'NONE'"
            End If
            strSQL = strSQL & " WHERE USERNAME = @UserName"
            com.Parameters.AddWithValue("@UserName", If(gdl.ReqUserName, ""))
            Try
                com.Connection = conSQLData
                com.CommandText = strSQL
                com.ExecuteScalar()
            Catch ex As Exception
            End Try

            ' Destroy various objects
            conSQLData.Close()

        Catch ex As Exception
            ' Do nothing
        End Try

    End Sub

    ''' <summary>
    ''' Returns the accounts of a ledger that allow input, for use as a combo source, headed by a
    ''' placeholder row with code XXXX and text &lt;Select Account&gt;. The ledger is strDiffLedger
    ''' when given, else gcRWS.Ledger. blnShowACinAccountCombos puts the code before each title, so
    ''' account A100 titled Stationery shows as "A100: Stationery". Nothing is returned if the query
    ''' fails, while an error opening the connection, which is outside the Try, reaches the caller.
    ''' </summary>
    Public Function GetSupplierDatatable _
    (
        ByVal blnShowACinAccountCombos As Boolean,
        Optional ByVal strDiffLedger As String = ""
    ) As DataTable

        Dim dtSupplier As DataTable = Nothing

        Dim strCommand As String
        Dim strLedger As String
        Dim sdaDA As SqlDataAdapter
        Dim dsData As DataSet
        Dim comSQL As SqlCommand
        Dim conSQLData As New SqlConnection

        conSQLData.ConnectionString = gdl.ConnectString
        conSQLData.Open()

        Try
            strCommand = "SELECT 2, ACCOUNT AS CODE,"   ' "2" is so we can sort so blank item is first
            If blnShowACinAccountCombos Then
                strCommand = strCommand & vbCrLf & " ACCOUNT + ': ' + TITLE AS DESCRIPTION"
            Else
                strCommand = strCommand & vbCrLf & " TITLE AS DESCRIPTION"
            End If
            strCommand = strCommand &
                     vbCrLf & " FROM SQSDBA.M_ACCOUNT"
            If strDiffLedger = "" Then
                strCommand = strCommand &
                     vbCrLf & " WHERE LEDGER = @Ledger"
                strLedger = gcRWS.Ledger
            Else
                strCommand = strCommand &
                     vbCrLf & " WHERE LEDGER = @Ledger"
                strLedger = strDiffLedger
            End If
            ' DUMY is excluded and a NULL INPUTALLOWED counts as N. The placeholder has 1 in the
            ' first column and the accounts have 2, so ordering by column 1 and then the
            ' description puts the placeholder first and the accounts alphabetically after it.
            strCommand = strCommand &
                     vbCrLf & " AND ACCOUNT <> 'DUMY'" &
                     vbCrLf & " AND ISNULL(INPUTALLOWED,'N') = 'Y'" &
                     vbCrLf & " UNION SELECT 1, 'XXXX', '<Select Account>'" &
                     vbCrLf & " ORDER BY 1, 3"
            comSQL = New SqlCommand(strCommand, conSQLData)
            comSQL.Parameters.AddWithValue("@Ledger", If(strLedger, ""))
            sdaDA = New SqlDataAdapter()
            dsData = New DataSet("dsLookup")
            sdaDA.SelectCommand = comSQL
            sdaDA.Fill(dsData, "Lookup")
            ' Because of the UNION placeholder, a successful query always returns at least one
            ' row.
            If dsData.Tables(0).Rows.Count > 0 Then
                dtSupplier = dsData.Tables(0)
            End If
            dsData = Nothing
            sdaDA = Nothing

        Catch ex As Exception


        End Try
        conSQLData.Close()

        Return dtSupplier

    End Function

    ''' <summary>
    ''' Saves the active requisition workbook. When amending, it is saved in place and the format,
    ''' stock and print options are ignored. Otherwise the page setup is applied, the folder is
    ''' created and the workbook is saved under a new name, optionally followed by Excel's print
    ''' dialog. A failure in that path shows a message naming the file.
    ''' </summary>
    Public Sub SaveSpreadsheet _
    (
        ByVal strRequisitioner As String,
        ByVal blnLgeFmt As Boolean,
        ByVal blnCheckStk As Boolean,
        ByVal blnShowPrintDialog As Boolean,
        ByVal blnAmending As Boolean
    )

        Dim xlWorksheet As Excel.Worksheet
        Dim strFileName As String
        Dim xlApp As Excel.Application = Globals.ThisAddIn.Application

        If blnAmending Then
            xlApp.ActiveWorkbook.Save()
        Else
            ' A new requisition goes into the requisition folder as "Requisition Number <n> - <requisitioner>".
            strFileName = gcRWUO.RequisitionOutputFolder & "Requisition Number " & gintMyReqNo & " - " & strRequisitioner & ".xlsx"
            Try

                xlWorksheet = xlApp.ActiveSheet
                ' Large format prints on A3; a stock check puts a line for the stores' check in the footer.
                xlWorksheet.PageSetup.PaperSize = If(blnLgeFmt, Excel.XlPaperSize.xlPaperA3, Excel.XlPaperSize.xlPaperA4)
                xlWorksheet.PageSetup.CenterFooter = If(blnCheckStk, "Stock checked by: ____________", "")
                ' CreateDirectory does nothing when the folder already exists, so SaveAs has a
                ' folder to write to.
                IO.Directory.CreateDirectory(gcRWUO.RequisitionOutputFolder)
                xlApp.ActiveWorkbook.SaveAs(strFileName)
                ' The print dialog is shown only after SaveAs succeeds; a failed save skips it.
                If blnShowPrintDialog Then xlApp.Dialogs(Excel.XlBuiltInDialog.xlDialogPrint).Show()

            Catch ex As Exception
                MessageBox.Show(
                    "Cannot save requisition with filename " & strFileName & "! Please contact support.", gdl.AppAndVersion(2),
                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
            xlApp = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Mails the saved requisition workbook to the purchasing department (gcRWS.PurchEmail), sent
    ''' as the user's "Send from" address; it stays open for the ribbon's Save.
    ''' </summary>
    Public Sub RouteToBuyer()

        Dim xlApp As Excel.Application = Globals.ThisAddIn.Application
        ' The current Excel user name is kept so it can be put back after sending, whether or not
        ' the mail went.
        Dim strUserName As String = xlApp.UserName

        ' Excel mails as its user, so the user's e-mail address stands in for the name while sending.
        If gcRWUO.MyEmailAddress <> "" Then xlApp.UserName = gcRWUO.MyEmailAddress
        Try
            xlApp.ActiveWorkbook.SendMail(gcRWS.PurchEmail, "Requisition for pricing: " & xlApp.ActiveWorkbook.Name)
        Catch ex As Exception
            MessageBox.Show("Cannot email the requisition to " & gcRWS.PurchEmail & ":" & vbCrLf & ex.Message,
                            gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        xlApp.UserName = strUserName

    End Sub


End Module
