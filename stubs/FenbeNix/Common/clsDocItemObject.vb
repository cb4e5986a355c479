' Stand-in for the maker's framework (FenbeNix.Common): a file attached to a document line (DSDBA.DOCUMENT_ITEM_OBJECTS).
Namespace FenbeNix.Common

    ''' <summary>The attachment keyed by (DocumentNo, ItemId, ReplicaItemSeq, Description); the file's bytes are OleObject.
    ''' Description is cut to its 30-character column.</summary>
    Public Class clsDocItemObject

#Region "Properties"
        Public Property ConnectString As String = ""
        Public Property DocumentNo As String = ""
        Public Property ItemId As String = ""
        Public Property ReplicaItemSeq As Integer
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
            cmd.Parameters.AddWithValue("@ITEM_ID", If(ItemId, ""))
            cmd.Parameters.Add("@REPLICA_ITEM_SEQ", SqlDbType.Int).Value = ReplicaItemSeq
            cmd.Parameters.AddWithValue("@DESCRIPTION", Left(If(Description, ""), 30))
        End Sub

        Private Const mcstrKey As String = " WHERE DOCUMENT_NO = @DOCUMENT_NO AND ITEM_ID = @ITEM_ID AND REPLICA_ITEM_SEQ = @REPLICA_ITEM_SEQ AND DESCRIPTION = @DESCRIPTION"

        ''' <summary>Reads the attachment; False with ErrorMessage when absent.</summary>
        Public Function Retrieve() As Boolean
            ErrorMessage = ""
            Try
                Using cn As New SqlConnection(ConnectString)
                    cn.Open()
                    Dim cmd As New SqlCommand("SELECT CLASS_NAME, EDIT_AFTER_AUTH, AUTO_PRINT, LINK_FILE_NAME, OLE_OBJECT FROM DSDBA.DOCUMENT_ITEM_OBJECTS" & mcstrKey, cn)
                    AddKey(cmd)
                    Using rdr = cmd.ExecuteReader()
                        If Not rdr.Read() Then
                            ErrorMessage = "Attachment '" & Description & "' of " & DocumentNo & " item " & ItemId & " not found."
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
                    Dim cmd As New SqlCommand("SELECT COUNT(*) FROM DSDBA.DOCUMENT_ITEM_OBJECTS" & mcstrKey, cn)
                    AddKey(cmd)
                    If CInt(cmd.ExecuteScalar()) > 0 Then
                        cmd.CommandText = "UPDATE DSDBA.DOCUMENT_ITEM_OBJECTS SET CLASS_NAME = @CLASS_NAME, EDIT_AFTER_AUTH = @EDIT_AFTER_AUTH," &
                            " AUTO_PRINT = @AUTO_PRINT, LINK_FILE_NAME = @LINK_FILE_NAME, OLE_OBJECT = @OLE_OBJECT" & mcstrKey
                    Else
                        cmd.CommandText = "INSERT INTO DSDBA.DOCUMENT_ITEM_OBJECTS (DOCUMENT_NO, ITEM_ID, REPLICA_ITEM_SEQ, DESCRIPTION, CLASS_NAME," &
                            " EDIT_AFTER_AUTH, AUTO_PRINT, LINK_FILE_NAME, OLE_OBJECT) VALUES (@DOCUMENT_NO, @ITEM_ID, @REPLICA_ITEM_SEQ," &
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
