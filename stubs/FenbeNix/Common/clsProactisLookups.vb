' Stand-in for the maker's framework (FenbeNix.Common): Proactis lookups (clsProactisLookups) — sequences, buyers, periods.
Namespace FenbeNix.Common

    Public Module clsProactisLookups

        ''' <summary>Next value of a DSDBA.SEQUENCES sequence; 1 when it has no row yet.</summary>
        Public Function GetProactisSequence(dl As clsDatabaseLogon, strSequence As String) As Integer
            Dim objValue As Object = GetValue(dl.ConnectString, "SELECT NEXT_VALUE FROM DSDBA.SEQUENCES WHERE SEQUENCE_NAME = @Name", "@Name", If(strSequence, ""))
            Return If(objValue Is Nothing OrElse IsDBNull(objValue), 1, CInt(objValue))
        End Function

        ''' <summary>Advances the sequence past the value GetProactisSequence gave (a missing row is inserted at 2).</summary>
        Public Function UpdateProactisSequence(dl As clsDatabaseLogon, strSequence As String) As Boolean
            Try
                If Execute(dl.ConnectString, "UPDATE DSDBA.SEQUENCES SET NEXT_VALUE = NEXT_VALUE + 1 WHERE SEQUENCE_NAME = @Name", "@Name", If(strSequence, "")) = 0 Then
                    Execute(dl.ConnectString, "INSERT INTO DSDBA.SEQUENCES (SEQUENCE_NAME, NEXT_VALUE) VALUES (@Name, 2)", "@Name", If(strSequence, ""))
                End If
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>True when the user is in DSDBA.BUYERS.</summary>
        Public Function AmIaBuyer(dl As clsDatabaseLogon, strUser As String) As Boolean
            Return CInt(GetValue(dl.ConnectString, "SELECT COUNT(*) FROM DSDBA.BUYERS WHERE UPPER(USERID) = UPPER(@UserId)", "@UserId", If(strUser, ""))) > 0
        End Function

        ''' <summary>End of the company's last period (DSDBA.PERIODS); Nothing when there is none.</summary>
        Public Function GetLastPeriodEnd(dl As clsDatabaseLogon) As Date
            Dim objValue As Object = GetValue(dl.ConnectString, "SELECT MAX(PERIOD_END) FROM DSDBA.PERIODS WHERE COMPANY = @Company", "@Company", If(dl.CompanyCode, ""))
            Return If(objValue Is Nothing OrElse IsDBNull(objValue), Nothing, CDate(objValue))
        End Function

    End Module

End Namespace
