' Manages the Word documents that hold a requisition's free-text comments, kept in the
' Requisitions application data folder: one per reference for the header, and one per reference
' and row for each item. CreateWordDocument opens or creates such a file in Word for the user to
' edit. AttachOLEDocument later reads files from the same folder and stores their bytes against
' the saved document's header or line. The file name links the two: names made for headers contain
' "Header", which is how AttachOLEDocument tells header files from item files.
Imports System.IO
Imports System.Text
Imports FenbeNix.Common
Imports FenbeNix.Net
Imports FenbeNix.Pro

Module modOLE

    ''' <summary>
    ''' Opens the Word document for a requisition header or line, creating and saving it first if it
    ''' does not exist, then shows Word. With intRefNo 7 and intLineNo 3, the line file is "Ref 7
    ''' Item Details (Row 3).docx". For the header, intLineNo is ignored and the file is "Ref 7
    ''' Header Comments.docx". Nothing happens if StartSession fails.
    ''' </summary>
    Public Sub CreateWordDocument _
    (
        ByVal blnHeader As Boolean,
        ByVal intRefNo As Integer,
        Optional ByVal intLineNo As Integer = 0
    )

        Dim wordApp As New clsWordApp

        Dim strDocLocation As String = ssOpSysServices.ssFolderAppDataMelviza("Requisitions")
        strDocLocation = strDocLocation & "\Ref " & intRefNo.ToString & " "
        If blnHeader Then
            strDocLocation = strDocLocation & "Header Comments.docx"
        Else
            strDocLocation = strDocLocation & "Item Details (Row " & intLineNo & ").docx"
        End If

        With wordApp

            If .StartSession Then

                If ssFileServices.ssFileExists(strDocLocation) Then
                    .OpenDocument(strDocLocation)
                Else
                    .AddDocument()
                    ' A new document is saved at once, so the file exists under the expected name
                    ' both for the next call, which reopens it, and for AttachOLEDocument.
                    .SaveAs(strDocLocation)
                End If

                .MakeVisible(True)
                .Activate()

            End If

        End With

    End Sub

    ''' <summary>
    ''' For each name in strDocuments, reads the file from the Requisitions folder and stores its
    ''' bytes as an attachment on the requisition header or on line intLineNo. Each file has its own
    ''' Try, so a failure shows a message and the loop moves on to the next file.
    ''' </summary>
    Public Sub AttachOLEDocument _
    (
        ByVal strDocumentNo As String,
        ByVal strDocuments() As String,
        ByVal intLineNo As Integer
    )

        Dim strDocName As String
        Dim strDocLocation As String = ssOpSysServices.ssFolderAppDataMelviza("Requisitions")
        Dim strDocPath As String
        Dim blnIsHeader As Boolean

        ' An empty array attaches nothing. intLineNo applies to every item file in the array, so
        ' item files for different rows need separate calls.
        For intArrayIndex As Integer = 0 To strDocuments.Length - 1

            strDocName = strDocuments(intArrayIndex)
            strDocPath = strDocLocation & "\" & strDocName

            ' From the name of the file determine whether it forms a header or a detail.
            If strDocName.Contains("Header") Then
                blnIsHeader = True
            Else
                blnIsHeader = False
            End If

            Try
                'Create file handle and read the contents of the file
                Dim fs As New FileStream(strDocPath, FileMode.Open, FileAccess.Read)
                Dim br As New BinaryReader(fs, Encoding.ASCII)
                ' The ASCII encoding affects only character reads, so ReadBytes returns the file's
                ' bytes unchanged. fs.Length is converted to Integer for ReadBytes, so a file
                ' beyond that range throws and is reported by the Catch below.
                Dim byteData As Byte() = br.ReadBytes(fs.Length)
                fs.Close()
                br.Close()

                If blnIsHeader Then

                    Dim objPDo As New clsProactisDocument()
                    objPDo.ConnectString = gdl.ConnectString()
                    objPDo.Company = gdl.CompanyCode
                    objPDo.DocumentNo = strDocumentNo

                    ' Unlike an item, a header whose document cannot be retrieved or saved still
                    ' gets its attachment, since the attachment below is given only the document
                    ' number.
                    If Not objPDo.Retrieve(False, "") Then
                        MessageBox.Show("Error getting document:" & vbCrLf & objPDo.ErrorMessage,
                                            gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        objPDo.Objects = "Y"
                        If Not objPDo.Save Then
                            MessageBox.Show("Error getting document:" & vbCrLf & objPDo.ErrorMessage,
                                                gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                    End If

                    Dim objDO As New clsDocumentObject
                    objDO.ConnectString = gdl.ConnectString
                    objDO.DocumentNo = strDocumentNo
                    ' Left keeps at most the first 30 characters, so "Ref 7 Header Comments.docx",
                    ' at 26 characters, is kept whole.
                    objDO.Description = Left(strDocName, 30)
                    objDO.ClassName = "Microsoft Word Document"
                    objDO.EditAfterAuth = "N"
                    objDO.AutoPrint = "Y"
                    objDO.LinkFileName = ""
                    objDO.OleObject = byteData
                    If Not objDO.Save() Then
                        MessageBox.Show("Error saving document attachment:" & vbCrLf & objDO.ErrorMessage, gdl.AppAndVersion(2),
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                    objDO = Nothing
                    objPDo = Nothing

                Else

                    Dim objPDi As New clsProactisDocumentItem
                    objPDi.ConnectString = gdl.ConnectString
                    objPDi.Company = gdl.CompanyCode
                    objPDi.DocumentNo = strDocumentNo
                    objPDi.LineNo = intLineNo
                    ' If the item cannot be retrieved, a message is shown and this file is not
                    ' attached, as there is no item to tie it to. If the item cannot be saved, a
                    ' message is shown but the attachment below is still saved.
                    If Not objPDi.Retrieve(False, 0, "", 0, True) Then
                        MessageBox.Show("Error getting document item:" & vbCrLf & objPDi.ErrorMessage,
                                            gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Continue For
                    Else
                        objPDi.Objects = "Y"
                        If Not objPDi.Save("") Then
                            MessageBox.Show("Error saving document item:" & vbCrLf & objPDi.ErrorMessage,
                                                gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                    End If

                    Dim objDIO As New clsDocItemObject
                    objDIO.ConnectString = gdl.ConnectString
                    objDIO.DocumentNo = strDocumentNo
                    ' ItemId and ReplicaItemSeq come from the retrieved item, which is why a
                    ' failed Retrieve skips this file.
                    objDIO.ItemId = objPDi.ItemId
                    objDIO.ReplicaItemSeq = objPDi.ReplicaItemSeq
                    ' "Ref 7 Item Details (Row 3).docx" is 31 characters long, so its description
                    ' becomes "Ref 7 Item Details (Row 3).doc".
                    objDIO.Description = Left(strDocName, 30)
                    objDIO.ClassName = "Microsoft Word Document"
                    objDIO.EditAfterAuth = "N"
                    objDIO.AutoPrint = "Y"
                    objDIO.LinkFileName = ""
                    objDIO.OleObject = byteData
                    If Not objDIO.Save Then
                        MessageBox.Show("Error saving document item attachment:" & vbCrLf & objDIO.ErrorMessage,
                            gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                    objDIO = Nothing
                    objPDi = Nothing

                End If

            Catch ex As Exception
                MessageBox.Show("Error createing OLE entry:" & vbCrLf & ex.Message,
                            gdl.AppAndVersion(2), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

        Next

    End Sub


End Module
