' Stand-in for the host program (Excel with the VSTO runtime): creates Excel and the add-in, loads its ribbons, starts it and shows the host window.
Imports Excel = Microsoft.Office.Interop.Excel

Module modHost

    <STAThread>
    Public Sub Main()
        System.Windows.Forms.Application.EnableVisualStyles()

        Dim xlApp As New Excel.Application()
        xlApp.Workbooks.Add()
        xlApp.Visible = True

        ' As VSTO does: the add-in gets the application, its ribbons are loaded, then it starts up.
        Dim addIn As New FenbeNix.Hospitality.ThisAddIn(xlApp)
        Dim ribbons = addIn.CreateRibbonObjects()
        For Each rib In ribbons
            rib.OnLoad()
        Next
        addIn.OnStartup()

        System.Windows.Forms.Application.Run(New frmHost(xlApp, addIn, ribbons))
    End Sub

End Module
