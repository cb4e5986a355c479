' Stand-in for the maker's framework (FenbeNix.Pro): the session row of the logged-on user (clsProactisCurrentUser) in DSDBA.CURRENT_USERS.
Imports FenbeNix.Common

Namespace FenbeNix.Pro

    ''' <summary>One DSDBA.CURRENT_USERS row: this user's session of this application on one computer.</summary>
    Public Class clsProactisCurrentUser

#Region "Properties"

        Public Property ConnectString As String
        Public Property Userid As String
        Public Property LogonApplication As String
        Public Property Computer As String
        Public Property LogonTime As Date
        Public Property LogonSeq As Integer
        Public Property LogonVersion As String
        Public Property ErrorMessage As String = ""

        Private mstrOtherComputer As String = ""

        ''' <summary>The computer holding the session found by CheckExisting.</summary>
        Public ReadOnly Property OtherComputer As String
            Get
                Return mstrOtherComputer
            End Get
        End Property

#End Region

#Region "Database"

        ''' <summary>0 no session of this user and application; 1 one on this computer; 2 one only on another
        ''' computer (OtherComputer). LogonTime is set to the time of the session found.</summary>
        Public Function CheckExisting(strComputer As String) As Integer
            Dim dt As DataTable = GetTable(ConnectString, "SELECT COMPUTER, LOGON_TIME FROM DSDBA.CURRENT_USERS" &
                                           " WHERE USERID = @UserId AND LOGON_APPLICATION = @App ORDER BY LOGON_TIME DESC",
                                           "@UserId", If(Userid, ""), "@App", If(LogonApplication, ""))
            If dt.Rows.Count = 0 Then Return 0
            For Each dr As DataRow In dt.Rows
                If String.Equals(Text(dr("COMPUTER")), strComputer, StringComparison.OrdinalIgnoreCase) Then
                    LogonTime = CDate(dr("LOGON_TIME"))
                    Return 1
                End If
            Next
            mstrOtherComputer = Text(dt.Rows(0)("COMPUTER"))
            LogonTime = CDate(dt.Rows(0)("LOGON_TIME"))
            Return 2
        End Function

        ''' <summary>Inserts this session's row.</summary>
        Public Function Add() As Boolean
            ErrorMessage = ""
            Try
                Execute(ConnectString, "INSERT INTO DSDBA.CURRENT_USERS (LOGON_SEQ, USERID, LOGON_APPLICATION, COMPUTER, LOGON_TIME, LOGON_VERSION)" &
                        " VALUES (@Seq, @UserId, @App, @Computer, @Time, @Version)",
                        "@Seq", LogonSeq, "@UserId", If(Userid, ""), "@App", If(LogonApplication, ""), "@Computer", If(Computer, ""),
                        "@Time", LogonTime, "@Version", If(LogonVersion, ""))
                Return True
            Catch ex As Exception
                ErrorMessage = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>Deletes this session's row.</summary>
        Public Function Delete() As Boolean
            ErrorMessage = ""
            Try
                Execute(ConnectString, "DELETE FROM DSDBA.CURRENT_USERS WHERE LOGON_SEQ = @Seq", "@Seq", LogonSeq)
                Return True
            Catch ex As Exception
                ErrorMessage = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>Deletes every session of this user and application.</summary>
        Public Sub ClearAllForUser()
            Execute(ConnectString, "DELETE FROM DSDBA.CURRENT_USERS WHERE USERID = @UserId AND LOGON_APPLICATION = @App",
                    "@UserId", If(Userid, ""), "@App", If(LogonApplication, ""))
        End Sub

#End Region

    End Class

End Namespace
