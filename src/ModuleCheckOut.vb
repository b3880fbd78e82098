' Checks out the document hyperlinked from the selected map topic. A relabelled check-in dialog
' collects exclusivity and an optional comment. The code then stops if the file is open elsewhere
' and requires a folder named after the file under Document History. It swaps the topic's draft or
' approved strip for a checked-out one and rewrites the hidden XML catalogue in that folder. The
' file is copied into that folder as the current revision, into Checked Out Documents as a working
' copy, and beside itself with a .chkOut suffix; the original is deleted and the task pane buttons
' are set for a checked-out document.
Namespace OPTiDocs
Module ModuleCheckOut
    Sub Main()
        ' rdbtnChecked and exclusivity hold the same choice in two forms: the Boolean feeds the
        ' checkOutExclusive attribute, the string goes into the log text. Both start
        ' non-exclusive, which also holds if the user confirms with neither option button checked.
        Dim rdbtnChecked As Boolean = False
        Dim exclusivity As String = "Off"
        Dim app As Mindjet.MindManager.Interop.Application
        Dim doc As Mindjet.MindManager.Interop.Document
        Dim tpc As Mindjet.MindManager.Interop.Topic
        Dim sComment As String = ""

        ' All later steps act on the primary topic of the active map's selection, read once here
        ' before the dialog opens.
        app = Connect.applicationObject
        doc = app.ActiveDocument
        tpc = doc.Selection.PrimaryTopic

        Dim frmChkIn As New frmCheckIn

        ' The check-in dialog is reused by relabelling it: rbDraft becomes the non-exclusive
        ' choice and rbApproved the exclusive one, so the button names do not match their meaning
        ' here.
        frmChkIn.GroupBox1.Text = "Select Document Check Out Options"
        frmChkIn.Label1.Text = "Choose whether this check out is exclusive to you." + vbNewLine + "(Only you can check the document back in)"
        frmChkIn.rbDraft.Text = "Non-exclusive"
        frmChkIn.rbApproved.Text = "Exclusive"


        ' Cancelling leaves map, files and catalogue untouched. An empty comment box leaves
        ' sComment empty, which puts a blank line into the log entry.
        If frmChkIn.ShowDialog = DialogResult.OK Then
            If frmChkIn.rbApproved.Checked Then
                rdbtnChecked = True
                exclusivity = "On"
                If frmChkIn.txbComments.Text <> "" Then
                    sComment = frmChkIn.txbComments.Text
                End If
            ElseIf frmChkIn.rbDraft.Checked Then
                rdbtnChecked = False
                exclusivity = "Off"
                If frmChkIn.txbComments.Text <> "" Then
                    sComment = frmChkIn.txbComments.Text
                End If
            End If
            frmChkIn.Dispose()
        Else
            sComment = ""
            frmChkIn.Dispose()
            Exit Sub
        End If
       
            Try


                Dim hlk As Mindjet.MindManager.Interop.Hyperlink = tpc.Hyperlink

                hlk.Absolute = True

                Dim hlkAddressPath As New System.IO.FileInfo(hlk.Address.ToString)

                ' isFileOpen tries an exclusive open; if another process holds the file, the
                ' check-out stops before anything has changed.
                If ModuleFileUseCheck.isFileOpen(hlkAddressPath.FullName) = True Then
                    MsgBox("This file is currently open")
                    hlk = Nothing
                    Exit Sub
                End If

                ' Clears read-only and hidden flags on the document so the copies and the final
                ' File.Delete, which refuses a read-only file, can go ahead.
                System.IO.File.SetAttributes(hlkAddressPath.FullName, IO.FileAttributes.Normal)

                ' The history folder is found by file name alone: for ...\Plan.docx it is
                ' sfPath\Document History\Plan.docx, so the document's own folder plays no part.
                If System.IO.Directory.Exists(Connect.sfPath + "\Document History\" + hlkAddressPath.Name) Then

                    ' The copy to Checked Out Documents below does not overwrite, so a working copy
                    ' already there stops the check-out here, before the strip or catalogue change.
                    If System.IO.File.Exists(Connect.sfPath + "\Checked Out Documents\" + hlkAddressPath.Name) Then Throw New System.IO.IOException("A working copy of " + hlkAddressPath.Name + " is already in Checked Out Documents.")

                    ' At most one of csDraft and csApproved is removed, draft tested first, before
                    ' csCheckedOut is passed to Connect.addCS.
                    If tpc.ContainsControlStripType("csDraft") Then
                        tpc.RemoveControlStripType("csDraft")
                    ElseIf tpc.ContainsControlStripType("csApproved") Then
                        tpc.RemoveControlStripType("csApproved")
                    End If

                    Connect.addCS(tpc, "csCheckedOut")


                    Dim xmlPath As String
                    xmlPath = Connect.sfPath + "\Document History\" + hlkAddressPath.Name + "\" + hlkAddressPath.Name + ".xml"
                    ' The catalogue is kept hidden between uses; clearing the flag lets Save
                    ' overwrite it, and it is hidden again right after saving.
                    System.IO.File.SetAttributes(xmlPath, IO.FileAttributes.Normal)
                    Dim xmlDoc As System.Xml.XmlDocument
                    xmlDoc = New System.Xml.XmlDocument()
                    xmlDoc.XmlResolver = Nothing

                    xmlDoc.Load(xmlPath)

                    Dim root As System.Xml.XmlNode = xmlDoc.SelectSingleNode("/Document/Settings")
                    Dim Revision As String = root.Attributes("CurrentRevision").Value

                    ' Status 0 is the value ModuleEvents maps back to csCheckedOut on the next
                    ' selection (1 gives csDraft, 2 gives csApproved).
                    root.Attributes("Status").Value = "0"

                    Dim ChangeLog As String = root.Attributes("Log").Value

                    ' The new entry goes in front of the old log, so the newest reads first, for
                    ' example: date, Checked out by <user>, Exclusivity = On, the comment, a blank
                    ' line, then the earlier log.
                    root.Attributes("Log").Value = Date.Now + vbNewLine + "Checked out by " + app.Options.UserName.ToString + vbNewLine + "Exclusivity = " + exclusivity + vbNewLine + sComment + vbNewLine + vbNewLine + ChangeLog

                    If rdbtnChecked = True Then
                        root.Attributes("checkOutExclusive").Value = "True"
                    ElseIf rdbtnChecked = False Then
                        root.Attributes("checkOutExclusive").Value = "False"
                    End If

                    ' Looking up a missing attribute returns Nothing, so checkedOutEmail is
                    ' created on first check-out so that the assignment below has an attribute to
                    ' set; checkOutExclusive and checkedOutBy must already exist.
                    Dim Email As Xml.XmlAttribute
                    Email = xmlDoc.CreateAttribute("checkedOutEmail")
                    If root.Attributes("checkedOutEmail") Is Nothing Then
                        root.Attributes.Append(Email)
                        root.Attributes("checkedOutEmail").Value = ""
                    End If

                    ' checkedOutBy is what ModuleEvents compares with the current user name when
                    ' an exclusive check-out is selected.
                    root.Attributes("checkedOutBy").Value = app.Options.UserName.ToString()
                    root.Attributes("checkedOutEmail").Value = app.Options.UserEmail.ToString()
                    ' Poll every half second until no process holds the catalogue open, or until
                    ' it has gone, for FileWaitSeconds at most.
                    Dim threadwait As Boolean
                    threadwait = True
                    Dim giveUp As DateTime = Now.AddSeconds(FileWaitSeconds)
                    While threadwait And Now < giveUp
                        System.Threading.Thread.Sleep(500)
                        If Not System.IO.File.Exists(xmlPath) Then
                            threadwait = False
                        ElseIf Not isFileOpen(xmlPath) Then
                            threadwait = False
                        Else
                            threadwait = True
                        End If
                    End While

                    xmlDoc.Save(xmlPath)
                    System.IO.File.SetAttributes(xmlPath, IO.FileAttributes.Hidden)

                    Dim sVersionPath As String
                    sVersionPath = hlkAddressPath.FullName
                    Dim storagefilePath As String
                    ' Example: CurrentRevision 3 and Plan.docx give sfPath\Document
                    ' History\Plan.docx\Rev-3-Plan.docx, a copy of the document as it was before
                    ' check-out.
                    storagefilePath = Connect.sfPath + "\Document History\" + hlkAddressPath.Name + "\Rev-" + Revision + "-" + hlkAddressPath.Name

                    Microsoft.VisualBasic.FileCopy(sVersionPath, storagefilePath)
                    'move file to checked out documents
                    System.IO.File.Copy(sVersionPath, Connect.sfPath + "\Checked Out Documents\" + hlkAddressPath.Name)



                    ' The original is deleted only after the revision copy, the working copy and
                    ' this .chkOut copy all succeed; a copy that throws, for instance because
                    ' Plan.docx.chkOut exists, skips the delete and goes to dealWithError with
                    ' strip and catalogue already changed.
                    System.IO.File.Copy(hlkAddressPath.FullName, hlkAddressPath.FullName + ".chkOut")

                    System.IO.File.Delete(hlkAddressPath.FullName)

                    Connect.frmDMtP.llEmailUser.Visible = True

                    Connect.frmDMtP.llEmailUser.Text = Connect.userName.ToString

                    ' The map is saved so the new strip is kept, unless
                    ' ExternalDocument.IsExternal reports True.
                    If Not app.ActiveDocument.ExternalDocument.IsExternal Then
                        doc.Save()
                    End If
                    ModuleRefreshTaskPane.Main()
                    ' Buttons for a checked-out document: check in and edit on; check out, add and
                    ' remove off.
                    Connect.frmDMtP.tsbtnCheckIn.Enabled = True
                    Connect.frmDMtP.tsbtnCheckOut.Enabled = False

                    Connect.frmDMtP.tsbtnEditDocument.Enabled = True
                    Connect.frmDMtP.tsbtnAddDocument.Enabled = False
                    Connect.frmDMtP.tsbtnRemoveDocument.Enabled = False


                Else
                    ' Reached when no history folder matches the file name; only the document's
                    ' attributes have been reset by then.
                    Dim frmHalt As New frmProcessHalted
                    frmHalt.GroupBox1.Text = "Process Stopped"
                    frmHalt.Label1.Text = "There is a problem with the location of this document in the Document History Folder." + vbNewLine + vbNewLine + _
                        "Please check that the document is under OPTi-Docs™ control and is listed in the Document History Folder."
                    frmHalt.ShowDialog()
                    frmHalt.Dispose()
                    Exit Sub
                End If

                ModuleChangeLog.update()
                ModuleRefreshTaskPane.Main()

            Catch ex As Exception
                ' Steps completed before an exception are not rolled back.
                dealWithError(ex)
            End Try

        

    End Sub

 
End Module
End Namespace
