' Stand-in for the maker's framework (FenbeNix.Common): Dream (finance) look-ups (SQSDBA.M_NOMINAL).
Namespace FenbeNix.Common

    ''' <summary>Single-value look-ups in the Dream ledger tables.</summary>
    Public NotInheritable Class clsDreamLookups

        Private Sub New()
        End Sub

        ''' <summary>The ledger (blnSecondLedger: the L3 ledger) of the first nominal matching strNominal
        ''' (a code, or a LIKE mask with %) in the logon's company; "" when none or not set.</summary>
        Public Shared Function GetLedgerFromNominal(dl As clsDatabaseLogon, strNominal As String, str3 As String, str4 As String, blnSecondLedger As Boolean) As String
            Using cn As New SqlConnection(dl.ConnectString)
                cn.Open()
                Dim cmd As New SqlCommand("SELECT " & If(blnSecondLedger, "L3LEDGER", "LEDGER") & " FROM SQSDBA.M_NOMINAL" &
                    " WHERE COMPANYCODE = @COMPANYCODE AND NOMINAL LIKE @NOMINAL ORDER BY NOMINAL", cn)
                cmd.Parameters.AddWithValue("@COMPANYCODE", dl.CompanyCode)
                cmd.Parameters.AddWithValue("@NOMINAL", If(strNominal, ""))
                Return Text(cmd.ExecuteScalar())
            End Using
        End Function

    End Class

End Namespace
