' Stand-in for the maker's framework (FenbeNix.Common): an address (a document's address, or a supplier account's from DSDBA.ACCOUNTS / SQSDBA.M_ACCOUNT).
Namespace FenbeNix.Common

    ''' <summary>An address record; PopulateFromAccount fills it from the supplier account.</summary>
    Public Class clsAddress

#Region "Properties"
        Public Property DatabaseLogon As clsDatabaseLogon
        Public Property ErrorMessage As String = ""
        Public Property Description As String = ""
        Public Property AddressName As String = ""
        Public Property Address1 As String = ""
        Public Property Address2 As String = ""
        Public Property Address3 As String = ""
        Public Property PostTown As String = ""
        Public Property County As String = ""
        Public Property Postcode As String = ""
        Public Property Country As String = ""
#End Region

#Region "Database"
        ''' <summary>Reads the account's title (Description and AddressName) and address: from the Dream ledger
        ''' (SQSDBA.M_ACCOUNT) when blnDream, else from DSDBA.ACCOUNTS. False when the account is absent.</summary>
        Public Function PopulateFromAccount(strCompany As String, strLedger As String, strAccount As String, blnDream As Boolean, strParam As String) As Boolean
            ErrorMessage = ""
            Try
                Dim dr As DataRow = GetRow(DatabaseLogon.ConnectString, "SELECT TITLE, ADDRESS1, ADDRESS2, ADDRESS3, POST_TOWN, COUNTY, POSTCODE, COUNTRY FROM " &
                    If(blnDream, "SQSDBA.M_ACCOUNT", "DSDBA.ACCOUNTS") & " WHERE LEDGER = @LEDGER AND ACCOUNT = @ACCOUNT",
                    "@LEDGER", If(strLedger, ""), "@ACCOUNT", If(strAccount, ""))
                If dr Is Nothing Then
                    ErrorMessage = "Account " & strLedger & ":" & strAccount & " not found."
                    Return False
                End If
                Description = Text(dr(0))
                AddressName = Description
                Address1 = Text(dr(1))
                Address2 = Text(dr(2))
                Address3 = Text(dr(3))
                PostTown = Text(dr(4))
                County = Text(dr(5))
                Postcode = Text(dr(6))
                Country = Text(dr(7))
                Return True
            Catch ex As Exception
                ErrorMessage = ex.Message
                Return False
            End Try
        End Function
#End Region

    End Class

End Namespace
