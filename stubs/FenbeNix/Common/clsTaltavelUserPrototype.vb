' Stand-in for the maker's framework (FenbeNix.Common): a user group's rights on a prototype (DSDBA.USER_PROTOTYPES).
Namespace FenbeNix.Common

    ''' <summary>The USER_PROTOTYPES row of (Usergroup, PrototypeNo).</summary>
    Public Class clsTaltavelUserPrototype

#Region "Properties"
        Public Property ConnectString As String = ""
        Public Property Usergroup As String = ""
        Public Property PrototypeNo As Integer
        Public Property ErrorMessage As String = ""
        ''' <summary>"N" = the group may edit any item description; otherwise generic items only.</summary>
        Public ReadOnly Property EditGenericOnly As String = ""
#End Region

#Region "Database"
        ''' <summary>Reads the row; False with ErrorMessage when the group has no access to the prototype.</summary>
        Public Function Retrieve() As Boolean
            ErrorMessage = ""
            Try
                Using cn As New SqlConnection(ConnectString)
                    cn.Open()
                    Dim cmd As New SqlCommand("SELECT EDIT_GENERIC_ONLY FROM DSDBA.USER_PROTOTYPES" &
                        " WHERE USERGROUP = @USERGROUP AND PROTOTYPE_NO = @PROTOTYPE_NO", cn)
                    cmd.Parameters.AddWithValue("@USERGROUP", If(Usergroup, ""))
                    cmd.Parameters.Add("@PROTOTYPE_NO", SqlDbType.Int).Value = PrototypeNo
                    Dim objValue As Object = cmd.ExecuteScalar()
                    If objValue Is Nothing Then
                        ErrorMessage = "User group " & Usergroup & " has no access to prototype " & PrototypeNo & "."
                        Return False
                    End If
                    _EditGenericOnly = Text(objValue)
                End Using
                Return True
            Catch ex As Exception
                ErrorMessage = ex.Message
                Return False
            End Try
        End Function
#End Region

    End Class

End Namespace
