' Stand-in for the maker's framework (FenbeNix.Common): a file attached to a document line (DSDBA.DOCUMENT_ITEM_OBJECTS).
Namespace FenbeNix.Common

    ''' <summary>The attachment keyed by (DocumentNo, ItemId, ReplicaItemSeq, Description); the file's bytes are OleObject.
    ''' Description is cut to its 30-character column. Retrieve and Save are the header attachment's.</summary>
    Public Class clsDocItemObject
        Inherits FenbeNix.Pro.clsDocumentObject

        Public Property ItemId As String = ""
        Public Property ReplicaItemSeq As Integer

        Public Sub New()
            mstrTable = "DSDBA.DOCUMENT_ITEM_OBJECTS"
        End Sub

        Friend Overrides Function Key() As Object()
            Return {"@DOCUMENT_NO", If(DocumentNo, ""), "@ITEM_ID", If(ItemId, ""), "@REPLICA_ITEM_SEQ", ReplicaItemSeq, "@DESCRIPTION", Left(If(Description, ""), 30)}
        End Function

        Friend Overrides Function Owner() As String
            Return DocumentNo & " item " & ItemId
        End Function

    End Class

End Namespace
