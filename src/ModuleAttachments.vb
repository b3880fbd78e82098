' Puts the files of a controlled document's history folder onto the selected map topic, either as
' attachments or as hyperlinked subtopics, or attaches the topic's own hyperlinked file. The
' history folder is found from the bare name of the topic's linked file under
' Connect.sfPath\Document History. The catalogue XML, whose attributes are exactly Hidden, is kept
' out by an equality test. Failures go to dealWithError, and conditions the code detects itself
' are shown in frmProcessHalted or a message box.
Namespace OPTiDocs
Module ModuleAttachments
    Public Sub attachRevisionsAsAttachments()

        Try
            Dim app As Mindjet.MindManager.Interop.Application = Connect.applicationObject
            Dim doc As Mindjet.MindManager.Interop.Document = app.ActiveDocument

            Dim currentTopic As Mindjet.MindManager.Interop.Topic = doc.Selection.PrimaryTopic
            Dim theFile As String = currentTopic.Hyperlink.Address.ToString
            Dim fileInfo As IO.FileInfo = New IO.FileInfo(theFile)
            Dim historyFolder As String = Connect.sfPath & "\Document History\" & fileInfo.Name
            Dim dirInfo As IO.DirectoryInfo = New IO.DirectoryInfo(historyFolder)

            ' Any attachment, not only one added here, stops the call, so this routine never
            ' attaches revisions beside existing attachments.
            If currentTopic.Attachments.Count > 0 Then
                MsgBox("You have already added the revisions for the selected document." & vbNewLine & vbNewLine & _
                        "Please delete the current attachments and try again.")
                Exit Sub
            End If

            ' GetFiles lists only the folder's top level; a missing folder throws
            ' DirectoryNotFoundException into the catch.
            Dim subItems As IO.FileInfo() = dirInfo.GetFiles()
            For Each file As IO.FileInfo In subItems

                ' Equality, not a flag test: the Hidden-only XML goes to the empty branch and is
                ' skipped, while a file that is Hidden plus any other flag is attached.
                If file.Attributes = IO.FileAttributes.Hidden Then

                Else
                    currentTopic.Attachments.Add(file.FullName)
                End If

            Next
        Catch ex As Exception
            dealWithError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Hyperlinks the same files that attachRevisionsAsAttachments attaches, the revisions and the
    ''' change log, each on a new subtopic of the selected topic.
    ''' </summary>
    Public Sub hyperlinkRevisionsToSubtopics()

        Try
            Dim currentTopic As Mindjet.MindManager.Interop.Topic = Connect.applicationObject.ActiveDocument.Selection.PrimaryTopic
            Dim fileInfo As IO.FileInfo = New IO.FileInfo(currentTopic.Hyperlink.Address.ToString)
            Dim dirInfo As IO.DirectoryInfo = New IO.DirectoryInfo(Connect.sfPath & "\Document History\" & fileInfo.Name)

            ' Only files whose attributes are exactly Hidden (the saved XML) are left out.
            For Each file As IO.FileInfo In dirInfo.GetFiles()
                If file.Attributes <> IO.FileAttributes.Hidden Then
                    ' Each call adds one subtopic per file, titled with the file name; subtopics
                    ' from an earlier call are not checked for.
                    currentTopic.AddSubTopic(file.Name).CreateHyperlink(file.FullName)
                End If
            Next
        Catch ex As Exception
            dealWithError(ex)
        End Try
    End Sub

    Public Sub attachStandardLinkedDocument()

        Try
            Dim app As Mindjet.MindManager.Interop.Application = Connect.applicationObject
            Dim doc As Mindjet.MindManager.Interop.Document = app.ActiveDocument

            Dim currentTopic As Mindjet.MindManager.Interop.Topic = doc.Selection.PrimaryTopic

            ' HasHyperlink is tested first, so Hyperlink is only read when there is one.
            If currentTopic.HasHyperlink Then

                Dim hL As Mindjet.MindManager.Interop.Hyperlink
                hL = currentTopic.Hyperlink
                ' Set before Address is read, so the attachment gets a full path.
                hL.Absolute = True
                Dim hLInfo As String = hL.Address.ToString

                ' A link that fails IsValid adds nothing and shows the dialog; in both cases the
                ' hyperlink stays on the topic.
                If currentTopic.Hyperlink.IsValid Then
                    'Do the Work
                    currentTopic.Attachments.Add(hLInfo)
                Else
                    Dim problemHL As New frmProcessHalted
                    problemHL.GroupBox1.Text = "Problem with Hyperlink"
                    problemHL.Label1.Text = "The hyperlink that you are trying to convert has a problem." & vbNewLine & vbNewLine & _
                                            "Please check the hyperlink and try again."

                    problemHL.ShowDialog()
                    problemHL.Dispose()
                    Exit Sub
                End If
            Else
                Dim noHL As New frmProcessHalted
                noHL.GroupBox1.Text = "No Hyperlink Detected"
                noHL.Label1.Text = "The selected topic does not appear to have a hyperlinked document." & vbNewLine & vbNewLine & _
                                    "Please check the topic/hyperlink and try again."
                noHL.ShowDialog()
                noHL.Dispose()
            End If
        Catch ex As Exception
            dealWithError(ex)
        End Try
    End Sub
End Module
End Namespace
