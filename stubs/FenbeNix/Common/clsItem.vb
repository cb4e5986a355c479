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
                Using cn As New SqlConnection(ConnectString)
                    cn.Open()
                    Dim cmd As New SqlCommand("SELECT I.GENERIC_ITEM, I.PURCH_UOM, PU.DESCRIPTION AS PU_NAME, I.SKU_UNITS, SU.DESCRIPTION AS SU_NAME," &
                        " MP.DESCRIPTION AS P_DESC, MP.NOMINAL AS P_NOMINAL, MP.ACCOUNT AS P_ACCOUNT, MP.ACCOUNT2 AS P_ACCOUNT2," &
                        " MS.DESCRIPTION AS S_DESC, MS.NOMINAL AS S_NOMINAL, MS.ACCOUNT AS S_ACCOUNT, MS.ACCOUNT2 AS S_ACCOUNT2" &
                        " FROM DSDBA.ITEMS I" &
                        " LEFT OUTER JOIN DSDBA.UNITS_OF_MEASURE PU ON PU.UOM_CODE = I.PURCH_UOM" &
                        " LEFT OUTER JOIN DSDBA.UNITS_OF_MEASURE SU ON SU.UOM_CODE = I.SKU_UNITS" &
                        " LEFT OUTER JOIN DSDBA.MODULE_ITEMS MP ON MP.COMPANY = I.COMPANY AND MP.ITEM_ID = I.ITEM_ID AND MP.MODULE = 'PU'" &
                        " LEFT OUTER JOIN DSDBA.MODULE_ITEMS MS ON MS.COMPANY = I.COMPANY AND MS.ITEM_ID = I.ITEM_ID AND MS.MODULE = 'ST'" &
                        " WHERE I.COMPANY = @COMPANY AND I.ITEM_ID = @ITEM_ID", cn)
                    cmd.Parameters.AddWithValue("@COMPANY", If(Company, ""))
                    cmd.Parameters.AddWithValue("@ITEM_ID", If(ItemId, ""))
                    Using rdr = cmd.ExecuteReader()
                        If Not rdr.Read() Then
                            ErrorMessage = "Item " & ItemId & " not found."
                            Return False
                        End If
                        _GenericItem = NzStr(rdr(0))
                        _PurchUom = NzStr(rdr(1))
                        _PurchaseUoMName = NzStr(rdr(2))
                        _StockUom = NzStr(rdr(3))
                        _StockUoMName = NzStr(rdr(4))
                        _PurchaseDescription = NzStr(rdr(5))
                        _PurchaseNominal = NzStr(rdr(6))
                        _PurchaseAccount = NzStr(rdr(7))
                        _PurchaseAccount2 = NzStr(rdr(8))
                        _StockDescription = NzStr(rdr(9))
                        _StockNominal = NzStr(rdr(10))
                        _StockAccount = NzStr(rdr(11))
                        _StockAccount2 = NzStr(rdr(12))
                    End Using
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
