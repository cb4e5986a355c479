' Declares the controls and private state of a wizard dialog that inherits a shared master wizard
' form. Group boxes divide the controls into sets of choices: requester details, a document kind
' picked by radio buttons, essentials such as ledger, template, department and locations, six
' reference slots, supplier and address options, and tasks. Private fields hold the form mode, the
' document number, a supplier table with a current row index, the current item and price, a
' running total, and fixed column numbers for item lines. Because the class is partial, these
' declarations merge with the rest of the form's members into a single type.
Imports FenbeNix.Common
Imports FenbeNix.Net


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmWizard
    Inherits FenbeNix.Net.frmMasterWizardForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend WithEvents lets Handles clauses elsewhere in the class bind to these controls'
    ''' events, and assigning a new control to a field moves those handlers to the new control.
    ''' </summary>
    Friend WithEvents gbWizInfo As System.Windows.Forms.GroupBox
    Friend WithEvents chkStraightToItems As System.Windows.Forms.CheckBox
    Friend WithEvents chkQuickStart As System.Windows.Forms.CheckBox
    Friend WithEvents txtRequisitioner As System.Windows.Forms.TextBox
    Friend WithEvents lblFullName As System.Windows.Forms.Label
    Friend WithEvents gbWizType As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' These three buttons, and the two template-or-prototype buttons further down, clear each
    ''' other only when they share a container and AutoCheck stays on, so moving one to another
    ''' panel lets more than one be checked.
    ''' </summary>
    Friend WithEvents rbTransfer As System.Windows.Forms.RadioButton
    Friend WithEvents rbUnpriced As System.Windows.Forms.RadioButton
    Friend WithEvents rbPriced As System.Windows.Forms.RadioButton
    Friend WithEvents chkTask As System.Windows.Forms.CheckBox
    Friend WithEvents lblNext1 As System.Windows.Forms.Label
    Friend WithEvents gbWizEssentials As System.Windows.Forms.GroupBox
    Friend WithEvents lblNext2 As System.Windows.Forms.Label
    Friend WithEvents chkShowReferences As System.Windows.Forms.CheckBox
    Friend WithEvents cboLocFrom As System.Windows.Forms.ComboBox
    Friend WithEvents lblLocFrom As System.Windows.Forms.Label
    Friend WithEvents cboMainLoc As System.Windows.Forms.ComboBox
    Friend WithEvents lblDepts As System.Windows.Forms.Label
    Friend WithEvents cboDepts As System.Windows.Forms.ComboBox
    Friend WithEvents lblMainLoc As System.Windows.Forms.Label
    Friend WithEvents cboTemplates As System.Windows.Forms.ComboBox
    Friend WithEvents lblTemplates As System.Windows.Forms.Label
    Friend WithEvents cboLedgers As System.Windows.Forms.ComboBox
    Friend WithEvents lblLedgers As System.Windows.Forms.Label
    Friend WithEvents rbPrototypes As System.Windows.Forms.RadioButton
    Friend WithEvents rbTemplates As System.Windows.Forms.RadioButton
    Friend WithEvents gbWizComments As System.Windows.Forms.GroupBox
    Friend WithEvents lblOLEHeader As System.Windows.Forms.Label
    ''' <summary>
    ''' The six reference slots each have a combo, text box, label and check box, but they are
    ''' declared out of numeric order; declaration order has no effect, so code should reach each
    ''' slot by its number, not by its position in this list.
    ''' </summary>
    Friend WithEvents cboRef3 As System.Windows.Forms.ComboBox
    Friend WithEvents cboRef4 As System.Windows.Forms.ComboBox
    Friend WithEvents cboRef5 As System.Windows.Forms.ComboBox
    Friend WithEvents cboRef6 As System.Windows.Forms.ComboBox
    Friend WithEvents cboRef2 As System.Windows.Forms.ComboBox
    Friend WithEvents cboRef1 As System.Windows.Forms.ComboBox
    Friend WithEvents txtRef6 As System.Windows.Forms.TextBox
    Friend WithEvents lblRef6 As System.Windows.Forms.Label
    Friend WithEvents chkRem6 As System.Windows.Forms.CheckBox
    Friend WithEvents txtRef3 As System.Windows.Forms.TextBox
    Friend WithEvents lblRef3 As System.Windows.Forms.Label
    Friend WithEvents chkRem3 As System.Windows.Forms.CheckBox
    Friend WithEvents txtRef5 As System.Windows.Forms.TextBox
    Friend WithEvents lblRef5 As System.Windows.Forms.Label
    Friend WithEvents chkRem5 As System.Windows.Forms.CheckBox
    Friend WithEvents txtRef2 As System.Windows.Forms.TextBox
    Friend WithEvents lblRef2 As System.Windows.Forms.Label
    Friend WithEvents chkRem2 As System.Windows.Forms.CheckBox
    Friend WithEvents txtRef4 As System.Windows.Forms.TextBox
    Friend WithEvents lblRef4 As System.Windows.Forms.Label
    Friend WithEvents chkRem4 As System.Windows.Forms.CheckBox
    Friend WithEvents txtRef1 As System.Windows.Forms.TextBox
    Friend WithEvents lblRef1 As System.Windows.Forms.Label
    Friend WithEvents chkRem1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkRemComm As System.Windows.Forms.CheckBox
    Friend WithEvents txtComments As System.Windows.Forms.TextBox
    Friend WithEvents lblComments As System.Windows.Forms.Label
    Friend WithEvents gbWizSupplier As System.Windows.Forms.GroupBox
    Friend WithEvents cboItemGroups As System.Windows.Forms.ComboBox
    Friend WithEvents lblItemGroups As System.Windows.Forms.Label
    Friend WithEvents cboItemStatus As System.Windows.Forms.ComboBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents cboInvAdd As System.Windows.Forms.ComboBox
    Friend WithEvents lblInvAdd As System.Windows.Forms.Label
    Friend WithEvents cboDelAdd As System.Windows.Forms.ComboBox
    Friend WithEvents lblDelAdd As System.Windows.Forms.Label
    Friend WithEvents chkOneItemGroup As System.Windows.Forms.CheckBox
    Friend WithEvents chkSuppItems As System.Windows.Forms.CheckBox
    Friend WithEvents chkDefSupp As System.Windows.Forms.CheckBox
    Friend WithEvents gbWizSupplierSub As System.Windows.Forms.GroupBox
    Friend WithEvents lstSupplier As System.Windows.Forms.ListBox
    Friend WithEvents txtFindAC As System.Windows.Forms.TextBox
    Friend WithEvents rbFindName As System.Windows.Forms.RadioButton
    Friend WithEvents lstTransferGroups1 As System.Windows.Forms.ListBox
    Friend WithEvents txtQtyTF As System.Windows.Forms.TextBox
    Friend WithEvents lblUoMTF As System.Windows.Forms.Label
    Friend WithEvents lblQtyTF As System.Windows.Forms.Label
    Friend WithEvents lblNext5 As System.Windows.Forms.Label
    Friend WithEvents gbWizTasks As System.Windows.Forms.GroupBox
    Friend WithEvents chkTaskComments As System.Windows.Forms.CheckBox
    Friend WithEvents cmdOLEitem As System.Windows.Forms.Button
    Friend WithEvents cmdGetAttachment As System.Windows.Forms.Button
    ''' <summary>
    ''' A DateTimePicker's Value is never empty, so these three pickers always report some date even
    ''' when the user has not chosen one.
    ''' </summary>
    Friend WithEvents dtpDocDelDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpDocDelDateConf As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpItemDelDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents chkEnterAddress As System.Windows.Forms.CheckBox
    Friend WithEvents txtReference As System.Windows.Forms.TextBox
    Friend WithEvents lblReference As System.Windows.Forms.Label

    ''' <summary>
    ''' These strings stay Nothing until code assigns them, so any comparison must allow for Nothing
    ''' as well as for text.
    ''' </summary>
    Private mstrMyRegistryKey As String
    Private mstrFormMode As String
    Private mstrDocumentNo As String


    ''' <summary>
    ''' Boolean fields start False, so each of these flags reads as off until code sets it.
    ''' </summary>
    Private mblnAllDone As Boolean
    Private mblnLoading As Boolean
    Private mblnPopping As Boolean

    ''' <summary>
    ''' The table stays Nothing until it is filled, and the row index starts at 0, which is also the
    ''' first valid row, so 0 cannot mean that no row is chosen.
    ''' </summary>
    Private mdtSuppliers As DataTable
    Private mintRow As Integer
    Private mstrItemID As String

    Private mcI As clsItem
    ''' <summary>
    ''' The price starts at 0.0 and gets no other value here.
    ''' </summary>
    Private mdblPrice As Double

    Private mblnCopyingWithRefs


    Private mstrTorP As String
    ''' <summary>
    ''' An unassigned Date holds the type's minimum value, so any check against this backstop before
    ''' it is set compares with that minimum.
    ''' </summary>
    Private mdtBackStop As Date
    Private mblnGenOnly As Boolean
    ''' <summary>
    ''' The running total starts at 0.0, and because it is a Double, repeated additions of decimal
    ''' prices can leave small binary rounding remainders.
    ''' </summary>
    Private mdblRunningTotal As Double
    Private mcPT As clsPrototype
    Private mblnRefsPopped As Boolean

    'Item line columns (rows from gcFirstItemLine down; row gintHeaderRow holds the headings)
    Private mgcLineNo As Integer = 1
    ''' <summary>
    ''' Column numbers run 1 to 14 with no gaps, so the value column is 8, right after price at 6
    ''' and per-unit description at 7; adding a column in the middle means shifting every later
    ''' number.
    ''' </summary>
    Private mgcItemID As Integer = 2
    Private mgcDescription As Integer = 3
    Private mgcQty As Integer = 4
    Private mgcUoMDesc As Integer = 5
    Private mgcPrice As Integer = 6
    Private mgcPPUoMDesc As Integer = 7
    Private mgcValue As Integer = 8
    Private mgcDelyDate As Integer = 9
    Private mgcExtComments As Integer = 10
    Private mgcReference As Integer = 11
    Private mgcNominal As Integer = 12
    Private mgcAccount As Integer = 13
    Private mgc2Account As Integer = 14
    ''' <summary>
    ''' Unit codes kept beside the line, read back by EditItemInExcel from the same columns
    ''' (20 = quantity unit, 21 = price-per unit).
    ''' </summary>
    Private mgcUoMCode As Integer = 20
    ''' <summary>
    ''' Columns 15 to 19 are assigned to no field here, so the unit codes at 20 and 21 stay separate
    ''' from the numbered line columns.
    ''' </summary>
    Private mgcPPUoMCode As Integer = 21


#Region "Required by Newinstance - cDoc"
    ''' <summary>
    ''' These document, document item and address objects are Nothing until created, so every use of
    ''' them depends on code that assigns them first.
    ''' </summary>
    Private cDoc As FenbeNix.Common.clsDocument
    Private cDocItem As FenbeNix.Common.clsDocItem
    Private mcDefAdd As FenbeNix.Common.clsAddress
#End Region


#Region "DeliDateLongOrShort"



#End Region

End Class
