Imports FenbeNix.Common
Imports FenbeNix.Pro
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>
''' The add-in's globals: set by the start-up (ThisAddIn) and the logon, read everywhere.
''' </summary>
Public Module clsGlobals

#Region "Logon and settings"

    Public gdl As clsDatabaseLogon
    Public gcRWUO As clsUserOptions
    Public gcRWS As clsPRWSettings
    Public gcCU As clsProactisCurrentUser
    Public gdtSuppliers As DataTable

    Public gstrAppTitle As String
    Public gstrShortTitle As String
    Public gstrErrorLogFile As String
    Public gstrDebugLogFile As String

    Public gblnAdminUser As Boolean

#End Region

#Region "Wizard state"

    Public gblnAmending As Boolean
    Public gblnFinished As Boolean
    Public gblnAddingDocNow As Boolean
    Public gintWizStep As Integer
    Public gintItemCount As Integer
    Public gintMyReqNo As Integer

    ''' <summary>Item lines start below this header row; line number = row - gintHeaderRow.</summary>
    Public gintHeaderRow As Integer = 8
    Public Const gcFirstItemLine As Integer = 9
    Public Const gPUUomCode As String = "PU"
    Public grCells As Excel.Range

#End Region

End Module
