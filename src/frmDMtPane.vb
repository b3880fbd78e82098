' Hosts the document-control pane for the mind-map add-in. Its toolbar buttons, menu items and
' links hand work to the Module* routines and to the shell. The handlers share state through
' Connect: the storage root sfPath, the registry key storageRegistryKey, the host's
' applicationObject, and topicHyperlink, which the add routine reads. The storage root holds a
' "Document History" folder, with one catalogue subfolder per document, and a "Checked Out
' Documents" folder. Every handler except the About item catches exceptions and passes them to
' ModuleError.dealWithError.
Namespace OPTiDocs
Public Class frmDMtPane


    ''' <summary>
    ''' Process.Start hands the address to the shell, which opens it in the default browser.
    ''' </summary>
    Private Sub tsbtnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnHelp.Click
        Try
            System.Diagnostics.Process.Start("http://support.contoso-software.example/help-guides/opti-docs/")
        Catch ex As Exception
            ModuleError.dealWithError(ex)
        End Try
    End Sub

    Private Sub ShowDocumentHistoryFolderToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowDocumentHistoryFolderToolStripMenuItem.Click
        Try
            ' Opening a folder path through the shell shows it in the file browser. If the folder
            ' does not exist the start throws, and the catch reports the error instead of the pane
            ' failing.
            System.Diagnostics.Process.Start(Connect.sfPath + "\Document History\")
        Catch ex As Exception
            ModuleError.dealWithError(ex)
        End Try
    End Sub

    Private Sub ViewCheckedOutDocumentsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewCheckedOutDocumentsToolStripMenuItem.Click
        Try
            ' This uses the same storage root as the history folder, so both views move when the
            ' storage location is changed below.
            System.Diagnostics.Process.Start(Connect.sfPath + "\Checked Out Documents\")
        Catch ex As Exception
            ModuleError.dealWithError(ex)
        End Try
    End Sub

    Private Sub AboutOPTiDocsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutOPTiDocsToolStripMenuItem.Click
        ' This is the only handler with no Try block, so an exception raised by the splash is not
        ' routed to dealWithError.
        Commons.p_ModalSplash(True, False)
    End Sub


    Private Sub btnSelectDocumentHistoryFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectDocumentHistoryFolder.Click
        'set the default storage location to be stored in the registry
        Dim FB As New FolderBrowserDialog

        Try
            ' Cancelling the dialog changes nothing: the registry, the text box and sfPath keep
            ' their old values.
            If FB.ShowDialog = Windows.Forms.DialogResult.OK Then
                Connect.storageRegistryValue = FB.SelectedPath

                'Create OPTi-Docs™ folder if not existing
                Dim myDocPath As String = Connect.storageRegistryValue

                'w/ Document History and Checked Out Documents folders beneath
                IO.Directory.CreateDirectory(myDocPath)
                ' CreateDirectory does nothing for folders that already exist, so picking an
                ' existing root again is harmless. For example, picking D:\Docs ensures
                ' D:\Docs\Document History and D:\Docs\Checked Out Documents both exist.
                IO.Directory.CreateDirectory(myDocPath + "\Document History")
                IO.Directory.CreateDirectory(myDocPath + "\Checked Out Documents")

                ' The text box, the registry and sfPath change only after all three folders exist;
                ' if creation throws, all three keep the old path.
                'substitute text field with selected text from selector
                txbDocumentHistoryFolder.Text = Connect.storageRegistryValue

                'save to registry
                Connect.storageRegistryKey.SetValue("DefaultStorageLocation", txbDocumentHistoryFolder.Text)

                ' sfPath is updated last. From then on the folder menu items and the e-mail link
                ' use the new root.
                Connect.sfPath = Connect.storageRegistryValue
            End If

        Catch ex As Exception
            ModuleError.dealWithError(ex)
        End Try
    End Sub

    Private Sub btnEditStorageLimit_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditStorageLimit.Click
        Try
            ' One button serves as both Edit and Save. A disabled box means the next click unlocks
            ' it and shows the Save icon. An enabled box means the click stores the value and
            ' shows the Data icon again.
            If txbStorageLimit.Enabled = False Then
                txbStorageLimit.Enabled = True
                btnEditStorageLimit.BackgroundImage = My.Resources.Save
            Else
                If txbStorageLimit.Enabled = True Then
                    txbStorageLimit.Enabled = False
                    'save to registry
                    Connect.storageRegistryKey.SetValue("StorageLimit", txbStorageLimit.Text)
                    ' The text is written exactly as typed, with no parsing here. storageLimit is
                    ' then read back from the registry, so the field holds the same string that
                    ' was stored.
                    Connect.storageLimit = Connect.storageRegistryKey.GetValue("StorageLimit").ToString
                    btnEditStorageLimit.BackgroundImage = My.Resources.Data
                End If
            End If
        Catch ex As Exception
            ModuleError.dealWithError(ex)
        End Try
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            System.Diagnostics.Process.Start("http://www.contoso-software.example")
        Catch ex As Exception
            ModuleError.dealWithError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' ModuleAddDocument links a topic without a hyperlink to Connect.topicHyperlink, so the file is
    ''' the topic's own link or, failing that, one the user picks.
    ''' </summary>
    Private Sub tsbtnAddDocument_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnAddDocument.Click
        Try
            ' The primary topic is kept in tpc so that the control-strip check after
            ' ModuleAddDocument.Main looks at this same topic.
            Dim tpc As Mindjet.MindManager.Interop.Topic = Connect.applicationObject.ActiveDocument.Selection.PrimaryTopic
            If tpc.HasHyperlink Then
                Connect.topicHyperlink = tpc.Hyperlink.Address.ToString
            Else
                Dim OFD As New OpenFileDialog
                ' Cancelling the picker leaves the sub before Main runs. In that case
                ' topicHyperlink keeps whatever value it held before.
                If OFD.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
                Connect.topicHyperlink = OFD.FileName
            End If
            ' Main takes no arguments and picks up the file through Connect.topicHyperlink, so
            ' that value must be set before this call.
            ModuleAddDocument.Main()
            ' A topic that is now controlled is offered the actions of a controlled document.
            If tpc.ContainsControlStripType("csDraft") Or tpc.ContainsControlStripType("csApproved") Then ModuleHistoryConnection.ConnectedWithCS()
        Catch ex As Exception
            ModuleError.dealWithError(ex)
        End Try
    End Sub

    Private Sub tsbtnRemoveDocument_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnRemoveDocument.Click
        Try
            Dim tpc As Mindjet.MindManager.Interop.Topic = Connect.applicationObject.ActiveDocument.Selection.PrimaryTopic
            ' tpc is captured before removal so that the check afterwards inspects the topic that
            ' was just processed, even if Main changes the selection.
            ModuleRemoveDocument.Main()
            ' A topic that is no longer controlled is offered Add again.
            If Not (tpc.ContainsControlStripType("csDraft") Or tpc.ContainsControlStripType("csApproved")) Then ModuleHistoryConnection.ConnectedWithoutCS()
        Catch ex As Exception
            ModuleError.dealWithError(ex)
        End Try
    End Sub

    Private Sub tsbtnCheckOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnCheckOut.Click
        Try
            ' Check-out, check-in and edit each delegate entirely to their module. The pane passes
            ' them nothing, so each one works only from shared state.
            ModuleCheckOut.Main()
        Catch ex As Exception
            ModuleError.dealWithError(ex)
        End Try
    End Sub

    Private Sub tsbtnCheckIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnCheckIn.Click
        Try
            ModuleCheckIn.Main()
        Catch ex As Exception
            ModuleError.dealWithError(ex)
        End Try
    End Sub

    Private Sub tsbtnEditDocument_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbtnEditDocument.Click
        Try
            ModuleEditDocument.Main()
        Catch ex As Exception
            ModuleError.dealWithError(ex)
        End Try
    End Sub

    Private Sub AttachRevisionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttachRevisionsToolStripMenuItem.Click
        Try
            ' The three revision menu items call three separate ModuleAttachments routines. Each
            ' one is wrapped in its own Try block, so a failure in one routine does not affect the
            ' others.
            ModuleAttachments.attachRevisionsAsAttachments()
        Catch ex As Exception
            ModuleError.dealWithError(ex)
        End Try
    End Sub

    Private Sub HyperlinkRevisionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HyperlinkRevisionsToolStripMenuItem.Click
        Try
            ModuleAttachments.hyperlinkRevisionsToSubtopics()
        Catch ex As Exception
            ModuleError.dealWithError(ex)
        End Try
    End Sub

    Private Sub AttachHyperlinkedDocumentToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AttachHyperlinkedDocumentToolStripMenuItem.Click
        Try
            ModuleAttachments.attachStandardLinkedDocument()
        Catch ex As Exception
            ModuleError.dealWithError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' E-mails the holder of the checked-out document, at the checkedOutEmail in its catalogue.
    ''' </summary>
    Private Sub llEmailUser_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llEmailUser.LinkClicked
        Try
            Dim tpc As Mindjet.MindManager.Interop.Topic = Connect.applicationObject.ActiveDocument.Selection.PrimaryTopic
            ' FileInfo.Name drops the directory, so catalogues are keyed by file name alone. For
            ' example, a link to C:\Work\Plan.docx is looked up at sfPath\Document
            ' History\Plan.docx\Plan.docx.xml.
            Dim fileName As String = New IO.FileInfo(tpc.Hyperlink.Address.ToString).Name
            Dim xmlDoc As New Xml.XmlDocument
            ' With no resolver set, Load fetches no external resource, such as a DTD, that the
            ' catalogue file refers to.
            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(Connect.sfPath & "\Document History\" & fileName & "\" & fileName & ".xml")
            ' The checkedOutEmail value is placed after "mailto:" as stored. If the Settings node
            ' or its attribute is missing, the lookup throws before any mail client opens, and the
            ' catch reports the error.
            System.Diagnostics.Process.Start("mailto:" & xmlDoc.SelectSingleNode("/Document/Settings").Attributes("checkedOutEmail").Value)
        Catch ex As Exception
            ModuleError.dealWithError(ex)
        End Try
    End Sub

End Class
End Namespace
