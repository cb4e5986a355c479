' Stand-in for the maker's framework (FenbeNix.Common): file dialogs.
Namespace FenbeNix.Common

    Public Module ssFileServicesCommon

        ''' <summary>Folder browser starting at strStartFolder; returns the chosen folder, or the start folder when cancelled.</summary>
        Public Function ssBrowseForFolderName(strTitle As String, strStartFolder As String, str3 As String, bln4 As Boolean) As String
            Using dlg As New FolderBrowserDialog With {.Description = strTitle, .SelectedPath = If(strStartFolder, "")}
                Return If(dlg.ShowDialog() = DialogResult.OK, dlg.SelectedPath, strStartFolder)
            End Using
        End Function

    End Module

End Namespace
