' Stand-in for the maker's framework (FenbeNix.Common): Proactis combo fillers (clsProactisPopulate) — locations, user groups, addresses, tasks, orders.
Namespace FenbeNix.Common

    ''' <summary>Each filler binds the combo to SEQ, CODE, DESCRIPTION (ValueMember CODE) with a "&lt;Select ...&gt;"
    ''' row first, and returns the number of real rows.</summary>
    Public Module clsProactisPopulate

        Public Function PopulateLocationCombo(dl As clsDatabaseLogon, cbo As ComboBox, bln3 As Boolean, bln4 As Boolean, obj5 As Object, bln6 As Boolean, bln7 As Boolean) As Integer
            Return FillCombo(cbo, "<Select Location>", "XXXX", dl.ConnectString,
                             "SELECT 2 AS SEQ, LOCATION AS CODE, DESCRIPTION FROM DSDBA.LOCATIONS ORDER BY DESCRIPTION")
        End Function

        Public Function PopulateSubLocationsCombo(dl As clsDatabaseLogon, bln2 As Boolean, strLocation As String, bln4 As Boolean, cbo As ComboBox, obj6 As Object,
                                                  bln7 As Boolean, bln8 As Boolean, bln9 As Boolean, bln10 As Boolean, bln11 As Boolean) As Integer
            Return FillCombo(cbo, "<Select Sub-location>", "XXXX", dl.ConnectString,
                             "SELECT 2 AS SEQ, SUBLOCATION AS CODE, DESCRIPTION FROM DSDBA.SUBLOCATIONS WHERE LOCATION = @Location ORDER BY DESCRIPTION",
                             "@Location", If(strLocation, ""))
        End Function

        Public Function PopulateUserGroupCombo(dl As clsDatabaseLogon, cbo As ComboBox, bln3 As Boolean, bln4 As Boolean, bln5 As Boolean) As Integer
            Return FillCombo(cbo, "<Select User Group>", "", dl.ConnectString,
                             "SELECT 2 AS SEQ, USERGROUP AS CODE, DESCRIPTION FROM DSDBA.USERGROUPS ORDER BY USERGROUP")
        End Function

        Public Function PopulateProactisDeliveryAddressCombo(dl As clsDatabaseLogon, cbo As ComboBox, int3 As Integer, str4 As String, bln5 As Boolean, bln6 As Boolean, bln7 As Boolean,
                                                             bln8 As Boolean, bln9 As Boolean, str10 As String, str11 As String, int12 As Integer) As Integer
            Return PopulateAddressCombo(dl, cbo, "D", "<Select Delivery Address>")
        End Function

        Public Function PopulateProactisInvoiceAddressCombo(dl As clsDatabaseLogon, cbo As ComboBox, int3 As Integer, str4 As String, bln5 As Boolean, bln6 As Boolean, bln7 As Boolean,
                                                            bln8 As Boolean, bln9 As Boolean, str10 As String, str11 As String, int12 As Integer) As Integer
            Return PopulateAddressCombo(dl, cbo, "I", "<Select Invoice Address>")
        End Function

        Private Function PopulateAddressCombo(dl As clsDatabaseLogon, cbo As ComboBox, strType As String, strPlaceholder As String) As Integer
            Return FillCombo(cbo, strPlaceholder, "XXXX", dl.ConnectString,
                             "SELECT 2 AS SEQ, ADDRESS_ID AS CODE, ADDRESS_NAME AS DESCRIPTION FROM DSDBA.ADDRESSES" &
                             " WHERE COMPANY = @Company AND ADDRESS_TYPE = @Type ORDER BY ADDRESS_NAME",
                             "@Company", If(dl.CompanyCode, ""), "@Type", strType)
        End Function

        ''' <summary>The wizard's tasks (DSDBA.PRW_TASKS); CODE is the integer TASK_ID.</summary>
        Public Function PopulateTaskCombo(dl As clsDatabaseLogon, cbo As ComboBox) As Integer
            Return FillCombo(cbo, "<Select Task>", 0, dl.ConnectString,
                             "SELECT 2 AS SEQ, TASK_ID AS CODE, DESCRIPTION FROM DSDBA.PRW_TASKS ORDER BY DESCRIPTION")
        End Function

        ''' <summary>The supplier's purchase orders with a quantity still to deliver; CODE is DOCUMENT_NO.</summary>
        Public Function PopulateOutstandingOrdersCombo(dl As clsDatabaseLogon, cbo As ComboBox, strAccount As String) As Integer
            Return FillCombo(cbo, "<Select Order>", "", dl.ConnectString,
                             "SELECT 2 AS SEQ, D.DOCUMENT_NO AS CODE, D.DOCUMENT_NO AS DESCRIPTION FROM DSDBA.DOCUMENTS D" &
                             " WHERE D.COMPANY = @Company AND D.DOCUMENT_TYPE = 'PO' AND D.ACCOUNT = @Account" &
                             " AND EXISTS (SELECT 1 FROM DSDBA.DOCUMENT_ITEMS DI WHERE DI.DOCUMENT_NO = D.DOCUMENT_NO AND DI.QUANTITY > DI.DELIVERED_QTY)" &
                             " ORDER BY D.DOCUMENT_NO",
                             "@Company", If(dl.CompanyCode, ""), "@Account", If(strAccount, ""))
        End Function

    End Module

End Namespace
