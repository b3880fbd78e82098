' Checks a document back in from the Checked Out Documents folder under Connect.sfPath. Main asks
' for the new status and comments. If a same-named copy exists there, it compares that copy with
' the .chkOut copy beside the linked file and asks for confirmation when
' ModuleCompareFiles.CompareFiles returns True. It then updates the catalogue XML (status code,
' revision number, log, cleared checkout fields), copies the checked-out file to the linked path,
' deletes both working copies, and updates the topic's strips and the task-pane toolbar. The two
' comparison branches run the same steps and differ only in the user name they log.
Imports System.IO

Namespace OPTiDocs
Module ModuleCheckIn
    Sub Main()
        Dim newStatus As String = "Draft"
        Dim app As Mindjet.MindManager.Interop.Application = Connect.applicationObject
        Dim doc As Mindjet.MindManager.Interop.Document = app.ActiveDocument
        Dim t As Mindjet.MindManager.Interop.Topic = doc.Selection.PrimaryTopic
        ' Stays empty when the box is blank, so the log entry then has an empty comments line.
        Dim comments As String = ""

        Dim stat As New frmCheckIn


        ' Cancel returns before anything is read or changed; OK with neither option checked keeps
        ' Draft and drops any comments.
        If stat.ShowDialog = DialogResult.OK Then

            If stat.rbApproved.Checked = True Then

                newStatus = "Approved"

                If stat.txbComments.Text <> "" Then
                    comments = stat.txbComments.Text
                End If

            ElseIf stat.rbDraft.Checked = True Then

                newStatus = "Draft"
                If stat.txbComments.Text <> "" Then
                    comments = stat.txbComments.Text
                End If

            End If
            stat.Dispose()
        Else

            comments = ""

            stat.Dispose()
            Exit Sub
        End If

        Try
            '-----------Find XML in Checked Out Folder
            Dim link As Mindjet.MindManager.Interop.Hyperlink = t.Hyperlink
            link.Absolute = True

            Dim fileInfo As IO.FileInfo
            fileInfo = New FileInfo(link.Address.ToString)

            ' Keyed on the bare file name, like the Document History folder; without this copy the
            ' dialog below stops the check-in.
            If File.Exists(Connect.sfPath & "\Checked Out Documents\" & fileInfo.Name) Then
                Dim currentV As String = Connect.sfPath & "\Checked Out Documents\" & fileInfo.Name
                ' The .chkOut copy sits next to the linked file, named by its full path plus the
                ' suffix.
                Dim originalV As String = fileInfo.FullName & ".chkOut"

                Dim compareAnsw As Boolean = ModuleCompareFiles.CompareFiles(currentV, originalV)
                ' True is handled as unchanged and needs a Yes; any other answer returns with
                ' nothing written.
                If compareAnsw = True Then
                    '--------------------CONFIRM CHECKIN FOR UNCHANGED DOCUMENT-------------------
                    Dim noChangeConfirm = New frmYesNo
                    noChangeConfirm.GroupBox1.Text = "Please confirm check in"
                    noChangeConfirm.Label1.Text = "The current document does not appear to have changed." & vbNewLine & vbNewLine & _
                                                    "Do you still wish to check the document in?"

                    If noChangeConfirm.ShowDialog = Windows.Forms.DialogResult.Yes Then

                        Dim xmlPath As String = Connect.sfPath & "\Document History\" & fileInfo.Name & "\" & fileInfo.Name & ".xml"

                        File.SetAttributes(xmlPath, FileAttributes.Normal)

                        Dim xmlDoc As New Xml.XmlDocument
                        xmlDoc.XmlResolver = Nothing
                        xmlDoc.Load(xmlPath)

                        Dim settings As Xml.XmlNode
                        settings = xmlDoc.SelectSingleNode("/Document/Settings")
                        ' Implicit string-to-Integer conversion; a non-numeric CurrentRevision
                        ' throws into the catch before the catalogue is saved.
                        Dim currentVersion As Integer = settings.Attributes("CurrentRevision").Value

                        If newStatus = "Draft" Then

                            settings.Attributes("Status").Value = "1"

                        ElseIf newStatus = "Approved" Then

                            settings.Attributes("Status").Value = "2"

                        End If

                        ' CurrentRevision 3 becomes 4; Add sets it to 0, so the first check-in
                        ' writes 1.
                        currentVersion += 1
                        settings.Attributes("CurrentRevision").Value = currentVersion.ToString

                        Dim lastLog As String = settings.Attributes("Log").Value
                        ' The new entry goes in front: a Log of "A" becomes the time, the status
                        ' line, the comments, a blank line, then "A".
                        settings.Attributes("Log").Value = DateTime.Now & vbNewLine & newStatus & " checked in by " & app.Options.UserName.ToString & vbNewLine & _
                                                            comments & vbNewLine & vbNewLine & lastLog

                        ' Created on every run but appended only when Settings lacks it;
                        ' checkedOutBy has no such guard and must already be present.
                        Dim xAttr As Xml.XmlAttribute = xmlDoc.CreateAttribute("checkedOutEmail")
                        If settings.Attributes("checkedOutEmail") Is Nothing Then
                            settings.Attributes.Append(xAttr)
                            settings.Attributes("checkedOutEmail").Value = ""
                        End If

                        settings.Attributes("checkedOutBy").Value = ""
                        settings.Attributes("checkedOutEmail").Value = ""

                        ' The same bounded wait as when adding; the save goes ahead when it ends.
                        Dim giveUp As DateTime = Now.AddSeconds(FileWaitSeconds)
                        Do
                            Threading.Thread.Sleep(500)
                        Loop While (File.Exists(xmlPath) And isFileOpen(xmlPath)) And Now < giveUp

                        xmlDoc.Save(xmlPath)

                        File.SetAttributes(xmlPath, FileAttributes.Hidden)

                        ' No overwrite flag, so the copy succeeds only when no file is at the
                        ' linked path; if it throws, the catalogue above is already saved with the
                        ' new revision.
                        File.Copy(Connect.sfPath & "\Checked Out Documents\" & fileInfo.Name, fileInfo.FullName)
                        File.Delete(fileInfo.FullName & ".chkOut")
                        File.Delete(Connect.sfPath & "\Checked Out Documents\" & fileInfo.Name)
                        ' Restores the read-only state Add leaves a controlled file in;
                        ' SetAttributes replaces every other flag.
                        File.SetAttributes(fileInfo.FullName, FileAttributes.ReadOnly)

                        '---------------------------------------------------------------------

                        ' The checked-out strip goes only now, after the catalogue and the file
                        ' are checked in, so a failure above leaves the topic shown as checked out.
                        If t.ContainsControlStripType("csCheckedOut") = True Then
                            t.RemoveControlStripType("csCheckedOut")

                        End If

                        If newStatus = "Draft" Then
                            Connect.addCS(t, "csDraft")
                        ElseIf newStatus = "Approved" Then
                            Connect.addCS(t, "csApproved")
                        End If

                        ' The email link is hidden because checkedOutEmail is now empty.
                        Connect.frmDMtP.llEmailUser.Visible = False
                        Connect.frmDMtP.llEmailUser.Text = ""

                        ' External maps are not saved here.
                        If app.ActiveDocument.ExternalDocument.IsExternal = False Then
                            doc.Save()
                        End If

                        ModuleRefreshTaskPane.Main()
                        ' After a check-in, check out and remove are enabled; check in, edit and
                        ' add are disabled.
                        Connect.frmDMtP.tsbtnCheckIn.Enabled = False
                        Connect.frmDMtP.tsbtnCheckOut.Enabled = True
                        Connect.frmDMtP.tsbtnEditDocument.Enabled = False
                        Connect.frmDMtP.tsbtnAddDocument.Enabled = False
                        Connect.frmDMtP.tsbtnRemoveDocument.Enabled = True

                    Else
                        ' Declining leaves the catalogue, both copies and the topic untouched, and
                        ' skips update and the refresh below.
                        Exit Sub
                    End If

                Else
                    ' Changed file: the same steps as the confirmed branch, except that the log
                    ' names Connect.userName instead of app.Options.UserName.
                    Dim xmlPath As String = Connect.sfPath & "\Document History\" & fileInfo.Name & "\" & fileInfo.Name & ".xml"

                    File.SetAttributes(xmlPath, FileAttributes.Normal)

                    Dim xmlDoc As New Xml.XmlDocument
                    xmlDoc.XmlResolver = Nothing
                    xmlDoc.Load(xmlPath)

                    Dim settings As Xml.XmlNode
                    settings = xmlDoc.SelectSingleNode("/Document/Settings")
                    Dim currentVersion As Integer = settings.Attributes("CurrentRevision").Value

                    If newStatus = "Draft" Then

                        settings.Attributes("Status").Value = "1"

                    ElseIf newStatus = "Approved" Then

                        settings.Attributes("Status").Value = "2"

                    End If

                    currentVersion += 1
                    settings.Attributes("CurrentRevision").Value = currentVersion.ToString

                    Dim lastLog As String = settings.Attributes("Log").Value
                    settings.Attributes("Log").Value = DateTime.Now & vbNewLine & newStatus & " checked in by " & Connect.userName.ToString & vbNewLine & _
                                                        comments & vbNewLine & vbNewLine & lastLog

                    Dim xAttr As Xml.XmlAttribute = xmlDoc.CreateAttribute("checkedOutEmail")
                    If settings.Attributes("checkedOutEmail") Is Nothing Then
                        settings.Attributes.Append(xAttr)
                        settings.Attributes("checkedOutEmail").Value = ""
                    End If

                    settings.Attributes("checkedOutBy").Value = ""
                    settings.Attributes("checkedOutEmail").Value = ""

                    Dim giveUp As DateTime = Now.AddSeconds(FileWaitSeconds)
                    Do
                        Threading.Thread.Sleep(500)
                    Loop While (File.Exists(xmlPath) And isFileOpen(xmlPath)) And Now < giveUp

                    xmlDoc.Save(xmlPath)

                    File.SetAttributes(xmlPath, FileAttributes.Hidden)

                    File.Copy(Connect.sfPath & "\Checked Out Documents\" & fileInfo.Name, fileInfo.FullName)
                    File.Delete(fileInfo.FullName & ".chkOut")
                    File.Delete(Connect.sfPath & "\Checked Out Documents\" & fileInfo.Name)
                    File.SetAttributes(fileInfo.FullName, FileAttributes.ReadOnly)

                    '-----------------------------------------------------------------------------

                    If t.ContainsControlStripType("csCheckedOut") = True Then
                        t.RemoveControlStripType("csCheckedOut")

                    End If

                    If newStatus = "Draft" Then
                        Connect.addCS(t, "csDraft")
                    ElseIf newStatus = "Approved" Then
                        Connect.addCS(t, "csApproved")
                    End If

                    Connect.frmDMtP.llEmailUser.Visible = False
                    Connect.frmDMtP.llEmailUser.Text = ""

                    If app.ActiveDocument.ExternalDocument.IsExternal = False Then
                        doc.Save()
                    End If

                    ModuleRefreshTaskPane.Main()
                    Connect.frmDMtP.tsbtnCheckIn.Enabled = False
                    Connect.frmDMtP.tsbtnCheckOut.Enabled = True
                    Connect.frmDMtP.tsbtnEditDocument.Enabled = False
                    Connect.frmDMtP.tsbtnAddDocument.Enabled = False
                    Connect.frmDMtP.tsbtnRemoveDocument.Enabled = True

                End If
            Else
                Dim processHalted As New frmProcessHalted
                processHalted.GroupBox1.Text = "Process Stopped"
                processHalted.Label1.Text = "The selected document does not appear to be checked out." & vbNewLine & vbNewLine & _
                                            "Please check that the document is located in the Checked Out Documents folder."

                processHalted.ShowDialog()
                processHalted.Dispose()
                Exit Sub
            End If

            ' Reached only after a completed check-in; update rewrites the -cLog.txt file with the
            ' new entry, and the pane is refreshed a second time.
            update()
            ModuleRefreshTaskPane.Main()
        Catch ex As Exception
            ' Steps run in order, so an exception leaves every earlier file change in place;
            ' nothing is undone.
            dealWithError(ex)

        End Try

    End Sub

End Module
End Namespace
