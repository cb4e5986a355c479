' Stand-in for the maker's framework (FenbeNix.Net): operating-system folders.
Imports System.IO

Namespace FenbeNix.Net

    Public Module ssOpSysServices

        Public Function ssFolderMyDocuments(blnTrailingSlash As Boolean) As String
            Dim strFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            If strFolder = "" Then strFolder = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
            Return If(blnTrailingSlash, strFolder & Path.DirectorySeparatorChar, strFolder)
        End Function

        ''' <summary>The application-data sub-folder, created when missing, with a trailing separator.</summary>
        Public Function ssFolderAppDataMelviza(strSubFolder As String) As String
            Dim strFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Melviza", strSubFolder)
            Directory.CreateDirectory(strFolder)
            Return strFolder & Path.DirectorySeparatorChar
        End Function

    End Module

End Namespace
