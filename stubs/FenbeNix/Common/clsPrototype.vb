' Stand-in for the maker's framework (FenbeNix.Common): a requisition template / prototype (DSDBA.PROTOTYPES).
Namespace FenbeNix.Common

    ''' <summary>A PROTOTYPES row read by PrototypeNo. DocumentLabel prefixes the numbers of its documents.</summary>
    Public Class clsPrototype

#Region "Properties"
        Public Property ConnectString As String = ""
        Public Property PrototypeNo As Integer
        Public Property ErrorMessage As String = ""

        Public ReadOnly Property Description As String = ""
        Public ReadOnly Property DocumentLabel As String = ""
        Public ReadOnly Property [Module] As String = ""
        Public ReadOnly Property DocumentType As String = ""
        ''' <summary>"T" template or "P" prototype.</summary>
        Public ReadOnly Property TemplatePrototype As String = ""
        Public ReadOnly Property Priced As String = ""
        ''' <summary>"" when not set.</summary>
        Public ReadOnly Property TransfFromLoc As String = ""
        ''' <summary>Nothing when not set.</summary>
        Public ReadOnly Property TransfFromSubloc As String
        ''' <summary>Nothing when not set.</summary>
        Public ReadOnly Property StockSublocation As String
#End Region

#Region "Database"
        ''' <summary>Reads the prototype; False with ErrorMessage when absent.</summary>
        Public Function Retrieve() As Boolean
            ErrorMessage = ""
            Try
                Dim dr As DataRow = GetRow(ConnectString, "SELECT DESCRIPTION, DOCUMENT_LABEL, MODULE, DOCUMENT_TYPE, TEMPLATE_PROTOTYPE, PRICED," &
                    " TRANSF_FROM_LOC, TRANSF_FROM_SUBLOC, STOCK_SUBLOCATION FROM DSDBA.PROTOTYPES WHERE PROTOTYPE_NO = @PROTOTYPE_NO", "@PROTOTYPE_NO", PrototypeNo)
                If dr Is Nothing Then
                    ErrorMessage = "Prototype " & PrototypeNo & " not found."
                    Return False
                End If
                _Description = Text(dr(0))
                _DocumentLabel = Text(dr(1))
                _Module = Text(dr(2))
                _DocumentType = Text(dr(3))
                _TemplatePrototype = Text(dr(4))
                _Priced = Text(dr(5))
                _TransfFromLoc = Text(dr(6))
                _TransfFromSubloc = If(IsDBNull(dr(7)), Nothing, Text(dr(7)))
                _StockSublocation = If(IsDBNull(dr(8)), Nothing, Text(dr(8)))
                Return True
            Catch ex As Exception
                ErrorMessage = ex.Message
                Return False
            End Try
        End Function
#End Region

    End Class

End Namespace
