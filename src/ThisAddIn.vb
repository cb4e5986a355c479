Imports FenbeNix.Common
Imports FenbeNix.Net
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>
''' The add-in: the host hands it its Excel application. Start-up sets the globals and reads the
''' user's options; shutdown logs off.
''' </summary>
Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    Friend WithEvents Application As Excel.Application

    Public Sub New(ByVal xlApp As Excel.Application)
        Application = xlApp
        ' Stored so other code, such as the wizard form, reaches this Excel application through
        ' Globals.ThisAddIn.Application.
        Globals.ThisAddIn = Me
    End Sub

    Public Overrides Function CreateRibbonObjects() As Microsoft.Office.Tools.Ribbon.RibbonBase()
        ' The ribbon handed to the host is the same ribMain instance that start-up uses for Logon,
        ' since Ribbons and ribMain are each created once.
        Return New Microsoft.Office.Tools.Ribbon.RibbonBase() {Globals.Ribbons.ribMain}
    End Function

    Private Sub ThisAddIn_Startup(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Startup
        Const cstrKey As String = "Software\FenbeNix\Hospitality"

        gstrAppTitle = "Requisition Wizard"
        gstrShortTitle = "the Requisition Wizard"
        ' Only slots 0, 1, 2 and 7 of gstrSystemKeys are filled here, all under the one base key.
        gstrSystemKeys(0) = cstrKey & "\Logon"
        gstrSystemKeys(1) = cstrKey
        gstrSystemKeys(2) = cstrKey & "\Forms"
        gstrSystemKeys(7) = cstrKey & "\Options"
        gstrErrorLogFile = ssFolderAppDataMelviza("Logs") & "Errors.log"
        gstrDebugLogFile = ssFolderAppDataMelviza("Logs") & "Debug.log"

        gcRWUO = New clsUserOptions
        ' Options must be loaded before AutoConnect is read; otherwise it holds the new object's
        ' initial value.
        gcRWUO.LoadFromRegistry()
        If gcRWUO.AutoConnect Then Globals.Ribbons.ribMain.Logon()
    End Sub

    Private Sub ThisAddIn_Shutdown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shutdown
        ' Disconnect is only attempted when a logon object exists, so shutting down without
        ' logging on does nothing here.
        If gdl IsNot Nothing Then DisconnectFromDatabase()
    End Sub

End Class

''' <summary>The add-in's objects, as VSTO generates them.</summary>
Public NotInheritable Class Globals

    Public Shared Property ThisAddIn As ThisAddIn
    Public Shared ReadOnly Property Ribbons As New ThisRibbonCollection

End Class

Public NotInheritable Class ThisRibbonCollection
    Inherits Microsoft.Office.Tools.Ribbon.RibbonCollectionBase

    Public ReadOnly Property ribMain As New ribMain

End Class
