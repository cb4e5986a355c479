' Stand-in for the maker's framework (FenbeNix.Common): the wizard settings row (clsPRWSettings) over DSDBA.PRW_SETTINGS.
Namespace FenbeNix.Common

    ''' <summary>One DSDBA.PRW_SETTINGS row per company (DatabaseLogon.CompanyCode). Flags are "Y" or ""
    ''' (UseBudget "Y"/"N").</summary>
    Public Class clsPRWSettings

#Region "Properties"

        Public Property DatabaseLogon As clsDatabaseLogon
        Public Property ErrorMessage As String = ""

        Public Property TemplateNoP As Integer
        Public Property TemplateNoU As Integer
        Public Property TemplateNoP2 As Integer
        Public Property ItemIncludes As String = "B"
        Public Property DefaultItem As String = ""
        Public Property UseTransfers As String = ""
        Public Property UseTasks As String = ""
        Public Property DefLeadTime As Short
        Public Property RefForRequisitioner As String = ""
        Public Property RefForDelyClass As String = ""
        Public Property RefForUserRef As String = ""
        Public Property PurchEmail As String = ""
        Public Property CatalogueNoMandatory As String = ""
        Public Property UseItemOptions As String = ""
        Public Property AllowAdvancedSearch As String = ""
        Public Property AllowPriceUom As String = ""
        Public Property PreventUomEvents As String = ""
        Public Property Ledger As String = ""
        Public Property DefaultAccount As String = ""
        Public Property FdLimit As Decimal
        Public Property DeptFilter As String = ""
        Public Property UseBudget As String = "N"
        Public Property BudgetTrantype As String = ""
        Public Property FinanceTrantype As String = ""

#End Region

