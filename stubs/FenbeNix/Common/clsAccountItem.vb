' Stand-in for the maker's framework (FenbeNix.Common): a supplier's item record (DSDBA.ACCOUNT_ITEMS).
Namespace FenbeNix.Common

    ''' <summary>The ACCOUNT_ITEMS row of (Company, ItemId, Ledger, Account) in force today.</summary>
    Public Class clsAccountItem

#Region "Properties"
        Public Property ConnectString As String = ""
        Public Property Company As String = ""
        Public Property ItemId As String = ""
        Public Property Ledger As String = ""
        Public Property Account As String = ""
        Public Property ErrorMessage As String = ""

        Public ReadOnly Property Description As String = ""
        Public ReadOnly Property ItemPrice As Double
        Public ReadOnly Property EffectiveFrom As Date
#End Region

#Region "Database"
        ''' <summary>Reads the row with the latest EFFECTIVE_FROM not after now (rows with a blank LEDGER serve
        ''' every ledger). False with ErrorMessage when there is none.</summary>
        Public Function RetrieveCurrent() As Boolean
            ErrorMessage = ""
            Try
                Dim dr As DataRow = GetRow(ConnectString, "SELECT DESCRIPTION, PRICE, EFFECTIVE_FROM FROM DSDBA.ACCOUNT_ITEMS" &
                    " WHERE COMPANY = @COMPANY AND ITEM_ID = @ITEM_ID AND (LEDGER = @LEDGER OR LEDGER = '')" &
                    " AND ACCOUNT = @ACCOUNT AND EFFECTIVE_FROM <= @NOW ORDER BY EFFECTIVE_FROM DESC",
                    "@COMPANY", If(Company, ""), "@ITEM_ID", If(ItemId, ""), "@LEDGER", If(Ledger, ""), "@ACCOUNT", If(Account, ""), "@NOW", Date.Now)
                If dr Is Nothing Then
                    ErrorMessage = "No current record of item " & ItemId & " for account " & Account & "."
                    Return False
                End If
                _Description = Text(dr(0))
                _ItemPrice = NzDbl(dr(1))
                _EffectiveFrom = NzDate(dr(2))
                Return True
            Catch ex As Exception
                ErrorMessage = ex.Message
                Return False
            End Try
        End Function
#End Region

    End Class

End Namespace
