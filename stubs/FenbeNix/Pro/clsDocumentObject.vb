' Stand-in for the maker's framework (FenbeNix.Pro): a file attached to a document header (DSDBA.DOCUMENT_OBJECTS).
Imports FenbeNix.Common

Namespace FenbeNix.Pro

    ''' <summary>The attachment keyed by (DocumentNo, Description); the file's bytes are OleObject.
    ''' Description is cut to its 30-character column. clsDocItemObject reuses this for a line's attachment.</summary>
    Public Class clsDocumentObject

#Region "Properties"
        Public Property ConnectString As String = ""
        Public Property DocumentNo As String = ""
        Public Property Description As String = ""
        Public Property ClassName As String = ""
        Public Property EditAfterAuth As String = "N"
        Public Property AutoPrint As String = "Y"
        Public Property LinkFileName As String = ""
        Public Property OleObject As Byte()
        Public Property ErrorMessage As String = ""
#End Region

#Region "Database"
        Friend mstrTable As String = "DSDBA.DOCUMENT_OBJECTS"

        ''' <summary>The key as parameter name/value pairs; each parameter is named @ and its column.</summary>
        Friend Overridable Function Key() As Object()
            Return {"@DOCUMENT_NO", If(DocumentNo, ""), "@DESCRIPTION", Left(If(Description, ""), 30)}
        End Function

        ''' <summary>Whose attachment it is, for the not-found message.</summary>
        Friend Overridable Function Owner() As String
            Return DocumentNo
        End Function

        Private Shared Function KeyNames(arrKey() As Object) As IEnumerable(Of String)
            Return Enumerable.Range(0, arrKey.Length \ 2).Select(Function(i) CStr(arrKey(2 * i)))
        End Function

        Private Shared Function Where(arrKey() As Object) As String
            Return " WHERE " & String.Join(" AND ", KeyNames(arrKey).Select(Function(s) s.Substring(1) & " = " & s))
        End Function

        ''' <summary>Reads the attachment; False with ErrorMessage when absent.</summary>
        Public Function Retrieve() As Boolean
            ErrorMessage = ""
            Try
                Dim arrKey() As Object = Key()
                Dim dr As DataRow = GetRow(ConnectString, "SELECT CLASS_NAME, EDIT_AFTER_AUTH, AUTO_PRINT, LINK_FILE_NAME, OLE_OBJECT FROM " & mstrTable & Where(arrKey), arrKey)
                If dr Is Nothing Then
                    ErrorMessage = "Attachment '" & Description & "' of " & Owner() & " not found."
                    Return False
                End If
                ClassName = Text(dr(0))
                EditAfterAuth = Text(dr(1))
                AutoPrint = Text(dr(2))
                LinkFileName = Text(dr(3))
                OleObject = If(IsDBNull(dr(4)), Nothing, CType(dr(4), Byte()))
                Return True
            Catch ex As Exception
                ErrorMessage = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>Inserts the attachment, or replaces it when the key exists.</summary>
        Public Function Save() As Boolean
            ErrorMessage = ""
            Try
                Using cn As New SqlConnection(ConnectString)
                    cn.Open()
                    Dim arrKey() As Object = Key()
                    Dim strNames As String = String.Join(", ", KeyNames(arrKey))
                    Dim cmd As SqlCommand = NewCommand(cn, "SELECT COUNT(*) FROM " & mstrTable & Where(arrKey), arrKey)
                    If CInt(cmd.ExecuteScalar()) > 0 Then
                        cmd.CommandText = "UPDATE " & mstrTable & " SET CLASS_NAME = @CLASS_NAME, EDIT_AFTER_AUTH = @EDIT_AFTER_AUTH," &
                            " AUTO_PRINT = @AUTO_PRINT, LINK_FILE_NAME = @LINK_FILE_NAME, OLE_OBJECT = @OLE_OBJECT" & Where(arrKey)
                    Else
                        cmd.CommandText = "INSERT INTO " & mstrTable & " (" & strNames.Replace("@", "") & ", CLASS_NAME, EDIT_AFTER_AUTH, AUTO_PRINT," &
                            " LINK_FILE_NAME, OLE_OBJECT) VALUES (" & strNames & ", @CLASS_NAME, @EDIT_AFTER_AUTH, @AUTO_PRINT, @LINK_FILE_NAME, @OLE_OBJECT)"
                    End If
                    cmd.Parameters.AddWithValue("@CLASS_NAME", If(ClassName, ""))
                    cmd.Parameters.AddWithValue("@EDIT_AFTER_AUTH", If(EditAfterAuth, "N"))
                    cmd.Parameters.AddWithValue("@AUTO_PRINT", If(AutoPrint, "Y"))
                    cmd.Parameters.AddWithValue("@LINK_FILE_NAME", If(LinkFileName, ""))
                    cmd.Parameters.Add("@OLE_OBJECT", SqlDbType.VarBinary, -1).Value = If(OleObject Is Nothing, DBNull.Value, CObj(OleObject))
                    cmd.ExecuteNonQuery()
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
