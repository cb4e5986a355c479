' Stand-in for the maker's framework (FenbeNix.Pro): a file attached to a document header (DSDBA.DOCUMENT_OBJECTS).
Imports FenbeNix.Common

Namespace FenbeNix.Pro

    ''' <summary>The attachment keyed by (DocumentNo, Description); the file's bytes are OleObject.
    ''' Description is cut to its 30-character column.</summary>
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
        Private Sub AddKey(cmd As SqlCommand)
            cmd.Parameters.AddWithValue("@DOCUMENT_NO", If(DocumentNo, ""))
            cmd.Parameters.AddWithValue("@DESCRIPTION", Left(If(Description, ""), 30))
        End Sub

        Private Const mcstrKey As String = " WHERE DOCUMENT_NO = @DOCUMENT_NO AND DESCRIPTION = @DESCRIPTION"

        ''' <summary>Reads the attachment; False with ErrorMessage when absent.</summary>
        Public Function Retrieve() As Boolean
            ErrorMessage = ""
            Try
                Using cn As New SqlConnection(ConnectString)
                    cn.Open()
                    Dim cmd As New SqlCommand("SELECT CLASS_NAME, EDIT_AFTER_AUTH, AUTO_PRINT, LINK_FILE_NAME, OLE_OBJECT FROM DSDBA.DOCUMENT_OBJECTS" & mcstrKey, cn)
                    AddKey(cmd)
                    Using rdr = cmd.ExecuteReader()
                        If Not rdr.Read() Then
                            ErrorMessage = "Attachment '" & Description & "' of " & DocumentNo & " not found."
                            Return False
                        End If
                        ClassName = NzStr(rdr(0))
                        EditAfterAuth = NzStr(rdr(1))
                        AutoPrint = NzStr(rdr(2))
                        LinkFileName = NzStr(rdr(3))
                        OleObject = If(IsDBNull(rdr(4)), Nothing, CType(rdr(4), Byte()))
                    End Using
                End Using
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
                    Dim cmd As New SqlCommand("SELECT COUNT(*) FROM DSDBA.DOCUMENT_OBJECTS" & mcstrKey, cn)
                    AddKey(cmd)
                    If CInt(cmd.ExecuteScalar()) > 0 Then
                        cmd.CommandText = "UPDATE DSDBA.DOCUMENT_OBJECTS SET CLASS_NAME = @CLASS_NAME, EDIT_AFTER_AUTH = @EDIT_AFTER_AUTH," &
                            " AUTO_PRINT = @AUTO_PRINT, LINK_FILE_NAME = @LINK_FILE_NAME, OLE_OBJECT = @OLE_OBJECT" & mcstrKey
                    Else
                        cmd.CommandText = "INSERT INTO DSDBA.DOCUMENT_OBJECTS (DOCUMENT_NO, DESCRIPTION, CLASS_NAME," &
                            " EDIT_AFTER_AUTH, AUTO_PRINT, LINK_FILE_NAME, OLE_OBJECT) VALUES (@DOCUMENT_NO," &
                            " @DESCRIPTION, @CLASS_NAME, @EDIT_AFTER_AUTH, @AUTO_PRINT, @LINK_FILE_NAME, @OLE_OBJECT)"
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
