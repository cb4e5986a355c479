' Stand-in for the maker's framework (FenbeNix.Common): item look-ups (DSDBA.ITEMS, DSDBA.MODULE_ITEMS, DSDBA.UNITS_OF_MEASURE).
Namespace FenbeNix.Common

    ''' <summary>Single-value item look-ups for the logon's company.</summary>
    Public NotInheritable Class clsTaltavelLookups

        Private Sub New()
        End Sub

        Private Shared Function Scalar(dl As clsDatabaseLogon, strSQL As String, ParamArray aobjParams() As Object) As Object
            Using cn As New SqlConnection(dl.ConnectString)
                cn.Open()
                Dim cmd As New SqlCommand(strSQL, cn)
                For i As Integer = 0 To aobjParams.Length - 2 Step 2
                    cmd.Parameters.AddWithValue(CStr(aobjParams(i)), aobjParams(i + 1))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Function

        ''' <summary>The ITEM_ID of the active item whose ITEM_ID or ITEM_REF (or, with blnDescription, module
        ''' description) is strItem and which has a strModule record ("" = any module); "" when there is none.</summary>
        Public Shared Function CheckValidItem(dl As clsDatabaseLogon, strItem As String, strModule As String, bln4 As Boolean, bln5 As Boolean,
                                              Optional str6 As String = "", Optional bln7 As Boolean = False, Optional blnDescription As Boolean = False) As String
            If String.IsNullOrEmpty(strItem) Then Return ""
            Dim strSQL As String = "SELECT I.ITEM_ID FROM DSDBA.ITEMS I INNER JOIN DSDBA.MODULE_ITEMS MI ON MI.COMPANY = I.COMPANY AND MI.ITEM_ID = I.ITEM_ID" &
                " WHERE I.COMPANY = @COMPANY AND I.STATUS = 'A' AND (MI.MODULE = @MODULE OR @MODULE = '')" &
                " AND (I.ITEM_ID = @ITEM" & If(blnDescription, " OR MI.DESCRIPTION = @ITEM", "") & ")" &
                " ORDER BY I.ITEM_ID"
            ' An exact ITEM_ID wins over a matching reference.
            Dim objId As Object = Scalar(dl, strSQL, "@COMPANY", dl.CompanyCode, "@MODULE", If(strModule, ""), "@ITEM", strItem)
            If objId Is Nothing Then
                objId = Scalar(dl, strSQL.Replace("I.ITEM_ID = @ITEM", "I.ITEM_REF = @ITEM"), "@COMPANY", dl.CompanyCode, "@MODULE", If(strModule, ""), "@ITEM", strItem)
            End If
            Return Text(objId)
        End Function

        ''' <summary>MODULE_ITEMS.STANDARD_PRICE of the item in strModule; 0 when not set.</summary>
        Public Shared Function GetStandardItemPrice(dl As clsDatabaseLogon, strItemId As String, strModule As String) As Double
            Return NzDbl(Scalar(dl, "SELECT STANDARD_PRICE FROM DSDBA.MODULE_ITEMS WHERE COMPANY = @COMPANY AND ITEM_ID = @ITEM_ID AND MODULE = @MODULE",
                                "@COMPANY", dl.CompanyCode, "@ITEM_ID", If(strItemId, ""), "@MODULE", If(strModule, "")))
        End Function

        ''' <summary>The item's unit for strModule ("PU" PURCH_UOM, "SA" SALES_UOM, "ST" SKU_UNITS):
        ''' (0) UOM_CODE, (1) SYMBOL, (2) DESCRIPTION, (3) CONV_FACTOR; all "" when unknown.</summary>
        Public Shared Function GetItemUoMInfo(dl As clsDatabaseLogon, strItemId As String, strModule As String) As String()
            Dim astrInfo() As String = {"", "", "", ""}
            Dim strColumn As String = "PURCH_UOM"
            If strModule = "SA" Then strColumn = "SALES_UOM"
            If strModule = "ST" Then strColumn = "SKU_UNITS"
            Using cn As New SqlConnection(dl.ConnectString)
                cn.Open()
                Dim cmd As New SqlCommand("SELECT U.UOM_CODE, U.SYMBOL, U.DESCRIPTION, U.CONV_FACTOR FROM DSDBA.ITEMS I" &
                    " INNER JOIN DSDBA.UNITS_OF_MEASURE U ON U.UOM_CODE = I." & strColumn &
                    " WHERE I.COMPANY = @COMPANY AND I.ITEM_ID = @ITEM_ID", cn)
                cmd.Parameters.AddWithValue("@COMPANY", dl.CompanyCode)
                cmd.Parameters.AddWithValue("@ITEM_ID", If(strItemId, ""))
                Using rdr = cmd.ExecuteReader()
                    If rdr.Read() Then
                        For i As Integer = 0 To 3
                            astrInfo(i) = Text(rdr(i))
                        Next
                    End If
                End Using
            End Using
            Return astrInfo
        End Function

        ''' <summary>ITEMS.AVERAGE_PRICE; 0 when not set.</summary>
        Public Shared Function GetItemAveragePrice(dl As clsDatabaseLogon, strItemId As String) As Double
            Return NzDbl(Scalar(dl, "SELECT AVERAGE_PRICE FROM DSDBA.ITEMS WHERE COMPANY = @COMPANY AND ITEM_ID = @ITEM_ID",
                                "@COMPANY", dl.CompanyCode, "@ITEM_ID", If(strItemId, "")))
        End Function

    End Class

End Namespace
