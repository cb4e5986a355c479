' Stand-in for the maker's framework (FenbeNix.Common): one user of this program (clsPRWUser), a row of DSDBA.PRW_USERS.
Namespace FenbeNix.Common

    ''' <summary>A DSDBA.PRW_USERS row, keyed by Username. LoggedOnAt "NONE" = not logged on.</summary>
    Public Class clsPRWUser

#Region "Properties"

        Public Property ConnectString As String
        Public Property Username As String
        Public Property Usergroup As String
        Public Property FullName As String
        Public Property EmailAddress As String
        ''' <summary>Nothing on Save keeps the stored value (a new row gets "NONE").</summary>
        Public Property LoggedOnAt As String
        Public Property ErrorMessage As String = ""

#End Region

#Region "Database"

        ''' <summary>True when the user exists; fills the other properties.</summary>
        Public Function Retrieve() As Boolean
            ErrorMessage = ""
            Try
                Dim dr As DataRow = GetRow(ConnectString, "SELECT USERGROUP, FULL_NAME, EMAIL_ADDRESS, LOGGED_ON_AT FROM DSDBA.PRW_USERS WHERE USERNAME = @UserName",
                                           "@UserName", If(Username, ""))
                If dr Is Nothing Then
                    ErrorMessage = "User " & Username & " not found"
                    Return False
                End If
                Usergroup = Text(dr("USERGROUP"))
                FullName = Text(dr("FULL_NAME"))
                EmailAddress = Text(dr("EMAIL_ADDRESS"))
                LoggedOnAt = Text(dr("LOGGED_ON_AT"))
                Return True
            Catch ex As Exception
                ErrorMessage = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>Updates the row, inserting it when there is none.</summary>
        Public Function Save() As Boolean
            ErrorMessage = ""
            Dim arrParams() As Object = {"@UserName", If(Username, ""), "@UserGroup", If(Usergroup, ""), "@FullName", FullName,
                                         "@Email", EmailAddress, "@LoggedOnAt", If(LoggedOnAt, "NONE")}
            Try
                If Execute(ConnectString, "UPDATE DSDBA.PRW_USERS SET USERGROUP = @UserGroup, FULL_NAME = @FullName, EMAIL_ADDRESS = @Email" &
                           If(LoggedOnAt Is Nothing, "", ", LOGGED_ON_AT = @LoggedOnAt") & " WHERE USERNAME = @UserName", arrParams) = 0 Then
                    Execute(ConnectString, "INSERT INTO DSDBA.PRW_USERS (USERNAME, USERGROUP, FULL_NAME, EMAIL_ADDRESS, LOGGED_ON_AT)" &
                            " VALUES (@UserName, @UserGroup, @FullName, @Email, @LoggedOnAt)", arrParams)
                End If
                Return True
            Catch ex As Exception
                ErrorMessage = ex.Message
                Return False
            End Try
        End Function

        Public Function Delete() As Boolean
            ErrorMessage = ""
            Try
                Execute(ConnectString, "DELETE FROM DSDBA.PRW_USERS WHERE USERNAME = @UserName", "@UserName", If(Username, ""))
                Return True
            Catch ex As Exception
                ErrorMessage = ex.Message
                Return False
            End Try
        End Function

#End Region

    End Class

End Namespace
