' Sets the task pane's buttons and menu items for three states: connected with a status strip on
' the selected topic, connected without one, and disconnected. The states match those ModuleEvents
' sets, but no catalogue is read here, so exclusivity and RevisionPath play no part.
Namespace OPTiDocs
Module ModuleHistoryConnection

    ''' <summary>
    ''' Add is off and the history actions on; the checked-out strip then picks the check-in/edit
    ''' pair or the check-out/remove pair. Unlike the other two, this one does not call
    ''' ModuleRefreshTaskPane.Main.
    ''' </summary>
    Sub ConnectedWithCS()


        Dim app As Mindjet.MindManager.Interop.Application
        Dim doc As Mindjet.MindManager.Interop.Document


        app = Connect.applicationObject
        doc = app.ActiveDocument

        Connect.frmDMtP.tsbtnAddDocument.Enabled = False
        Connect.frmDMtP.HyperlinkRevisionsToolStripMenuItem.Enabled = True
        Connect.frmDMtP.AttachRevisionsToolStripMenuItem.Enabled = True
        Connect.frmDMtP.ShowDocumentHistoryFolderToolStripMenuItem.Enabled = True
        Connect.frmDMtP.ViewCheckedOutDocumentsToolStripMenuItem.Enabled = True
        Connect.frmDMtP.btnEditStorageLimit.Enabled = True

        If doc.Selection.PrimaryTopic.ContainsControlStripType("csCheckedOut") Then

            Connect.frmDMtP.tsbtnCheckIn.Enabled = True
            Connect.frmDMtP.tsbtnCheckOut.Enabled = False

            Connect.frmDMtP.tsbtnEditDocument.Enabled = True
            Connect.frmDMtP.tsbtnRemoveDocument.Enabled = False
        Else

            Connect.frmDMtP.tsbtnCheckIn.Enabled = False
            Connect.frmDMtP.tsbtnCheckOut.Enabled = True

            Connect.frmDMtP.tsbtnEditDocument.Enabled = False
            Connect.frmDMtP.tsbtnRemoveDocument.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Only adding the document is offered; the history-folder and checked-out views stay
    ''' available.
    ''' </summary>
    Sub ConnectedWithoutCS()


        Connect.frmDMtP.tsbtnAddDocument.Enabled = True
        Connect.frmDMtP.tsbtnCheckIn.Enabled = False
        Connect.frmDMtP.tsbtnCheckOut.Enabled = False

        Connect.frmDMtP.tsbtnEditDocument.Enabled = False
        Connect.frmDMtP.tsbtnRemoveDocument.Enabled = False
        Connect.frmDMtP.HyperlinkRevisionsToolStripMenuItem.Enabled = False
        Connect.frmDMtP.AttachRevisionsToolStripMenuItem.Enabled = False
        Connect.frmDMtP.ShowDocumentHistoryFolderToolStripMenuItem.Enabled = True
        Connect.frmDMtP.ViewCheckedOutDocumentsToolStripMenuItem.Enabled = True
        Connect.frmDMtP.btnEditStorageLimit.Enabled = True

        ModuleRefreshTaskPane.Main()

    End Sub

    ''' <summary>
    ''' Everything off and the indicator set to Disconnect, as ModuleEvents does when storage is
    ''' missing.
    ''' </summary>
    Sub disconnected()
        Connect.frmDMtP.tsbtnAddDocument.Enabled = False
        Connect.frmDMtP.tsbtnCheckIn.Enabled = False
        Connect.frmDMtP.tsbtnCheckOut.Enabled = False

        Connect.frmDMtP.tsbtnEditDocument.Enabled = False
        Connect.frmDMtP.tsbtnRemoveDocument.Enabled = False
        Connect.frmDMtP.HyperlinkRevisionsToolStripMenuItem.Enabled = False
        Connect.frmDMtP.AttachRevisionsToolStripMenuItem.Enabled = False
        Connect.frmDMtP.ShowDocumentHistoryFolderToolStripMenuItem.Enabled = False
        Connect.frmDMtP.ViewCheckedOutDocumentsToolStripMenuItem.Enabled = False
        Connect.frmDMtP.btnEditStorageLimit.Enabled = False
        Connect.frmDMtP.tsDocumentHistoryFolderIndicator.Image = My.Resources.Resources.Disconnect


        ModuleRefreshTaskPane.Main()
    End Sub
End Module
End Namespace
