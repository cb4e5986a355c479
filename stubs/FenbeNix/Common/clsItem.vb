' Stand-in for the maker's framework (FenbeNix.Common): an item with its purchase (PU) and stock (ST) module records (DSDBA.ITEMS, DSDBA.MODULE_ITEMS, DSDBA.UNITS_OF_MEASURE).
Namespace FenbeNix.Common

    ''' <summary>The ITEMS row of (Company, ItemId) and its PU / ST MODULE_ITEMS rows; unit names are the
    ''' UNITS_OF_MEASURE descriptions of PURCH_UOM and SKU_UNITS.</summary>
    Public Class clsItem

#Region "Properties"
        Public Property ConnectString As String = ""
        Public Property Company As String = ""
        Public Property ItemId As String = ""
        Public Property ErrorMessage As String = ""

        Public ReadOnly Property GenericItem As String = ""
        Public ReadOnly Property PurchUom As String = ""
        Public ReadOnly Property PurchaseUoMName As String = ""
        Public ReadOnly Property PurchaseDescription As String = ""
        Public ReadOnly Property PurchaseNominal As String = ""
        Public ReadOnly Property PurchaseAccount As String = ""
        Public ReadOnly Property PurchaseAccount2 As String = ""
        Public ReadOnly Property StockUom As String = ""
        Public ReadOnly Property StockUoMName As String = ""
        Public ReadOnly Property StockDescription As String = ""
        Public ReadOnly Property StockNominal As String = ""
        Public ReadOnly Property StockAccount As String = ""
        Public ReadOnly Property StockAccount2 As String = ""
#End Region

#Region "Database"
        ''' <summary>Reads the item; False with ErrorMessage when absent. A missing module record leaves its fields "".</summary>
        Public Function Retrieve(bln1 As Boolean, bln2 As Boolean) As Boolean
            ErrorMessage = ""
            Try
                Dim dr As DataRow = GetRow(ConnectString, "SELECT I.GENERIC_ITEM, I.PURCH_UOM, PU.DESCRIPTION AS PU_NAME, I.SKU_UNITS, SU.DESCRIPTION AS SU_NAME," &
                        " MP.DESCRIPTION AS P_DESC, MP.NOMINAL AS P_NOMINAL, MP.ACCOUNT AS P_ACCOUNT, MP.ACCOUNT2 AS P_ACCOUNT2," &
                        " MS.DESCRIPTION AS S_DESC, MS.NOMINAL AS S_NOMINAL, MS.ACCOUNT AS S_ACCOUNT, MS.ACCOUNT2 AS S_ACCOUNT2" &
                        " FROM DSDBA.ITEMS I" &
                        " LEFT OUTER JOIN DSDBA.UNITS_OF_MEASURE PU ON PU.UOM_CODE = I.PURCH_UOM" &
                        " LEFT OUTER JOIN DSDBA.UNITS_OF_MEASURE SU ON SU.UOM_CODE = I.SKU_UNITS" &
                        " LEFT OUTER JOIN DSDBA.MODULE_ITEMS MP ON MP.COMPANY = I.COMPANY AND MP.ITEM_ID = I.ITEM_ID AND MP.MODULE = 'PU'" &
                        " LEFT OUTER JOIN DSDBA.MODULE_ITEMS MS ON MS.COMPANY = I.COMPANY AND MS.ITEM_ID = I.ITEM_ID AND MS.MODULE = 'ST'" &
                        " WHERE I.COMPANY = @COMPANY AND I.ITEM_ID = @ITEM_ID", "@COMPANY", If(Company, ""), "@ITEM_ID", If(ItemId, ""))
                If dr Is Nothing Then
                    ErrorMessage = "Item " & ItemId & " not found."
                    Return False
                End If
                _GenericItem = Text(dr(0))
                _PurchUom = Text(dr(1))
                _PurchaseUoMName = Text(dr(2))
                _StockUom = Text(dr(3))
                _StockUoMName = Text(dr(4))
                _PurchaseDescription = Text(dr(5))
                _PurchaseNominal = Text(dr(6))
                _PurchaseAccount = Text(dr(7))
                _PurchaseAccount2 = Text(dr(8))
                _StockDescription = Text(dr(9))
                _StockNominal = Text(dr(10))
                _StockAccount = Text(dr(11))
                _StockAccount2 = Text(dr(12))
                Return True
            Catch ex As Exception
                ErrorMessage = ex.Message
                Return False
            End Try
        End Function
#End Region

    End Class

End Namespace
