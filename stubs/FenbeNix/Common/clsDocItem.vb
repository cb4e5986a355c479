' Stand-in for the maker's framework (FenbeNix.Common): a document line (DSDBA.DOCUMENT_ITEMS).
Namespace FenbeNix.Common

    ''' <summary>One DOCUMENT_ITEMS row. UoMName / PPUoMName are the unit descriptions (read only from the
    ''' database); PricePerUomCode "none" (or "") means no separate price unit and is stored as NULL.</summary>
    Public Class clsDocItem

#Region "Properties"
        Public Property ConnectString As String = ""
        Public Property Company As String = ""
        Public Property DocumentNumber As String = ""
        Public Property ErrorMessage As String = ""

        Public Property ItemID As String = ""
        Public Property ReplicaItemSeq As Integer
        Public Property LineNo As Integer
        Public Property Description As String = ""
        Public Property Quantity As Double
        Public Property DeliveredQty As Double
        Public Property UoMCode As String = ""
        Public Property UoMName As String = ""
        Public Property Price As Double
        Public Property PricePerUomCode As String = "none"
        Public Property PPUoMName As String = ""
        Public Property DeliveryDate As Date
        Public Property ExtComments As String = ""
        Public Property Reference As String = ""
        Public Property ItemNominal As String = ""
        Public Property ItemAccount As String = ""
        Public Property Item2Account As String = ""
        Public Property Objects As String = ""
#End Region

#Region "Database"
        ''' <summary>Inserts the row, or updates it when (DocumentNumber, ItemID, ReplicaItemSeq) exists. Quantities and
        ''' prices are held per the item's purchase unit and stored per base unit.</summary>
        Public Function Save() As Boolean
            ErrorMessage = ""
            Try
                Using cn As New SqlConnection(ConnectString)
                    cn.Open()
                    Dim objConv As Object = NewCommand(cn, "SELECT U.CONV_FACTOR FROM DSDBA.ITEMS I INNER JOIN DSDBA.UNITS_OF_MEASURE U" &
                        " ON U.UOM_CODE = I.PURCH_UOM WHERE I.COMPANY = @COMPANY AND I.ITEM_ID = @ITEM_ID", {"@COMPANY", Company, "@ITEM_ID", ItemID}).ExecuteScalar()
                    Dim dblConv As Double = If(objConv Is Nothing OrElse IsDBNull(objConv), 1, CDbl(objConv))
                    Dim cmd As New SqlCommand("SELECT COUNT(*) FROM DSDBA.DOCUMENT_ITEMS WHERE DOCUMENT_NO = @DOCUMENT_NO" &
                        " AND ITEM_ID = @ITEM_ID AND REPLICA_ITEM_SEQ = @REPLICA_ITEM_SEQ", cn)
                    With cmd.Parameters
                        .AddWithValue("@DOCUMENT_NO", DocumentNumber)
                        .AddWithValue("@ITEM_ID", ItemID)
                        .Add("@REPLICA_ITEM_SEQ", SqlDbType.Int).Value = ReplicaItemSeq
                    End With
                    If CInt(cmd.ExecuteScalar()) > 0 Then
                        cmd.CommandText = "UPDATE DSDBA.DOCUMENT_ITEMS SET COMPANY = @COMPANY, LINE_NO = @LINE_NO, DESCRIPTION = @DESCRIPTION," &
                            " QUANTITY = @QUANTITY, UOM_CODE = @UOM_CODE, PRICE = @PRICE, PRICE_PER_UOM_CODE = @PRICE_PER_UOM_CODE," &
                            " DELIVERY_DATE = @DELIVERY_DATE, EXT_COMMENTS = @EXT_COMMENTS, ITEM_REFERENCE = @ITEM_REFERENCE," &
                            " NOMINAL = @NOMINAL, ACCOUNT = @ACCOUNT, ACCOUNT2 = @ACCOUNT2, DELIVERED_QTY = @DELIVERED_QTY, OBJECTS = @OBJECTS" &
                            " WHERE DOCUMENT_NO = @DOCUMENT_NO AND ITEM_ID = @ITEM_ID AND REPLICA_ITEM_SEQ = @REPLICA_ITEM_SEQ"
                    Else
                        cmd.CommandText = "INSERT INTO DSDBA.DOCUMENT_ITEMS (COMPANY, DOCUMENT_NO, ITEM_ID, REPLICA_ITEM_SEQ, LINE_NO," &
                            " DESCRIPTION, QUANTITY, UOM_CODE, PRICE, PRICE_PER_UOM_CODE, DELIVERY_DATE, EXT_COMMENTS, ITEM_REFERENCE," &
                            " NOMINAL, ACCOUNT, ACCOUNT2, DELIVERED_QTY, OBJECTS) VALUES (@COMPANY, @DOCUMENT_NO, @ITEM_ID," &
                            " @REPLICA_ITEM_SEQ, @LINE_NO, @DESCRIPTION, @QUANTITY, @UOM_CODE, @PRICE, @PRICE_PER_UOM_CODE," &
                            " @DELIVERY_DATE, @EXT_COMMENTS, @ITEM_REFERENCE, @NOMINAL, @ACCOUNT, @ACCOUNT2, @DELIVERED_QTY, @OBJECTS)"
                    End If
                    With cmd.Parameters
                        .AddWithValue("@COMPANY", Company)
                        .Add("@LINE_NO", SqlDbType.Int).Value = LineNo
                        .AddWithValue("@DESCRIPTION", If(Description, ""))
                        .Add("@QUANTITY", SqlDbType.Decimal).Value = CDec(Quantity * dblConv)
                        .AddWithValue("@UOM_CODE", If(UoMCode, ""))
                        .Add("@PRICE", SqlDbType.Decimal).Value = CDec(Price / dblConv)
                        .AddWithValue("@PRICE_PER_UOM_CODE", If(PricePerUomCode = "none", DBNull.Value, DbStr(PricePerUomCode)))
                        .Add("@DELIVERY_DATE", SqlDbType.DateTime).Value = DbDate(DeliveryDate)
                        .AddWithValue("@EXT_COMMENTS", DbStr(ExtComments))
                        .AddWithValue("@ITEM_REFERENCE", DbStr(Reference))
                        .AddWithValue("@NOMINAL", DbStr(ItemNominal))
                        .AddWithValue("@ACCOUNT", DbStr(ItemAccount))
                        .AddWithValue("@ACCOUNT2", DbStr(Item2Account))
                        .Add("@DELIVERED_QTY", SqlDbType.Decimal).Value = CDec(DeliveredQty * dblConv)
                        .AddWithValue("@OBJECTS", DbStr(Objects))
                    End With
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
