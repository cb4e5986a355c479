' Stand-in for the maker's framework (FenbeNix.Pro): Word automation, done by a plain Word stand-in that reads and writes .docx files.
Imports System.IO
Imports System.IO.Compression
Imports System.Text

Namespace FenbeNix.Pro

    ''' <summary>Holds one document as .docx bytes: AddDocument makes a blank one, OpenDocument reads a file,
    ''' SaveAs writes it. MakeVisible and Activate show nothing.</summary>
    Public Class clsWordApp

        Private mbytDocument() As Byte
        Private mblnVisible As Boolean

        Public Function StartSession() As Boolean
            Return True
        End Function

        ''' <summary>Reads the file; it must be a .docx package (a zip holding word/document.xml).</summary>
        Public Sub OpenDocument(strPath As String)
            Dim bytFile() As Byte = File.ReadAllBytes(FenbeNix.Net.ssLocalPath(strPath))
            Using zip As New ZipArchive(New MemoryStream(bytFile), ZipArchiveMode.Read)
                If zip.GetEntry("word/document.xml") Is Nothing Then Throw New InvalidDataException(strPath & " is not a Word document.")
            End Using
            mbytDocument = bytFile
        End Sub

        ''' <summary>A new blank document (one empty paragraph).</summary>
        Public Sub AddDocument()
            Using ms As New MemoryStream
                Using zip As New ZipArchive(ms, ZipArchiveMode.Create, True)
                    AddPart(zip, "[Content_Types].xml", "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>" &
                        "<Types xmlns=""http://schemas.openxmlformats.org/package/2006/content-types"">" &
                        "<Default Extension=""rels"" ContentType=""application/vnd.openxmlformats-package.relationships+xml""/>" &
                        "<Default Extension=""xml"" ContentType=""application/xml""/>" &
                        "<Override PartName=""/word/document.xml"" ContentType=""application/vnd.openxmlformats-officedocument.wordprocessingml.document.main+xml""/></Types>")
                    AddPart(zip, "_rels/.rels", "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>" &
                        "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships"">" &
                        "<Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument"" Target=""word/document.xml""/></Relationships>")
                    AddPart(zip, "word/document.xml", "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>" &
                        "<w:document xmlns:w=""http://schemas.openxmlformats.org/wordprocessingml/2006/main""><w:body><w:p/></w:body></w:document>")
                End Using
                mbytDocument = ms.ToArray
            End Using
        End Sub

        Private Shared Sub AddPart(zip As ZipArchive, strName As String, strXml As String)
            Using sw As New StreamWriter(zip.CreateEntry(strName).Open(), New UTF8Encoding(False))
                sw.Write(strXml)
            End Using
        End Sub

        ''' <summary>Writes the current document to the file, creating its folder.</summary>
        Public Sub SaveAs(strPath As String)
            If mbytDocument Is Nothing Then AddDocument()
            Dim strFile As String = FenbeNix.Net.ssLocalPath(strPath)
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(strFile)))
            File.WriteAllBytes(strFile, mbytDocument)
        End Sub

        Public Sub MakeVisible(blnVisible As Boolean)
            mblnVisible = blnVisible
        End Sub

        Public Sub Activate()
        End Sub

    End Class

End Namespace
