' Stand-in for the maker's framework (FenbeNix.Common): the logon component (clsDatabaseLogon), signing in for real through SqlClient.
Imports FenbeNix.Net

Namespace FenbeNix.Common

    ''' <summary>
    ''' The logon/session object (the add-in's gdl). Connect opens a SqlClient connection with the server,
    ''' database, user and password, then reads the user's group and the system settings. Two kinds of logon:
    ''' an existing user (UseReqUser False) signs in with his own SQL login and must be in DSDBA.USERS; a
    ''' requisitioner (UseReqUser True) signs in through the shared SQL login REQUISITIONER with the given
    ''' password and must be in DSDBA.PRW_USERS (ReqUserName = the typed name).
    ''' </summary>
    Public Class clsDatabaseLogon

#Region "Constants"

        ''' <summary>The shared SQL login of requisitioner logons.</summary>
        Public Const ReqLogin As String = "REQUISITIONER"

#End Region

#Region "Variables"

        Private mstrRegistryKeys(7) As String
        Private mstrAppVersion(4) As String
        Private mstrAppAndVersion(4) As String

        Private mstrServer As String = ""
        Private mstrDatabase As String = ""
        Private mstrUserName As String = ""
        Private mstrPassword As String = ""
        Private mstrReqUserName As String
        Private mstrUserGroup As String = ""
        Private mstrUserTitle As String = ""
        Private mstrCompanyCode As String = ""
        Private mstrCurrency As String = ""
        Private mintDreamVersion As Integer
        Private mintProactisVersion As Integer
        Private mcUserGroup As New clsFenbeNixUserGroup
        Private mstrMiscErrorMessage As String = ""
        Private mintTimeout As Integer = 15

#End Region

#Region "Constructor"

        Public Sub New(blnFlag As Boolean)
        End Sub

#End Region

#Region "Settings written by the caller"

        Public Property LogonProgram As String
        Public Property LogonProgramVersion As String
        Public Property LogonComment As String
        Public Property MelvizaLogoVisible As Boolean
        Public Property SystemDBMS As String = "MSSQL"
        Public Property MSSQLOnly As Boolean
        Public Property RequireProactis As Boolean
        Public Property RequireDream As Boolean
        Public Property AllowDreamOnly As Boolean
        Public Property DebugModeAllowed As Boolean
        Public Property AllowBlankPassword As Boolean
        Public Property ReqUserAllowed As Boolean
        Public Property ForceDatabase As String
        Public Property SkipLogonScreen As Boolean
        Public Property UseReqUser As Boolean
        Public Property ClearDefs As Boolean
        Public Property ErrorLogFile As String
        Public Property DebugLogFile As String

        Public Property Server As String
            Get
                Return mstrServer
            End Get
            Set(value As String)
                mstrServer = If(value, "")
            End Set
        End Property

        Public Property Database As String
            Get
                Return mstrDatabase
            End Get
            Set(value As String)
                mstrDatabase = If(value, "")
            End Set
        End Property

        ''' <summary>Before Connect: the name typed. After a requisitioner logon: "REQUISITIONER".</summary>
        Public Property UserName As String
            Get
                Return mstrUserName
            End Get
            Set(value As String)
                mstrUserName = If(value, "")
            End Set
        End Property

        Public Property Password As String
            Get
                Return mstrPassword
            End Get
            Set(value As String)
                mstrPassword = If(value, "")
            End Set
        End Property

        ''' <summary>(0) logon key (Server, Database, UserName are stored there), (1), (2) form keys.</summary>
        Public Property RegistryKeys(intIndex As Integer) As String
            Get
                Return mstrRegistryKeys(intIndex)
            End Get
            Set(value As String)
                mstrRegistryKeys(intIndex) = value
            End Set
        End Property

        Public Property AppVersion(intLevel As Integer) As String
            Get
                Return mstrAppVersion(intLevel)
            End Get
            Set(value As String)
                mstrAppVersion(intLevel) = value
            End Set
        End Property

        ''' <summary>Title and version; (2) is the caption of every message box.</summary>
        Public Property AppAndVersion(intLevel As Integer) As String
            Get
                Return mstrAppAndVersion(intLevel)
            End Get
            Set(value As String)
                mstrAppAndVersion(intLevel) = value
            End Set
        End Property

#End Region

#Region "Results of Connect"

        Public ReadOnly Property ReqUserName As String
            Get
                Return mstrReqUserName
            End Get
        End Property

        Public ReadOnly Property UserGroup As String
            Get
                Return mstrUserGroup
            End Get
        End Property

        Public ReadOnly Property UserTitle As String
            Get
                Return mstrUserTitle
            End Get
        End Property

        Public ReadOnly Property CompanyCode As String
            Get
                Return mstrCompanyCode
            End Get
        End Property

        Public ReadOnly Property Currency As String
            Get
                Return mstrCurrency
            End Get
        End Property

        Public ReadOnly Property DreamVersion As Integer
            Get
                Return mintDreamVersion
            End Get
        End Property

        Public ReadOnly Property ProactisVersion As Integer
            Get
                Return mintProactisVersion
            End Get
        End Property

        Public ReadOnly Property FenbeNixUserGroup As clsFenbeNixUserGroup
            Get
                Return mcUserGroup
            End Get
        End Property

        ''' <summary>No discount/test mode in the stand-in.</summary>
        Public ReadOnly Property TestMode As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>No licence key is made.</summary>
        Public ReadOnly Property TaltavelLicence As String
            Get
                Return ""
            End Get
        End Property

        Public ReadOnly Property MiscErrorMessage As String
            Get
                Return mstrMiscErrorMessage
            End Get
        End Property

        ''' <summary>SqlClient connect string of the logon (the SQL login actually used, the stored timeout).</summary>
        Public ReadOnly Property ConnectString As String
            Get
                Return New SqlConnectionStringBuilder With {
                    .DataSource = mstrServer,
                    .InitialCatalog = mstrDatabase,
                    .UserID = If(UseReqUser, ReqLogin, mstrUserName),
                    .Password = mstrPassword,
                    .ConnectTimeout = mintTimeout
                }.ConnectionString
            End Get
        End Property

#End Region

#Region "Connect"

        ''' <summary>
        ''' Logs on. Result codes (as modMain.ConnectToDatabase reads them): -1 cancelled at the logon
        ''' dialog; 0 connected; 1 no user name; 2 no password (when blank passwords are not allowed);
        ''' 3 no database; 4 no server; 5 no server type; 24 login refused (SQL error 18456);
        ''' 25 user not set up (requisitioner not in DSDBA.PRW_USERS, existing user not in DSDBA.USERS);
        ''' 31 database does not exist (4060); 32 server not reached; 99 any other error (MiscErrorMessage).
        ''' </summary>
        Public Function Connect(blnFlag1 As Boolean, blnFlag2 As Boolean, blnFlag3 As Boolean, blnFlag4 As Boolean, blnFlag5 As Boolean) As Integer

            Dim blnDialogShown As Boolean = False
            Dim intResult As Integer

            mstrMiscErrorMessage = ""
            If Not String.IsNullOrEmpty(ForceDatabase) Then mstrDatabase = ForceDatabase
            ' The connection timeout (seconds) that the options keep under the logon key
            If Not String.IsNullOrEmpty(mstrRegistryKeys(0)) Then mintTimeout = CInt(ssReadKeyInHKCU(mstrRegistryKeys(0), "Timeout", "15", False))

            ' The logon dialog when asked for or when a value is missing
            If Not SkipLogonScreen OrElse mstrServer = "" OrElse mstrDatabase = "" OrElse mstrUserName = "" OrElse
                (mstrPassword = "" AndAlso Not AllowBlankPassword) Then
                If Not ShowLogonDialog() Then Return -1
                blnDialogShown = True
            End If

            If mstrUserName = "" Then Return 1
            If mstrPassword = "" AndAlso Not AllowBlankPassword Then Return 2
            If mstrDatabase = "" Then Return 3
            If mstrServer = "" Then Return 4
            If String.IsNullOrEmpty(SystemDBMS) Then Return 5

            If UseReqUser Then mstrReqUserName = mstrUserName

            ' Sign in for real
            Try
                Using con As New SqlConnection(ConnectString)
                    con.Open()
                End Using
            Catch ex As SqlException
                mstrMiscErrorMessage = ex.Message
                Select Case ex.Number
                    Case 18456
                        Return 24
                    Case 4060
                        Return 31
                    Case Else
                        Return 32
                End Select
            Catch ex As Exception
                mstrMiscErrorMessage = ex.Message
                Return 99
            End Try

            Try
                intResult = ReadLogonDetails()
            Catch ex As Exception
                mstrMiscErrorMessage = ex.Message
                intResult = 99
            End Try
            If intResult <> 0 Then Return intResult

            If UseReqUser Then mstrUserName = ReqLogin

            ' Remember the values typed in the dialog where clsUserOptions reads them
            If blnDialogShown AndAlso Not String.IsNullOrEmpty(mstrRegistryKeys(0)) Then
                ssWriteKeyInHKCU(mstrRegistryKeys(0), "Server", mstrServer)
                ssWriteKeyInHKCU(mstrRegistryKeys(0), "Database", mstrDatabase)
                ssWriteKeyInHKCU(mstrRegistryKeys(0), "UserName", If(UseReqUser, mstrReqUserName, mstrUserName))
                ssWriteKeyInHKCU(mstrRegistryKeys(0), "Existing User", (Not UseReqUser).ToString)
            End If

            Return 0

        End Function

        ''' <summary>Reads the user's group and title, the group's read-only flag and the system settings.</summary>
        Private Function ReadLogonDetails() As Integer

            Dim strConnect As String = ConnectString
            Dim dr As DataRow

            If UseReqUser Then
                dr = GetRow(strConnect, "SELECT USERNAME, USERGROUP, FULL_NAME FROM DSDBA.PRW_USERS WHERE UPPER(USERNAME) = UPPER(@UserName)",
                            "@UserName", mstrReqUserName)
                If dr Is Nothing Then Return 25
                mstrReqUserName = Text(dr("USERNAME"))
                mstrUserGroup = Text(dr("USERGROUP"))
                mstrUserTitle = Text(dr("FULL_NAME"))
            Else
                dr = GetRow(strConnect, "SELECT USERGROUP, TITLE FROM DSDBA.USERS WHERE UPPER(USERID) = UPPER(@UserName)",
                            "@UserName", mstrUserName)
                If dr Is Nothing Then
                    If RequireProactis Then Return 25
                Else
                    mstrUserGroup = Text(dr("USERGROUP"))
                    mstrUserTitle = Text(dr("TITLE"))
                End If
            End If

            mcUserGroup = New clsFenbeNixUserGroup With {.UserGroup = mstrUserGroup}
            dr = GetRow(strConnect, "SELECT GROUP_IS_READ_ONLY FROM DSDBA.USERGROUPS WHERE USERGROUP = @UserGroup", "@UserGroup", mstrUserGroup)
            If dr IsNot Nothing Then mcUserGroup.GroupIsReadOnly = Text(dr("GROUP_IS_READ_ONLY"))

            dr = GetRow(strConnect, "SELECT COMPANY, CURRENCY, PROACTIS_VERSION, DREAM_VERSION, LONG_DEPARTMENT, DREAM_IS_PSF" &
                        " FROM DSDBA.SYSTEM_SETTINGS ORDER BY COMPANY")
            If dr IsNot Nothing Then
                mstrCompanyCode = Text(dr("COMPANY"))
                mstrCurrency = Text(dr("CURRENCY"))
                mintProactisVersion = CInt(dr("PROACTIS_VERSION"))
                mintDreamVersion = CInt(dr("DREAM_VERSION"))
                gcSS.LongDepartment = (Text(dr("LONG_DEPARTMENT")) = "Y")
                gcSS.DreamIsPSF = (Text(dr("DREAM_IS_PSF")) = "Y")
            End If

            Return 0

        End Function

        ''' <summary>The plain logon dialog, which also sets the kind of user; False when cancelled.</summary>
        Private Function ShowLogonDialog() As Boolean
            Using frm As New frmLogon
                frm.Text = If(LogonProgram, "Logon") & If(String.IsNullOrEmpty(LogonProgramVersion), "", " " & LogonProgramVersion)
                frm.lblComment.Text = If(LogonComment, "")
                frm.txtServer.Text = mstrServer
                frm.txtDatabase.Text = mstrDatabase
                frm.txtUserName.Text = mstrUserName
                frm.txtPassword.Text = mstrPassword
                frm.chkExistingUser.Checked = Not UseReqUser
                If frm.ShowDialog() <> DialogResult.OK Then Return False
                UseReqUser = Not frm.chkExistingUser.Checked
                mstrServer = frm.txtServer.Text.Trim()
                mstrDatabase = frm.txtDatabase.Text.Trim()
                mstrUserName = frm.txtUserName.Text.Trim()
                mstrPassword = frm.txtPassword.Text
            End Using
            Return True
        End Function

#End Region

    End Class

End Namespace
