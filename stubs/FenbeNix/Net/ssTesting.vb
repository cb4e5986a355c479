' Stand-in for the maker's framework (FenbeNix.Net): test-mode switches.
Namespace FenbeNix.Net

    ''' <summary>Both switches are off unless the environment turns them on (FENBENIX_TEST_MODE /
    ''' FENBENIX_PSEUDO_TEST_MODE set to 1, Y or True). They only skip the session bookkeeping in modMain;
    ''' the logon itself is still checked by the database.</summary>
    Public Module ssTesting

        Private Function IsOn(strVariable As String) As Boolean
            Dim strValue As String = Environment.GetEnvironmentVariable(strVariable)
            Return strValue IsNot Nothing AndAlso {"1", "Y", "TRUE", "YES"}.Contains(strValue.Trim.ToUpperInvariant)
        End Function

        Public ReadOnly Property AllowTestMode As Boolean
            Get
                Return IsOn("FENBENIX_TEST_MODE")
            End Get
        End Property

        Public ReadOnly Property AllowPseudoTestMode As Boolean
            Get
                Return IsOn("FENBENIX_PSEUDO_TEST_MODE")
            End Get
        End Property

    End Module

End Namespace
