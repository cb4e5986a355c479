Imports FenbeNix.Common
Imports Microsoft.Office.Tools.Ribbon

''' <summary>
''' The add-in's ribbon: one button per job. The buttons that need the database follow the logon
''' state.
''' </summary>
Public Class ribMain
    Inherits RibbonBase

#Region "Buttons"

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below can bind; btnLogon, btnSave and btnAbout
    ''' are outside SetButtons' enable list, so About and Logon stay usable while logged off.
    ''' </summary>
    Friend WithEvents btnLogon As New RibbonButton With {.Name = "btnLogon", .Label = "Logon"}
    Friend WithEvents btnNew As New RibbonButton With {.Name = "btnNew", .Label = "New Requisition"}
    Friend WithEvents btnEdit As New RibbonButton With {.Name = "btnEdit", .Label = "Edit"}
    Friend WithEvents btnCopy As New RibbonButton With {.Name = "btnCopy", .Label = "Copy"}
    Friend WithEvents btnAddItem As New RibbonButton With {.Name = "btnAddItem", .Label = "Add Item"}
    Friend WithEvents btnSave As New RibbonButton With {.Name = "btnSave", .Label = "Save"}
    Friend WithEvents btnGR As New RibbonButton With {.Name = "btnGR", .Label = "Goods Receipt"}
    Friend WithEvents btnSR As New RibbonButton With {.Name = "btnSR", .Label = "Supplier Return"}
    Friend WithEvents btnUsers As New RibbonButton With {.Name = "btnUsers", .Label = "Maintain Users"}
    Friend WithEvents btnSettings As New RibbonButton With {.Name = "btnSettings", .Label = "Maintain Settings"}
    Friend WithEvents btnOLEFix As New RibbonButton With {.Name = "btnOLEFix", .Label = "Fix Attachments"}
    Friend WithEvents btnOptions As New RibbonButton With {.Name = "btnOptions", .Label = "Options"}
    Friend WithEvents btnAbout As New RibbonButton With {.Name = "btnAbout", .Label = "About"}

#End Region

#Region "Logon"

    ''' <summary>
    ''' Runs before any click, so the ribbon first shows Logon or Logoff, and the buttons enabled to
    ''' match, by whatever gdl holds when it loads.
    ''' </summary>
    Private Sub ribMain_Load(ByVal sender As Object, ByVal e As RibbonUIEventArgs) Handles Me.Load
        SetButtons()
    End Sub

    ''' <summary>Logs on with the stored server, database and user; True when connected.</summary>
    Public Function Logon() As Boolean
        ' Only the password is asked for; server, database, user name and the existing-user choice
        ' come from the stored gcRWUO options.
        Dim strPassword As String = ShowPasswordForm(gcRWUO.LogonCaption)

        ' The logon state is gdl itself: each failed step below sets it to Nothing, and both the
        ' return value and SetButtons read only gdl.
        If Not ConnectToDatabase(gcRWUO.ServerName, gcRWUO.DatabaseName, gcRWUO.UserName, strPassword, gcRWUO.ExistingUser, False) Then
            gdl = Nothing
        ElseIf gcRWUO.ExistingUser AndAlso Not SetUpCurrentUser() Then
            gdl = Nothing
        Else
            ' Other users skip that set-up and are marked with UpdateExternalUserLogin; the
            ' settings object gets gdl before Retrieve, and the supplier table is loaded only
            ' after a good logon.
            If Not gcRWUO.ExistingUser Then UpdateExternalUserLogin("Y")
            gcRWS = New clsPRWSettings With {.DatabaseLogon = gdl}
            gcRWS.Retrieve()
            gdtSuppliers = GetSupplierDatatable(gcRWUO.ShowACinAccountCombos)
        End If
        ' Called on failure too, so a failed logon leaves the database buttons off.
        SetButtons()
        Return gdl IsNot Nothing
    End Function

    Private Sub SetButtons()
        Dim blnOn As Boolean = gdl IsNot Nothing

        btnLogon.Label = If(blnOn, "Logoff", "Logon")
        ' Each job that needs the database follows the logon state.
        For Each btn As RibbonButton In {btnNew, btnEdit, btnCopy, btnAddItem, btnGR, btnSR, btnUsers, btnSettings, btnOLEFix, btnOptions}
            btn.Enabled = blnOn
        Next
        ' Save is turned off at logoff but is not turned on here at logon.
        If Not blnOn Then btnSave.Enabled = False
    End Sub

    Private Sub btnLogon_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs) Handles btnLogon.Click
        If gdl Is Nothing Then
            Logon()
        Else
            ' Logon calls SetButtons itself, so only the logoff path needs this call.
            DisconnectFromDatabase()
            SetButtons()
        End If
    End Sub

#End Region

#Region "Requisitions"

    Private Sub btnNew_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs) Handles btnNew.Click
        ShowWizardForm("New", "")
    End Sub

    Private Sub btnEdit_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs) Handles btnEdit.Click
        SelectAndShowWizard("Edit")
    End Sub

    Private Sub btnCopy_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs) Handles btnCopy.Click
        SelectAndShowWizard("Copy")
    End Sub

    Private Sub SelectAndShowWizard(ByVal strMode As String)
        Dim strDocumentNo As String = ShowSelectReq(strMode)
        ' An empty number from the selection means nothing was chosen, so no wizard opens.
        If strDocumentNo <> "" Then ShowWizardForm(strMode, strDocumentNo)
    End Sub

    Private Sub btnAddItem_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs) Handles btnAddItem.Click
        ShowWizardForm("AddItem", "")
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs) Handles btnSave.Click
        SaveSpreadsheet(gcRWUO.MyRequisitionerName, False, False, False, True)
    End Sub

#End Region

#Region "Other forms"

    Private Sub btnGR_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs) Handles btnGR.Click
        ' Goods receipts and supplier returns both go through ShowGR, told apart by the mode
        ' string.
        ShowGR("GR")
    End Sub

    Private Sub btnSR_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs) Handles btnSR.Click
        ShowGR("SR")
    End Sub

    Private Sub btnUsers_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs) Handles btnUsers.Click
        ShowMaintainUsers()
    End Sub

    Private Sub btnSettings_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs) Handles btnSettings.Click
        ShowMaintainSettings()
    End Sub

    Private Sub btnOLEFix_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs) Handles btnOLEFix.Click
        ShowOLEFix()
    End Sub

    Private Sub btnOptions_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs) Handles btnOptions.Click
        ShowOptionsForm()
    End Sub

    Private Sub btnAbout_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs) Handles btnAbout.Click
        ShowAboutForm()
    End Sub

#End Region

End Class
