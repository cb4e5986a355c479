' Shows a dialog listing the .docx files in the Requisitions folder whose names start with "Ref "
' and the caller's reference number, and lets the user tick the ones to keep. Window placement is
' read from a per-user registry key on load and written back on close. When the form closes with
' OK, at least one tick is required. The ticked names are then exposed through SelectedDocuments,
' and unticked files can optionally be deleted. RefNo must be set before the form is shown,
' because Load builds the file search from it.
Imports FenbeNix.Common.clsFenbeNixCommonGlobals
Imports FenbeNix.Common.FENBENIXCommon
Imports FenbeNix.Net.ssControls
Imports FenbeNix.Net.ssOpSysServices
Imports FenbeNix.Net.ssRegistryServices
Imports FenbeNix.Pro
Imports FenbeNix.Pro.basOffice
Imports System.IO

Public Class frmOLEList

    ''' <summary>
    ''' Built in Me_Load under gstrSystemKeys(2), then reused by FormClosing so both read and write
    ''' the same key.
    ''' </summary>
    Private mstrMyRegistryKey As String
    ''' <summary>
    ''' Set by LoadList; FormClosing joins it with a listed file name to locate files to delete.
    ''' </summary>
    Private mstrPath As String ' for templates
    Private mstrDocumentNo As String 'passed in for reference
    Private mintRefNo As Integer 'passed in to query word files
    Private mblnHeaderDocs As Boolean 'passed in for header
    ''' <summary>
    ''' Stays Nothing unless an OK close reached the assignment; it keeps an empty array if an OK
    ''' close was refused and the form was closed another way.
    ''' </summary>
    Private mstrSelectedDocuments() As String

    Private Sub Me_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.mstrMyRegistryKey = gstrSystemKeys(2) & "\OLE List"
        ssCreateKeyInHKCU(Me.mstrMyRegistryKey)
        ' "Max" is stored as the text "True" or "False", and defaults to "False" when absent.
        If ssReadKeyInHKCU(Me.mstrMyRegistryKey, "Max", Convert.ToString(False), False) = "True" Then
            Me.WindowState = FormWindowState.Maximized
        Else
            Me.Top = Convert.ToSingle(ssReadKeyInHKCU(Me.mstrMyRegistryKey, "Top", "0", False))
            Me.Left = Convert.ToSingle(ssReadKeyInHKCU(Me.mstrMyRegistryKey, "Left", "0", False))
            Me.Height = Convert.ToSingle(ssReadKeyInHKCU(Me.mstrMyRegistryKey, "Height", Convert.ToString(Me.Size.Height), False))
            Me.Width = Convert.ToSingle(ssReadKeyInHKCU(Me.mstrMyRegistryKey, "Width", Convert.ToString(Me.Size.Width), False))
            Me.WindowState = FormWindowState.Normal
        End If

        ' The list is filled first, then OK is disabled until something is ticked.
        LoadList()

        DisableOKButton()

    End Sub

    Private Sub Me_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Bounds are saved only in Normal state, so a maximized or minimized size never becomes
        ' the restore size.
        ssWriteKeyInHKCU(Me.mstrMyRegistryKey, "Max", Convert.ToString(Me.WindowState = FormWindowState.Maximized))

        If Me.WindowState = FormWindowState.Normal Then
            ssWriteKeyInHKCU(Me.mstrMyRegistryKey, "Top", Convert.ToString(Me.Top))
            ssWriteKeyInHKCU(Me.mstrMyRegistryKey, "Left", Convert.ToString(Me.Left))
            ssWriteKeyInHKCU(Me.mstrMyRegistryKey, "Height", Convert.ToString(Me.Height))
            ssWriteKeyInHKCU(Me.mstrMyRegistryKey, "Width", Convert.ToString(Me.Width))
        End If

        ' Any close other than OK skips validation and deletion.
        If Me.DialogResult = Windows.Forms.DialogResult.OK Then

            'get the selected documnts - must be atleast 1
            mstrSelectedDocuments = GetCheckedListBoxArray(lstWordfiles, False)

            If mstrSelectedDocuments.Length = 0 Then
                MessageBox.Show("You didn't select any documents!", clsGlobals.gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' Cancelling the close keeps the dialog open so the user can tick a file.
                e.Cancel = True
                Exit Sub
            End If

            ' "Delete items not ticked": the listed files left unticked are removed from the folder.
            If chkDelete.Checked Then
                For Each strName As String In lstWordfiles.Items
                    ' Comparison is by exact file name, since the list holds names only, not
                    ' paths.
                    If Not mstrSelectedDocuments.Contains(strName) Then File.Delete(Path.Combine(mstrPath, strName))
                Next
            End If

        Else
            'nothing picked so do nothing
            Exit Sub
        End If


    End Sub

    ''' <summary>
    ''' The handler serves both events, so e is either plain EventArgs or ItemCheckEventArgs.
    ''' </summary>
    Private Sub lstWordfiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstWordfiles.SelectedIndexChanged, lstWordfiles.ItemCheck
        Me.DisableOKButton()
        Dim ItemCount As Short = GetCheckedListBoxCount(Me.lstWordfiles)
        ' A tick (by mouse or keyboard) is counted before the list applies it.
        If TypeOf e Is ItemCheckEventArgs Then ItemCount += If(CType(e, ItemCheckEventArgs).NewValue = CheckState.Checked, 1, -1)
        If ItemCount > 0 Then
            Me.EnableOKButton()
        End If
    End Sub

    Private Sub LoadList()
        Me.mstrPath = ssFolderAppDataMelviza("Requisitions")

        Dim di As New DirectoryInfo(mstrPath)

        'Get files in Requisitions starting with Ref and this number: "Ref 1 *" leaves out "Ref 12 ..."
        Dim strSearchPattern As String = "Ref " & Me.mintRefNo.ToString & " *.docx"


        With Me.lstWordfiles

            Dim fi As FileInfo
            ' Only the folder itself is searched, not subfolders.
            For Each fi In di.GetFiles(strSearchPattern)
                .Items.Add(fi.Name)
            Next

        End With

    End Sub

#Region "Property Interfaces"

    ''' <summary>
    ''' Declared without a type, so it holds an Object.
    ''' </summary>
    Public Property DocumentNo()
        Get
            Return Me.mstrDocumentNo
        End Get
        Set(ByVal value)
            Me.mstrDocumentNo = value
        End Set
    End Property

    ''' <summary>
    ''' Read by LoadList during Load; if it is left at 0, the search becomes "Ref 0 *.docx".
    ''' </summary>
    Public Property RefNo() As Integer
        Get
            Return Me.mintRefNo
        End Get
        Set(ByVal value As Integer)
            Me.mintRefNo = value
        End Set
    End Property

    Public Property HeaderDocs() As Boolean
        Get
            Return Me.mblnHeaderDocs
        End Get
        Set(ByVal value As Boolean)
            Me.mblnHeaderDocs = value
        End Set
    End Property

    Public ReadOnly Property SelectedDocuments() As String()
        Get
            Return Me.mstrSelectedDocuments
        End Get

    End Property


#End Region

End Class