#Region "Database"

        Private Const mcstrColumns As String = "TEMPLATE_NO_P, TEMPLATE_NO_U, TEMPLATE_NO_P2, ITEM_INCLUDES, DEFAULT_ITEM, USE_TRANSFERS," &
            " USE_TASKS, DEF_LEAD_TIME, REF_FOR_REQUISITIONER, REF_FOR_DELY_CLASS, REF_FOR_USER_REF, PURCH_EMAIL," &
            " CATALOGUE_NO_MANDATORY, USE_ITEM_OPTIONS, ALLOW_ADVANCED_SEARCH, ALLOW_PRICE_UOM, PREVENT_UOM_EVENTS, LEDGER," &
            " DEFAULT_ACCOUNT, FD_LIMIT, DEPT_FILTER, USE_BUDGET, BUDGET_TRANTYPE, FINANCE_TRANTYPE"

        ''' <summary>Loads the company's row; with no row the properties keep their defaults. True unless an error.</summary>
        Public Function Retrieve() As Boolean
            ErrorMessage = ""
            Try
                Dim dr As DataRow = GetRow(DatabaseLogon.ConnectString, "SELECT " & mcstrColumns & " FROM DSDBA.PRW_SETTINGS WHERE COMPANY = @Company",
                                           "@Company", If(DatabaseLogon.CompanyCode, ""))
                If dr Is Nothing Then Return True
                TemplateNoP = CInt(dr("TEMPLATE_NO_P"))
                TemplateNoU = CInt(dr("TEMPLATE_NO_U"))
                TemplateNoP2 = CInt(dr("TEMPLATE_NO_P2"))
                ItemIncludes = Text(dr("ITEM_INCLUDES"))
                DefaultItem = Text(dr("DEFAULT_ITEM"))
                UseTransfers = Text(dr("USE_TRANSFERS"))
                UseTasks = Text(dr("USE_TASKS"))
                DefLeadTime = CShort(dr("DEF_LEAD_TIME"))
                RefForRequisitioner = Text(dr("REF_FOR_REQUISITIONER"))
                RefForDelyClass = Text(dr("REF_FOR_DELY_CLASS"))
                RefForUserRef = Text(dr("REF_FOR_USER_REF"))
                PurchEmail = Text(dr("PURCH_EMAIL"))
                CatalogueNoMandatory = Text(dr("CATALOGUE_NO_MANDATORY"))
                UseItemOptions = Text(dr("USE_ITEM_OPTIONS"))
                AllowAdvancedSearch = Text(dr("ALLOW_ADVANCED_SEARCH"))
                AllowPriceUom = Text(dr("ALLOW_PRICE_UOM"))
                PreventUomEvents = Text(dr("PREVENT_UOM_EVENTS"))
                Ledger = Text(dr("LEDGER"))
                DefaultAccount = Text(dr("DEFAULT_ACCOUNT"))
                FdLimit = CDec(dr("FD_LIMIT"))
                DeptFilter = Text(dr("DEPT_FILTER"))
                UseBudget = Text(dr("USE_BUDGET"))
                BudgetTrantype = Text(dr("BUDGET_TRANTYPE"))
                FinanceTrantype = Text(dr("FINANCE_TRANTYPE"))
                Return True
            Catch ex As Exception
                ErrorMessage = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>Updates the company's row, inserting it when there is none.</summary>
        Public Function Save() As Boolean
            ErrorMessage = ""
            Dim arrParams() As Object = {
                "@Company", If(DatabaseLogon.CompanyCode, ""),
                "@P", TemplateNoP, "@U", TemplateNoU, "@P2", TemplateNoP2, "@ItemIncludes", If(ItemIncludes, ""),
                "@DefaultItem", If(DefaultItem, ""), "@UseTransfers", If(UseTransfers, ""), "@UseTasks", If(UseTasks, ""),
                "@DefLeadTime", DefLeadTime, "@RefReq", If(RefForRequisitioner, ""), "@RefDely", If(RefForDelyClass, ""),
                "@RefUser", If(RefForUserRef, ""), "@PurchEmail", If(PurchEmail, ""), "@CatNo", If(CatalogueNoMandatory, ""),
                "@ItemOptions", If(UseItemOptions, ""), "@AdvSearch", If(AllowAdvancedSearch, ""), "@PriceUom", If(AllowPriceUom, ""),
                "@UomEvents", If(PreventUomEvents, ""), "@Ledger", If(Ledger, ""), "@DefaultAccount", If(DefaultAccount, ""),
                "@FdLimit", FdLimit, "@DeptFilter", If(DeptFilter, ""), "@UseBudget", If(UseBudget, "N"),
                "@BudgetTrantype", If(BudgetTrantype, ""), "@FinanceTrantype", If(FinanceTrantype, "")}
            Const cstrValues As String = "@P, @U, @P2, @ItemIncludes, @DefaultItem, @UseTransfers, @UseTasks, @DefLeadTime, @RefReq," &
                " @RefDely, @RefUser, @PurchEmail, @CatNo, @ItemOptions, @AdvSearch, @PriceUom, @UomEvents, @Ledger, @DefaultAccount," &
                " @FdLimit, @DeptFilter, @UseBudget, @BudgetTrantype, @FinanceTrantype"
            Try
                Dim strSet As String = String.Join(", ", mcstrColumns.Split(","c).Zip(cstrValues.Split(","c), Function(c, v) c.Trim() & " = " & v.Trim()))
                If Execute(DatabaseLogon.ConnectString, "UPDATE DSDBA.PRW_SETTINGS SET " & strSet & " WHERE COMPANY = @Company", arrParams) = 0 Then
                    Execute(DatabaseLogon.ConnectString, "INSERT INTO DSDBA.PRW_SETTINGS (COMPANY, " & mcstrColumns & ") VALUES (@Company, " & cstrValues & ")", arrParams)
                End If
                Return True
            Catch ex As Exception
                ErrorMessage = ex.Message
                Return False
            End Try
        End Function

#End Region

    End Class

End Namespace
