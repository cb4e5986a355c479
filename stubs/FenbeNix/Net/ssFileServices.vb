' Stand-in for the maker's framework (FenbeNix.Net): file services.
Imports System.IO

Namespace FenbeNix.Net

    Public Module ssFileServices

        ''' <summary>True when the file exists. The add-in builds paths with "\"; on Unix these are read as "/".</summary>
        Public Function ssFileExists(strPath As String) As Boolean
            Return File.Exists(ssLocalPath(strPath))
        End Function

        ''' <summary>A Windows-style path in this machine's form ("\" becomes "/" where that is the separator).</summary>
        Friend Function ssLocalPath(strPath As String) As String
            If Path.DirectorySeparatorChar = "\"c OrElse strPath Is Nothing Then Return strPath
            Return strPath.Replace("\"c, Path.DirectorySeparatorChar)
        End Function

    End Module

End Namespace
