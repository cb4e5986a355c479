' Stand-in for the maker's framework (FenbeNix.Common): a document (requisition / order) header with its items (DSDBA.DOCUMENTS, DSDBA.DOCUMENT_ITEMS).
Namespace FenbeNix.Common

    ''' <summary>A DOCUMENTS row, its address and its DOCUMENT_ITEMS lines.
    ''' Save writes the header (insert or update) and then replaces the lines with DocumentItems;
    ''' a blank DocumentNumber gets NewDocumentNumber (prototype label and the label's sequence).</summary>
    Public Class clsDocument

#Region "Properties"
        Private mstrCompany As String = ""
        Private mlstItems As New List(Of clsDocItem)

        Public Property DatabaseLogon As clsDatabaseLogon
        Public Property DocumentNumber As String = ""
        Public Property ErrorMessage As String = ""

        ''' <summary>The company given, or the logon's company when none was given.</summary>
        Public Property Company As String
            Get
                If mstrCompany = "" AndAlso DatabaseLogon IsNot Nothing Then Return DatabaseLogon.CompanyCode
                Return mstrCompany
            End Get
            Set(value As String)
                mstrCompany = If(value, "")
            End Set
        End Property

        Public Property DocumentType As String = "RQ"
        Public Property Status As String = "UA"
        Public Property Prototype As Integer
        Public Property DocumentDate As Date = Date.Today
        Public Property Ledger As String = ""
        Public Property Account As String = ""
        Public Property AccountTitle As String = ""
        Public Property Department As String = ""
        Public Property ExtComments As String = ""
        Public Property DelAddressID As String = ""
        Public Property InvAddressID As String = ""
        Public Property DeliveryDate As Date
        Public Property DocumentReference As String = ""
        Public Property Reference1 As String = ""
        Public Property Reference2 As String = ""
        Public Property Reference3 As String = ""
        Public Property Reference4 As String = ""
        Public Property Reference5 As String = ""
        Public Property Reference6 As String = ""
        Public Property HomeNetValue As Decimal
        Public Property Objects As String = ""
        Public Property DocAddress As New clsAddress

        ''' <summary>The lines: filled by LoadItemsFromDatabase, written by Save.</summary>
        Public ReadOnly Property DocumentItems As List(Of clsDocItem)
            Get
                Return mlstItems
            End Get
        End Property
#End Region

#Region "Constructor"
        Public Sub New(Optional objParent As Object = Nothing, Optional strParam As String = "")
        End Sub
#End Region

#Region "Database"
        Private Function OpenConnection() As SqlConnection
            Dim cn As New SqlConnection(DatabaseLogon.ConnectString)
            cn.Open()
            Return cn
        End Function

        ''' <summary>Reads the header of DocumentNumber. False (with ErrorMessage) when absent.</summary>
        Public Function LoadFromDatabase(blnLock As Boolean, strParam As String) As Boolean
            ErrorMessage = ""
            Try
                Dim dr As DataRow = GetRow(DatabaseLogon.ConnectString,
                    "SELECT COMPANY, DOCUMENT_TYPE, STATUS, PROTOTYPE_NO, DOCUMENT_DATE, LEDGER, ACCOUNT, ACCOUNT_TITLE," &
                    " DEPARTMENT, EXT_COMMENTS, DEL_ADDRESS_ID, INV_ADDRESS_ID, DELIVERY_DATE, DOCUMENT_REFERENCE," &
                    " REFERENCE_1, REFERENCE_2, REFERENCE_3, REFERENCE_4, REFERENCE_5, REFERENCE_6, HOME_NET_VALUE, OBJECTS," &
                    " ADDR_NAME, ADDR_LINE1, ADDR_LINE2, ADDR_LINE3, ADDR_POST_TOWN, ADDR_COUNTY, ADDR_POSTCODE, ADDR_COUNTRY" &
                    " FROM DSDBA.DOCUMENTS WHERE DOCUMENT_NO = @DOCUMENT_NO", "@DOCUMENT_NO", If(DocumentNumber, ""))
                If dr Is Nothing Then
                    ErrorMessage = "Document " & DocumentNumber & " not found."
                    Return False
                End If
                Company = Text(dr(0))
                DocumentType = Text(dr(1))
                Status = Text(dr(2))
                Prototype = CInt(NzDbl(dr(3)))
                DocumentDate = NzDate(dr(4))
                Ledger = Text(dr(5))
                Account = Text(dr(6))
                AccountTitle = Text(dr(7))
                Department = Text(dr(8))
                ExtComments = Text(dr(9))
                DelAddressID = Text(dr(10))
                InvAddressID = Text(dr(11))
                DeliveryDate = NzDate(dr(12))
                DocumentReference = Text(dr(13))
                Reference1 = Text(dr(14))
                Reference2 = Text(dr(15))
                Reference3 = Text(dr(16))
                Reference4 = Text(dr(17))
                Reference5 = Text(dr(18))
                Reference6 = Text(dr(19))
                HomeNetValue = CDec(NzDbl(dr(20)))
                Objects = Text(dr(21))
                DocAddress = New clsAddress With {.DatabaseLogon = DatabaseLogon,
                    .AddressName = Text(dr(22)), .Description = Text(dr(22)),
                    .Address1 = Text(dr(23)), .Address2 = Text(dr(24)), .Address3 = Text(dr(25)),
                    .PostTown = Text(dr(26)), .County = Text(dr(27)), .Postcode = Text(dr(28)), .Country = Text(dr(29))}
                Return True
            Catch ex As Exception
                ErrorMessage = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>Fills DocumentItems with the lines of DocumentNumber in LINE_NO order, unit names joined; quantities and
        ''' prices per the item's purchase unit (the table holds them per base unit).</summary>
        Public Function LoadItemsFromDatabase(bln1 As Boolean, bln2 As Boolean, bln3 As Boolean) As Boolean
            ErrorMessage = ""
            mlstItems.Clear()
            Try
                For Each dr As DataRow In GetTable(DatabaseLogon.ConnectString,
                    "SELECT DI.ITEM_ID, DI.REPLICA_ITEM_SEQ, DI.LINE_NO, DI.DESCRIPTION, DI.QUANTITY / ISNULL(IU.CONV_FACTOR, 1), DI.UOM_CODE, DI.PRICE * ISNULL(IU.CONV_FACTOR, 1)," &
                    " DI.PRICE_PER_UOM_CODE, DI.DELIVERY_DATE, DI.EXT_COMMENTS, DI.ITEM_REFERENCE, DI.NOMINAL, DI.ACCOUNT," &
                    " DI.ACCOUNT2, DI.DELIVERED_QTY / ISNULL(IU.CONV_FACTOR, 1), DI.OBJECTS, U.DESCRIPTION AS UOM_NAME, PU.DESCRIPTION AS PP_UOM_NAME, DI.COMPANY" &
                    " FROM DSDBA.DOCUMENT_ITEMS DI" &
                    " LEFT OUTER JOIN DSDBA.ITEMS I ON I.COMPANY = DI.COMPANY AND I.ITEM_ID = DI.ITEM_ID" &
                    " LEFT OUTER JOIN DSDBA.UNITS_OF_MEASURE IU ON IU.UOM_CODE = I.PURCH_UOM" &
                    " LEFT OUTER JOIN DSDBA.UNITS_OF_MEASURE U ON U.UOM_CODE = DI.UOM_CODE" &
                    " LEFT OUTER JOIN DSDBA.UNITS_OF_MEASURE PU ON PU.UOM_CODE = DI.PRICE_PER_UOM_CODE" &
                    " WHERE DI.DOCUMENT_NO = @DOCUMENT_NO ORDER BY DI.LINE_NO, DI.ITEM_ID, DI.REPLICA_ITEM_SEQ", "@DOCUMENT_NO", If(DocumentNumber, "")).Rows
                    Dim cItem As New clsDocItem With {.ConnectString = DatabaseLogon.ConnectString,
                        .DocumentNumber = DocumentNumber, .Company = Text(dr(18)),
                        .ItemID = Text(dr(0)), .ReplicaItemSeq = CInt(NzDbl(dr(1))), .LineNo = CInt(NzDbl(dr(2))),
                        .Description = Text(dr(3)), .Quantity = NzDbl(dr(4)), .UoMCode = Text(dr(5)),
                        .Price = NzDbl(dr(6)), .DeliveryDate = NzDate(dr(8)), .ExtComments = Text(dr(9)),
                        .Reference = Text(dr(10)), .ItemNominal = Text(dr(11)), .ItemAccount = Text(dr(12)),
                        .Item2Account = Text(dr(13)), .DeliveredQty = NzDbl(dr(14)), .Objects = Text(dr(15)),
                        .UoMName = Text(dr(16))}
                    ' No separate price unit is reported as "none"; its name is then the line unit's.
                    If IsDBNull(dr(7)) OrElse Text(dr(7)) = "" Then
                        cItem.PricePerUomCode = "none"
                        cItem.PPUoMName = cItem.UoMName
                    Else
                        cItem.PricePerUomCode = Text(dr(7))
                        cItem.PPUoMName = Text(dr(17))
                    End If
                    mlstItems.Add(cItem)
                Next
                Return True
            Catch ex As Exception
                ErrorMessage = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>A new number for a document of the given prototype: the prototype's DOCUMENT_LABEL followed
        ''' by the next value of the DSDBA.SEQUENCES row named after that label (the row is advanced; created at 1
        ''' when absent). "" with ErrorMessage on failure.</summary>
        Public Function NewDocumentNumber(intPrototypeNo As Integer) As String
            ErrorMessage = ""
            Dim cPT As New clsPrototype With {.ConnectString = DatabaseLogon.ConnectString, .PrototypeNo = intPrototypeNo}
            If Not cPT.Retrieve() Then
                ErrorMessage = cPT.ErrorMessage
                Return ""
            End If
            Return NewDocumentNumber(cPT.DocumentLabel)
        End Function

        ''' <summary>A new number with the given label (e.g. "GR"): the label followed by the next value of the
        ''' DSDBA.SEQUENCES row named after it (advanced; created at 1 when absent). "" with ErrorMessage on failure.</summary>
        Public Function NewDocumentNumber(strLabel As String) As String
            ErrorMessage = ""
            Try
                Dim strCS As String = DatabaseLogon.ConnectString
                If Execute(strCS, "UPDATE DSDBA.SEQUENCES SET NEXT_VALUE = NEXT_VALUE + 1 WHERE SEQUENCE_NAME = @NAME", "@NAME", strLabel) = 0 Then
                    Execute(strCS, "INSERT INTO DSDBA.SEQUENCES (SEQUENCE_NAME, NEXT_VALUE) VALUES (@NAME, 2)", "@NAME", strLabel)
                End If
                Return strLabel & CStr(CInt(GetValue(strCS, "SELECT NEXT_VALUE - 1 FROM DSDBA.SEQUENCES WHERE SEQUENCE_NAME = @NAME", "@NAME", strLabel)))
            Catch ex As Exception
                ErrorMessage = ex.Message
                Return ""
            End Try
        End Function

        ''' <summary>Writes the header (insert, or update when DocumentNumber exists), then deletes the document's
        ''' lines and inserts DocumentItems (LineNo 0 becomes its 1-based position; a repeated ItemID and
        ''' ReplicaItemSeq gets the next free ReplicaItemSeq). A blank DocumentNumber is
        ''' first set from NewDocumentNumber(Prototype). False with ErrorMessage on failure.</summary>
        Public Function Save() As Boolean
            ErrorMessage = ""
            If DocumentNumber = "" Then
                DocumentNumber = NewDocumentNumber(Prototype)
                If DocumentNumber = "" Then Return False
            End If
            Try
                Using cn = OpenConnection()
                    Dim cmd As New SqlCommand("SELECT COUNT(*) FROM DSDBA.DOCUMENTS WHERE DOCUMENT_NO = @DOCUMENT_NO", cn)
                    cmd.Parameters.AddWithValue("@DOCUMENT_NO", DocumentNumber)
                    If CInt(cmd.ExecuteScalar()) > 0 Then
                        cmd.CommandText = "UPDATE DSDBA.DOCUMENTS SET COMPANY = @COMPANY, DOCUMENT_TYPE = @DOCUMENT_TYPE, STATUS = @STATUS," &
                            " PROTOTYPE_NO = @PROTOTYPE_NO, DOCUMENT_DATE = @DOCUMENT_DATE, LEDGER = @LEDGER, ACCOUNT = @ACCOUNT," &
                            " ACCOUNT_TITLE = @ACCOUNT_TITLE, DEPARTMENT = @DEPARTMENT, EXT_COMMENTS = @EXT_COMMENTS," &
                            " DEL_ADDRESS_ID = @DEL_ADDRESS_ID, INV_ADDRESS_ID = @INV_ADDRESS_ID, DELIVERY_DATE = @DELIVERY_DATE," &
                            " DOCUMENT_REFERENCE = @DOCUMENT_REFERENCE, REFERENCE_1 = @REFERENCE_1, REFERENCE_2 = @REFERENCE_2," &
                            " REFERENCE_3 = @REFERENCE_3, REFERENCE_4 = @REFERENCE_4, REFERENCE_5 = @REFERENCE_5, REFERENCE_6 = @REFERENCE_6," &
                            " HOME_NET_VALUE = @HOME_NET_VALUE, OBJECTS = @OBJECTS, ADDR_NAME = @ADDR_NAME, ADDR_LINE1 = @ADDR_LINE1," &
                            " ADDR_LINE2 = @ADDR_LINE2, ADDR_LINE3 = @ADDR_LINE3, ADDR_POST_TOWN = @ADDR_POST_TOWN, ADDR_COUNTY = @ADDR_COUNTY," &
                            " ADDR_POSTCODE = @ADDR_POSTCODE, ADDR_COUNTRY = @ADDR_COUNTRY WHERE DOCUMENT_NO = @DOCUMENT_NO"
                    Else
                        cmd.CommandText = "INSERT INTO DSDBA.DOCUMENTS (DOCUMENT_NO, COMPANY, DOCUMENT_TYPE, STATUS, PROTOTYPE_NO, DOCUMENT_DATE," &
                            " LEDGER, ACCOUNT, ACCOUNT_TITLE, DEPARTMENT, EXT_COMMENTS, DEL_ADDRESS_ID, INV_ADDRESS_ID, DELIVERY_DATE," &
                            " DOCUMENT_REFERENCE, REFERENCE_1, REFERENCE_2, REFERENCE_3, REFERENCE_4, REFERENCE_5, REFERENCE_6," &
                            " HOME_NET_VALUE, OBJECTS, ADDR_NAME, ADDR_LINE1, ADDR_LINE2, ADDR_LINE3, ADDR_POST_TOWN, ADDR_COUNTY," &
                            " ADDR_POSTCODE, ADDR_COUNTRY) VALUES (@DOCUMENT_NO, @COMPANY, @DOCUMENT_TYPE, @STATUS, @PROTOTYPE_NO," &
                            " @DOCUMENT_DATE, @LEDGER, @ACCOUNT, @ACCOUNT_TITLE, @DEPARTMENT, @EXT_COMMENTS, @DEL_ADDRESS_ID," &
                            " @INV_ADDRESS_ID, @DELIVERY_DATE, @DOCUMENT_REFERENCE, @REFERENCE_1, @REFERENCE_2, @REFERENCE_3," &
                            " @REFERENCE_4, @REFERENCE_5, @REFERENCE_6, @HOME_NET_VALUE, @OBJECTS, @ADDR_NAME, @ADDR_LINE1," &
                            " @ADDR_LINE2, @ADDR_LINE3, @ADDR_POST_TOWN, @ADDR_COUNTY, @ADDR_POSTCODE, @ADDR_COUNTRY)"
                    End If
                    Dim cA As clsAddress = If(DocAddress, New clsAddress)
                    With cmd.Parameters
                        .AddWithValue("@COMPANY", Company)
                        .AddWithValue("@DOCUMENT_TYPE", If(DocumentType = "", "RQ", DocumentType))
                        .AddWithValue("@STATUS", If(Status = "", "UA", Status))
                        .Add("@PROTOTYPE_NO", SqlDbType.Int).Value = If(Prototype = 0, DBNull.Value, CObj(Prototype))
                        .Add("@DOCUMENT_DATE", SqlDbType.DateTime).Value = If(DocumentDate = Date.MinValue, Date.Today, DocumentDate)
                        .AddWithValue("@LEDGER", DbStr(Ledger))
                        .AddWithValue("@ACCOUNT", DbStr(Account))
                        .AddWithValue("@ACCOUNT_TITLE", DbStr(AccountTitle))
                        .AddWithValue("@DEPARTMENT", DbStr(Department))
                        .AddWithValue("@EXT_COMMENTS", DbStr(ExtComments))
                        .AddWithValue("@DEL_ADDRESS_ID", DbStr(DelAddressID))
                        .AddWithValue("@INV_ADDRESS_ID", DbStr(InvAddressID))
                        .Add("@DELIVERY_DATE", SqlDbType.DateTime).Value = DbDate(DeliveryDate)
                        .AddWithValue("@DOCUMENT_REFERENCE", DbStr(DocumentReference))
                        .AddWithValue("@REFERENCE_1", DbStr(Reference1))
                        .AddWithValue("@REFERENCE_2", DbStr(Reference2))
                        .AddWithValue("@REFERENCE_3", DbStr(Reference3))
                        .AddWithValue("@REFERENCE_4", DbStr(Reference4))
                        .AddWithValue("@REFERENCE_5", DbStr(Reference5))
                        .AddWithValue("@REFERENCE_6", DbStr(Reference6))
                        .Add("@HOME_NET_VALUE", SqlDbType.Decimal).Value = HomeNetValue
                        .AddWithValue("@OBJECTS", DbStr(Objects))
                        .AddWithValue("@ADDR_NAME", DbStr(cA.AddressName))
                        .AddWithValue("@ADDR_LINE1", DbStr(cA.Address1))
                        .AddWithValue("@ADDR_LINE2", DbStr(cA.Address2))
                        .AddWithValue("@ADDR_LINE3", DbStr(cA.Address3))
                        .AddWithValue("@ADDR_POST_TOWN", DbStr(cA.PostTown))
                        .AddWithValue("@ADDR_COUNTY", DbStr(cA.County))
                        .AddWithValue("@ADDR_POSTCODE", DbStr(cA.Postcode))
                        .AddWithValue("@ADDR_COUNTRY", DbStr(cA.Country))
                    End With
                    cmd.ExecuteNonQuery()

                    ' The lines are replaced as a whole.
                    Dim cmdDel As New SqlCommand("DELETE FROM DSDBA.DOCUMENT_ITEMS WHERE DOCUMENT_NO = @DOCUMENT_NO", cn)
                    cmdDel.Parameters.AddWithValue("@DOCUMENT_NO", DocumentNumber)
                    cmdDel.ExecuteNonQuery()
                End Using

                Dim hsKeys As New HashSet(Of String)
                For i As Integer = 0 To mlstItems.Count - 1
                    Dim cItem As clsDocItem = mlstItems(i)
                    ' A repeat of an item on the document gets the next free ReplicaItemSeq.
                    While Not hsKeys.Add(cItem.ItemID & vbTab & cItem.ReplicaItemSeq)
                        cItem.ReplicaItemSeq += 1
                    End While
                    cItem.ConnectString = DatabaseLogon.ConnectString
                    cItem.Company = Company
                    cItem.DocumentNumber = DocumentNumber
                    If cItem.LineNo = 0 Then cItem.LineNo = i + 1
                    If Not cItem.Save() Then
                        ErrorMessage = "Line " & cItem.LineNo & " (" & cItem.ItemID & "): " & cItem.ErrorMessage
                        Return False
                    End If
                Next
                Return True
            Catch ex As Exception
                ErrorMessage = ex.Message
                Return False
            End Try
        End Function
#End Region

    End Class

    ''' <summary>Conversions between database values and the document classes' properties.</summary>
    Friend Module modDocValues

        Friend Function NzDbl(objValue As Object) As Double
            If objValue Is Nothing OrElse IsDBNull(objValue) Then Return 0
            Return CDbl(objValue)
        End Function

        Friend Function NzDate(objValue As Object) As Date
            If objValue Is Nothing OrElse IsDBNull(objValue) Then Return Date.MinValue
            Return CDate(objValue)
        End Function

        ''' <summary>Blank text is stored as NULL.</summary>
        Friend Function DbStr(strValue As String) As Object
            If String.IsNullOrEmpty(strValue) Then Return DBNull.Value
            Return strValue
        End Function

        ''' <summary>Date.MinValue (never set) is stored as NULL.</summary>
        Friend Function DbDate(dtValue As Date) As Object
            If dtValue = Date.MinValue Then Return DBNull.Value
            Return dtValue
        End Function

    End Module

End Namespace
