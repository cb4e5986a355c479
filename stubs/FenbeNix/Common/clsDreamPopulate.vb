' Stand-in for the maker's framework (FenbeNix.Common): Dream combo fillers (clsDreamPopulate) over SQSDBA.M_TRANTYPE.
Namespace FenbeNix.Common

    ''' <summary>Binds SEQ, CODE (TRANTYPE), DESCRIPTION with a "&lt;Select ...&gt;" row first; returns the real rows.</summary>
    Public Module clsDreamPopulate

        ''' <summary>Budget transaction types (BUDGET 'Y').</summary>
        Public Function PopulateBudgetCombo(dl As clsDatabaseLogon, cbo As ComboBox, bln As Boolean) As Integer
            Return PopulateTranTypeCombo(dl, cbo, "Y")
        End Function

        ''' <summary>Transaction types that are not budgets.</summary>
        Public Function PopulateNonBudgetTranTypeCombo(dl As clsDatabaseLogon, cbo As ComboBox, bln As Boolean) As Integer
            Return PopulateTranTypeCombo(dl, cbo, "N")
        End Function

        Private Function PopulateTranTypeCombo(dl As clsDatabaseLogon, cbo As ComboBox, strBudget As String) As Integer
            Return FillCombo(cbo, "<Select Transaction Type>", "", dl.ConnectString,
                             "SELECT 2 AS SEQ, TRANTYPE AS CODE, TITLE AS DESCRIPTION FROM SQSDBA.M_TRANTYPE WHERE BUDGET = @Budget ORDER BY TRANTYPE",
                             "@Budget", strBudget)
        End Function

    End Module

End Namespace
