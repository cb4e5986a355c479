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
                Using cn As New SqlConnection(DatabaseLogon.ConnectString)
                    cn.Open()
                    Dim cmd As New SqlCommand("SELECT TITLE, ADDRESS1, ADDRESS2, ADDRESS3, POST_TOWN, COUNTY, POSTCODE, COUNTRY FROM " &
                        If(blnDream, "SQSDBA.M_ACCOUNT", "DSDBA.ACCOUNTS") & " WHERE LEDGER = @LEDGER AND ACCOUNT = @ACCOUNT", cn)
                    cmd.Parameters.AddWithValue("@LEDGER", If(strLedger, ""))
                    cmd.Parameters.AddWithValue("@ACCOUNT", If(strAccount, ""))
                    Using rdr = cmd.ExecuteReader()
                        If Not rdr.Read() Then
                            ErrorMessage = "Account " & strLedger & ":" & strAccount & " not found."
                            Return False
                        End If
                        Description = NzStr(rdr(0))
                        AddressName = Description
                        Address1 = NzStr(rdr(1))
                        Address2 = NzStr(rdr(2))
                        Address3 = NzStr(rdr(3))
                        PostTown = NzStr(rdr(4))
                        County = NzStr(rdr(5))
                        Postcode = NzStr(rdr(6))
                        Country = NzStr(rdr(7))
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
