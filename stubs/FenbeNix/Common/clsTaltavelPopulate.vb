' Stand-in for the maker's framework (FenbeNix.Common): Taltavel combo fillers (clsTaltavelPopulate) — prototypes, items, ledgers, departments, item groups, item status.
Namespace FenbeNix.Common

    ''' <summary>Each filler binds the combo (ValueMember CODE, DisplayMember DESCRIPTION) with a "&lt;Select ...&gt;"
    ''' row first and returns the number of real rows. Prototype combos hold CODE, DESCRIPTION (CODE = column 0,
    ''' the prototype number); the others SEQ, CODE, DESCRIPTION (CODE = column 1).</summary>
    Public Module clsTaltavelPopulate

        ''' <summary>The prototypes of the module and document type, "T" templates or "P" prototypes, priced
        ''' (PRICED 'Y') or not as blnPricedOnly says, that the user's group may use (DSDBA.USER_PROTOTYPES).</summary>
        Public Function PopulateUserPrototypesCombo(dl As clsDatabaseLogon, cbo As ComboBox, strModule As String, strDocType As String, strTorP As String,
                                                    bln6 As Boolean, obj7 As Object, str8 As String, str9 As String, str10 As String, bln11 As Boolean,
                                                    bln12 As Boolean, blnPricedOnly As Boolean, bln14 As Boolean) As Integer
            Return FillCombo(cbo, "<Select Template>", 0, dl.ConnectString,
                             "SELECT P.PROTOTYPE_NO AS CODE, P.DESCRIPTION FROM DSDBA.PROTOTYPES P" &
                             " INNER JOIN DSDBA.USER_PROTOTYPES UP ON UP.PROTOTYPE_NO = P.PROTOTYPE_NO" &
                             " WHERE UP.USERGROUP = @UserGroup AND P.MODULE = @Module AND P.DOCUMENT_TYPE = @DocType" &
                             " AND P.TEMPLATE_PROTOTYPE = @TorP AND P.PRICED " & If(blnPricedOnly, "=", "<>") & " 'Y'" &
                             " ORDER BY P.DESCRIPTION",
                             "@UserGroup", If(dl.UserGroup, ""), "@Module", If(strModule, ""), "@DocType", If(strDocType, ""), "@TorP", If(strTorP, ""))
        End Function

        ''' <summary>The company's active items of the module; CODE is ITEM_ID.</summary>
        Public Function PopulateItemCombo(dl As clsDatabaseLogon, cbo As ComboBox, strModule As String, bln4 As Boolean, str5 As String, bln6 As Boolean, bln7 As Boolean) As Integer
            Return FillCombo(cbo, "<Select Item>", "", dl.ConnectString,
                             "SELECT 2 AS SEQ, I.ITEM_ID AS CODE, MI.DESCRIPTION FROM DSDBA.ITEMS I" &
                             " INNER JOIN DSDBA.MODULE_ITEMS MI ON MI.COMPANY = I.COMPANY AND MI.ITEM_ID = I.ITEM_ID" &
                             " WHERE I.COMPANY = @Company AND MI.MODULE = @Module AND I.STATUS = 'A' ORDER BY MI.DESCRIPTION",
                             "@Company", If(dl.CompanyCode, ""), "@Module", If(strModule, ""))
        End Function

        ''' <summary>Ledgers of the type (e.g. "P" purchase): DSDBA.LEDGERS of the company, or SQSDBA.M_LEDGER
        ''' (input allowed) when there is a Dream system.</summary>
        Public Function PopulateLedgerCombo(dl As clsDatabaseLogon, cbo As ComboBox, eFill As sseLedgerComboFillMethod, bln4 As Boolean, bln5 As Boolean,
                                            strLedgerType As String, str7 As String, bln8 As Boolean, obj9 As Object, obj10 As Object, bln11 As Boolean,
                                            str12 As String, bln13 As Boolean) As Integer
            If dl.DreamVersion > 0 Then
                Return FillCombo(cbo, "<Select Ledger>", "", dl.ConnectString,
                                 "SELECT 2 AS SEQ, LEDGER AS CODE, TITLE AS DESCRIPTION FROM SQSDBA.M_LEDGER" &
                                 " WHERE ISNULL(INPUTALLOWED, 'N') = 'Y' AND (COMPANYCODE = @Company OR COMPANYCODE IS NULL) ORDER BY LEDGER",
                                 "@Company", If(dl.CompanyCode, ""))
            End If
            Return FillCombo(cbo, "<Select Ledger>", "", dl.ConnectString,
                             "SELECT 2 AS SEQ, LEDGER AS CODE, TITLE AS DESCRIPTION FROM DSDBA.LEDGERS" &
                             " WHERE COMPANY = @Company AND LEDGER_TYPE = @Type ORDER BY LEDGER",
                             "@Company", If(dl.CompanyCode, ""), "@Type", If(strLedgerType, ""))
        End Function

        ''' <summary>The company's departments; with blnLongDepartment the text is "CODE: Description".</summary>
        Public Function PopulateDepartmentCombo(dl As clsDatabaseLogon, cbo As ComboBox, bln3 As Boolean, blnLongDepartment As Boolean, bln5 As Boolean, bln6 As Boolean,
                                                obj7 As Object, str8 As String, bln9 As Boolean) As Integer
            Dim intCount As Integer = FillCombo(cbo, "<Select Department>", "", dl.ConnectString,
                                                "SELECT 2 AS SEQ, DEPARTMENT AS CODE, DESCRIPTION FROM DSDBA.DEPARTMENTS WHERE COMPANY = @Company ORDER BY DEPARTMENT",
                                                "@Company", If(dl.CompanyCode, ""))
            If blnLongDepartment Then
                For Each dr As DataRow In CType(cbo.DataSource, DataTable).Rows
                    If CInt(dr("SEQ")) = 2 Then dr("DESCRIPTION") = CStr(dr("CODE")) & ": " & CStr(dr("DESCRIPTION"))
                Next
            End If
            Return intCount
        End Function

        ''' <summary>The company's item groups of the module under the parent group (intParent &lt; 0: top level);
        ''' CODE is the integer GROUP_ID.</summary>
        Public Function PopulateItemGroupsCombo(dl As clsDatabaseLogon, cbo As ComboBox, strModule As String, bln4 As Boolean, bln5 As Boolean, str6 As String,
                                                intParent As Integer, bln8 As Boolean, bln9 As Boolean, bln10 As Boolean) As Integer
            Return FillCombo(cbo, "<Select Item Group>", 0, dl.ConnectString,
                             "SELECT 2 AS SEQ, GROUP_ID AS CODE, DESCRIPTION FROM DSDBA.ITEM_GROUPS WHERE COMPANY = @Company AND MODULE = @Module AND " &
                             If(intParent < 0, "PARENT_GROUP_ID IS NULL", "PARENT_GROUP_ID = @Parent") & " ORDER BY DESCRIPTION",
                             "@Company", If(dl.CompanyCode, ""), "@Module", If(strModule, ""), "@Parent", intParent)
        End Function

        ''' <summary>The supplier-item statuses the item search understands (PREFERRED, APPROVED, LISTED, BLOCKED).</summary>
        Public Sub PopulateApprovedStatusComboWithCodes(cbo As ComboBox, bln As Boolean)
            Dim dt As New DataTable("Lookup")
            dt.Columns.Add("SEQ", GetType(Integer))
            dt.Columns.Add("CODE", GetType(String))
            dt.Columns.Add("DESCRIPTION", GetType(String))
            dt.Rows.Add(1, "", "<Select Status>")
            For Each strStatus In {"PREFERRED", "APPROVED", "LISTED", "BLOCKED"}
                dt.Rows.Add(2, strStatus, strStatus)
            Next
            cbo.DataSource = Nothing
            cbo.DisplayMember = "DESCRIPTION"
            cbo.ValueMember = "CODE"
            cbo.DataSource = dt
        End Sub

    End Module

End Namespace
