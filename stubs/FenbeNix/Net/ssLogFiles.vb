' Stand-in for the maker's framework (FenbeNix.Net): log files.
Imports System.IO

Namespace FenbeNix.Net

    Public Module ssLogFiles

        ''' <summary>Appends one line, creating the file and its folder when missing.</summary>
        Public Sub AddToFile(strFile As String, strText As String)
            Dim strFolder As String = Path.GetDirectoryName(strFile)
            If strFolder <> "" Then Directory.CreateDirectory(strFolder)
            File.AppendAllText(strFile, strText & Environment.NewLine)
        End Sub

        Public Sub AddToFileWithTimestamp(strFile As String, strText As String)
            AddToFile(strFile, Format(Date.Now, "dd/MM/yy HH:mm:ss") & ": " & strText)
        End Sub

    End Module

End Namespace
