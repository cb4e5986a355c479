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
                Dim dr As DataRow = GetRow(ConnectString, "SELECT OBJECTS, DOCUMENT_TYPE, STATUS FROM DSDBA.DOCUMENTS" &
                    " WHERE DOCUMENT_NO = @DOCUMENT_NO AND (COMPANY = @COMPANY OR @COMPANY = '')", "@DOCUMENT_NO", If(DocumentNo, ""), "@COMPANY", If(Company, ""))
                If dr Is Nothing Then
                    ErrorMessage = "Document " & DocumentNo & " not found."
                    Return False
                End If
                Objects = Text(dr(0))
                _DocumentType = Text(dr(1))
                _Status = Text(dr(2))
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
                If Execute(ConnectString, "UPDATE DSDBA.DOCUMENTS SET OBJECTS = @OBJECTS WHERE DOCUMENT_NO = @DOCUMENT_NO",
                           "@OBJECTS", DbStr(Objects), "@DOCUMENT_NO", If(DocumentNo, "")) = 0 Then
                    ErrorMessage = "Document " & DocumentNo & " not found."
                    Return False
                End If
                Return True
            Catch ex As Exception
                ErrorMessage = ex.Message
                Return False
            End Try
        End Function
#End Region

    End Class

End Namespace
