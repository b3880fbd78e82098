Namespace OPTiDocs
Module ModuleHistoryConnection

    ''' <summary>
    ''' Sets the buttons for a controlled topic with reachable storage. Checked-out topics can be
    ''' checked in or edited; others can be checked out or removed.
    ''' </summary>
    Sub ConnectedWithCS()


        Dim app As Mindjet.MindManager.Interop.Application
        Dim doc As Mindjet.MindManager.Interop.Document


        app = connect.applicationObject
        doc = app.ActiveDocument

        ' Adding is never offered for a topic that is already controlled.
        connect.frmDMtP.tsbtnAddDocument.Enabled = False
        connect.frmDMtP.HyperlinkRevisionsToolStripMenuItem.Enabled = True
        connect.frmDMtP.AttachRevisionsToolStripMenuItem.Enabled = True
        connect.frmDMtP.ShowDocumentHistoryFolderToolStripMenuItem.Enabled = True
        connect.frmDMtP.ViewCheckedOutDocumentsToolStripMenuItem.Enabled = True
        connect.frmDMtP.btnEditStorageLimit.Enabled = True

        If doc.Selection.PrimaryTopic.ContainsControlStripType("csCheckedOut") Then

            connect.frmDMtP.tsbtnCheckIn.Enabled = True
            connect.frmDMtP.tsbtnCheckOut.Enabled = False

            connect.frmDMtP.tsbtnEditDocument.Enabled = True
            connect.frmDMtP.tsbtnRemoveDocument.Enabled = False
        Else

            connect.frmDMtP.tsbtnCheckIn.Enabled = False
            connect.frmDMtP.tsbtnCheckOut.Enabled = True

            connect.frmDMtP.tsbtnEditDocument.Enabled = False
            connect.frmDMtP.tsbtnRemoveDocument.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Plain topic with reachable storage: only adding and the folder views are enabled.
    ''' </summary>
    Sub ConnectedWithoutCS()


        connect.frmDMtP.tsbtnAddDocument.Enabled = True
        connect.frmDMtP.tsbtnCheckIn.Enabled = False
        connect.frmDMtP.tsbtnCheckOut.Enabled = False

        connect.frmDMtP.tsbtnEditDocument.Enabled = False
        connect.frmDMtP.tsbtnRemoveDocument.Enabled = False
        connect.frmDMtP.HyperlinkRevisionsToolStripMenuItem.Enabled = False
        connect.frmDMtP.AttachRevisionsToolStripMenuItem.Enabled = False
        connect.frmDMtP.ShowDocumentHistoryFolderToolStripMenuItem.Enabled = True
        connect.frmDMtP.ViewCheckedOutDocumentsToolStripMenuItem.Enabled = True
        connect.frmDMtP.btnEditStorageLimit.Enabled = True

        ModuleRefreshTaskPane.Main()

    End Sub

    ''' <summary>
    ''' Storage is unreachable, so every action is off and the indicator shows Disconnect.
    ''' </summary>
    Sub disconnected()
        connect.frmDMtP.tsbtnAddDocument.Enabled = False
        connect.frmDMtP.tsbtnCheckIn.Enabled = False
        connect.frmDMtP.tsbtnCheckOut.Enabled = False

        connect.frmDMtP.tsbtnEditDocument.Enabled = False
        connect.frmDMtP.tsbtnRemoveDocument.Enabled = False
        connect.frmDMtP.HyperlinkRevisionsToolStripMenuItem.Enabled = False
        connect.frmDMtP.AttachRevisionsToolStripMenuItem.Enabled = False
        connect.frmDMtP.ShowDocumentHistoryFolderToolStripMenuItem.Enabled = False
        connect.frmDMtP.ViewCheckedOutDocumentsToolStripMenuItem.Enabled = False
        connect.frmDMtP.btnEditStorageLimit.Enabled = False
        connect.frmDMtP.tsDocumentHistoryFolderIndicator.Image = My.Resources.Resources.Disconnect


        ModuleRefreshTaskPane.Main()
    End Sub
End Module
End Namespace
