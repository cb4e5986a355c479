' Stand-in for the maker's framework (FenbeNix.Pro): a document line's attachment flag (DSDBA.DOCUMENT_ITEMS.OBJECTS).
Imports FenbeNix.Common

Namespace FenbeNix.Pro

    ''' <summary>The DOCUMENT_ITEMS row of (DocumentNo, LineNo); Save writes Objects ("Y" = has attachments).</summary>
    Public Class clsProactisDocumentItem

#Region "Properties"
        Public Property ConnectString As String = ""
        Public Property Company As String = ""
        Public Property DocumentNo As String = ""
        Public Property LineNo As Integer
        Public Property Objects As String = ""
        Public Property ErrorMessage As String = ""
        Public ReadOnly Property ItemId As String = ""
        Public ReadOnly Property ReplicaItemSeq As Integer
        Public ReadOnly Property Description As String = ""
#End Region

#Region "Database"
        ''' <summary>Reads the line by DocumentNo and LineNo (of Company, when given); False with ErrorMessage when absent.</summary>
        Public Function Retrieve(blnLock As Boolean, int2 As Integer, str3 As String, int4 As Integer, bln5 As Boolean) As Boolean
            ErrorMessage = ""
            Try
                Using cn As New SqlConnection(ConnectString)
                    cn.Open()
                    Dim cmd As New SqlCommand("SELECT ITEM_ID, REPLICA_ITEM_SEQ, DESCRIPTION, OBJECTS FROM DSDBA.DOCUMENT_ITEMS" &
                        " WHERE DOCUMENT_NO = @DOCUMENT_NO AND LINE_NO = @LINE_NO AND (COMPANY = @COMPANY OR @COMPANY = '')", cn)
                    cmd.Parameters.AddWithValue("@DOCUMENT_NO", If(DocumentNo, ""))
                    cmd.Parameters.Add("@LINE_NO", SqlDbType.Int).Value = LineNo
                    cmd.Parameters.AddWithValue("@COMPANY", If(Company, ""))
                    Using rdr = cmd.ExecuteReader()
                        If Not rdr.Read() Then
                            ErrorMessage = "Line " & LineNo & " of document " & DocumentNo & " not found."
                            Return False
                        End If
                        _ItemId = NzStr(rdr(0))
                        _ReplicaItemSeq = CInt(NzDbl(rdr(1)))
                        _Description = NzStr(rdr(2))
                        Objects = NzStr(rdr(3))
                    End Using
                End Using
                Return True
            Catch ex As Exception
                ErrorMessage = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>Writes Objects to the line read by Retrieve; False with ErrorMessage when no row was updated.</summary>
        Public Function Save(strParam As String) As Boolean
            ErrorMessage = ""
            Try
                Using cn As New SqlConnection(ConnectString)
                    cn.Open()
                    Dim cmd As New SqlCommand("UPDATE DSDBA.DOCUMENT_ITEMS SET OBJECTS = @OBJECTS" &
                        " WHERE DOCUMENT_NO = @DOCUMENT_NO AND ITEM_ID = @ITEM_ID AND REPLICA_ITEM_SEQ = @REPLICA_ITEM_SEQ", cn)
                    cmd.Parameters.AddWithValue("@OBJECTS", DbStr(Objects))
                    cmd.Parameters.AddWithValue("@DOCUMENT_NO", If(DocumentNo, ""))
                    cmd.Parameters.AddWithValue("@ITEM_ID", ItemId)
                    cmd.Parameters.Add("@REPLICA_ITEM_SEQ", SqlDbType.Int).Value = ReplicaItemSeq
                    If cmd.ExecuteNonQuery() = 0 Then
                        ErrorMessage = "Line " & LineNo & " of document " & DocumentNo & " not found."
                        Return False
                    End If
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
