' Stand-in for the maker's framework (FenbeNix.Common): how PopulateLedgerCombo fills (sseLedgerComboFillMethod).
Namespace FenbeNix.Common

    Public Enum sseLedgerComboFillMethod
        ssLedgerFillChooseLedger
        sseRequisitionLedgers
    End Enum

End Namespace
