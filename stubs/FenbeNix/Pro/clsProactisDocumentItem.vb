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
                Dim dr As DataRow = GetRow(ConnectString, "SELECT ITEM_ID, REPLICA_ITEM_SEQ, DESCRIPTION, OBJECTS FROM DSDBA.DOCUMENT_ITEMS" &
                    " WHERE DOCUMENT_NO = @DOCUMENT_NO AND LINE_NO = @LINE_NO AND (COMPANY = @COMPANY OR @COMPANY = '')",
                    "@DOCUMENT_NO", If(DocumentNo, ""), "@LINE_NO", LineNo, "@COMPANY", If(Company, ""))
                If dr Is Nothing Then
                    ErrorMessage = "Line " & LineNo & " of document " & DocumentNo & " not found."
                    Return False
                End If
                _ItemId = Text(dr(0))
                _ReplicaItemSeq = CInt(NzDbl(dr(1)))
                _Description = Text(dr(2))
                Objects = Text(dr(3))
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
                If Execute(ConnectString, "UPDATE DSDBA.DOCUMENT_ITEMS SET OBJECTS = @OBJECTS" &
                           " WHERE DOCUMENT_NO = @DOCUMENT_NO AND ITEM_ID = @ITEM_ID AND REPLICA_ITEM_SEQ = @REPLICA_ITEM_SEQ",
                           "@OBJECTS", DbStr(Objects), "@DOCUMENT_NO", If(DocumentNo, ""), "@ITEM_ID", ItemId, "@REPLICA_ITEM_SEQ", ReplicaItemSeq) = 0 Then
                    ErrorMessage = "Line " & LineNo & " of document " & DocumentNo & " not found."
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
