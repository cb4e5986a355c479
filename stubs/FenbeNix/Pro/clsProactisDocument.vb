' Stand-in for the maker's framework (FenbeNix.Pro): a document header's attachment flag (DSDBA.DOCUMENTS.OBJECTS).
Imports FenbeNix.Common

Namespace FenbeNix.Pro

    ''' <summary>The DOCUMENTS row of DocumentNo; Save writes Objects ("Y" = has attachments).</summary>
    Public Class clsProactisDocument

#Region "Properties"
        Public Property ConnectString As String = ""
        Public Property Company As String = ""
        Public Property DocumentNo As String = ""
        Public Property Objects As String = ""
        Public Property ErrorMessage As String = ""
        Public ReadOnly Property DocumentType As String = ""
        Public ReadOnly Property Status As String = ""
#End Region

#Region "Database"
        ''' <summary>Reads the header (of Company, when given); False with ErrorMessage when absent.</summary>
        Public Function Retrieve(blnLock As Boolean, strParam As String) As Boolean
            ErrorMessage = ""
            Try
                Using cn As New SqlConnection(ConnectString)
                    cn.Open()
                    Dim cmd As New SqlCommand("SELECT OBJECTS, DOCUMENT_TYPE, STATUS FROM DSDBA.DOCUMENTS" &
                        " WHERE DOCUMENT_NO = @DOCUMENT_NO AND (COMPANY = @COMPANY OR @COMPANY = '')", cn)
                    cmd.Parameters.AddWithValue("@DOCUMENT_NO", If(DocumentNo, ""))
                    cmd.Parameters.AddWithValue("@COMPANY", If(Company, ""))
                    Using rdr = cmd.ExecuteReader()
                        If Not rdr.Read() Then
                            ErrorMessage = "Document " & DocumentNo & " not found."
                            Return False
                        End If
                        Objects = NzStr(rdr(0))
                        _DocumentType = NzStr(rdr(1))
                        _Status = NzStr(rdr(2))
                    End Using
                End Using
                Return True
            Catch ex As Exception
                ErrorMessage = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>Writes Objects to the header; False with ErrorMessage when no row was updated.</summary>
        Public Function Save() As Boolean
            ErrorMessage = ""
            Try
                Using cn As New SqlConnection(ConnectString)
                    cn.Open()
                    Dim cmd As New SqlCommand("UPDATE DSDBA.DOCUMENTS SET OBJECTS = @OBJECTS WHERE DOCUMENT_NO = @DOCUMENT_NO", cn)
                    cmd.Parameters.AddWithValue("@OBJECTS", DbStr(Objects))
                    cmd.Parameters.AddWithValue("@DOCUMENT_NO", If(DocumentNo, ""))
                    If cmd.ExecuteNonQuery() = 0 Then
                        ErrorMessage = "Document " & DocumentNo & " not found."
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
