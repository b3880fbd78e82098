' Brings the file hyperlinked from the selected map topic under document control, or re-marks a
' topic whose file already is. Main resolves the topic's link to an absolute path and refuses a
' file reported open or a name already catalogued for another path. Otherwise it makes the file
' read-only, asks for Draft or Approved, and builds a catalogue XML from a template in a per-name
' folder under Connect.sfPath\Document History. A name catalogued for the same path is handed to
' documentAlreadyUnderControl, which takes the stored status instead of asking. Both mark the
' topic through Connect.addCS, save the map unless it is external, and refresh the task pane.
Imports System.IO

Namespace OPTiDocs
Module ModuleAddDocument
    ''' <summary>
    ''' Every Exit Sub inside the Try leaves before the steps after End Try, so a refused add runs
    ''' neither update nor the task-pane refresh; a completed add or a caught exception runs both.
    ''' </summary>
    Public Sub Main()
        ' Only ever changed to Approved, so the Status written later is always 1 or 2.
        Dim newStatus As String = "Draft"
        Dim app As Mindjet.MindManager.Interop.Application = Connect.applicationObject
        Dim doc As Mindjet.MindManager.Interop.Document = app.ActiveDocument
        Dim t As Mindjet.MindManager.Interop.Topic = doc.Selection.PrimaryTopic

        Try

            Dim addAddy As String = Connect.topicHyperlink.ToString

            ' Read before CreateHyperlink can run; the refusal branches depend on this snapshot.
            Dim hadHyperlink As Boolean = t.HasHyperlink
            If t.HasHyperlink = False Then t.CreateHyperlink(addAddy)

            Dim link As Mindjet.MindManager.Interop.Hyperlink
            link = t.Hyperlink
            ' With Absolute set, Address is a full path rather than one relative to the map, so
            ' FileInfo does not resolve it against the process's current directory.
            link.Absolute = True

            Dim fileInfo As FileInfo
            fileInfo = New FileInfo(link.Address.ToString)

            '----Check File Usage------
            If isFileOpen(fileInfo.FullName) = True Then
                Dim accessFile As New frmProcessHalted
                accessFile.GroupBox1.Text = "Target File Open"
                accessFile.Label1.Text = "The file you are trying to add is currently in use." & vbNewLine & vbNewLine & _
                                            "Please close the file and try again."
                accessFile.ShowDialog()
                accessFile.Dispose()
                ' Only a hyperlink made by this call is removed; one the topic had before is kept.
                If Not hadHyperlink Then t.Hyperlink.Delete()
                Exit Sub
            Else
                ' Control is keyed on the bare file name. A catalogue that names another path
                ' belongs to a different file of the same name, which is refused.
                If Directory.Exists(Connect.sfPath & "\Document History\" & fileInfo.Name) = True Then
                    ' The folder name appears twice plus .xml: for Spec.docx this is Document
                    ' History\Spec.docx\Spec.docx.xml under Connect.sfPath.
                    Dim storedXml As String = Connect.sfPath & "\Document History\" & fileInfo.Name & "\" & fileInfo.Name & ".xml"
                    ' A folder without this XML skips the path test and is treated as belonging to
                    ' this file.
                    If File.Exists(storedXml) Then
                        Dim stored As New Xml.XmlDocument
                        stored.XmlResolver = Nothing
                        stored.Load(storedXml)
                        ' Compared ignoring case, so C:\Docs\a.doc and c:\docs\A.DOC count as the
                        ' same file. A Settings node without a Path attribute makes .Value throw
                        ' into the catch.
                        If Not String.Equals(stored.SelectSingleNode("/Document/Settings").Attributes("Path").Value, fileInfo.FullName, StringComparison.OrdinalIgnoreCase) Then
                            Dim nameTaken As New frmProcessHalted
                            nameTaken.GroupBox1.Text = "Document Name Already Controlled"
                            nameTaken.Label1.Text = "Another file with this name is already under OPTi-Docs™ control." & vbNewLine & vbNewLine & _
                                                    "Please rename the file and try again."
                            nameTaken.ShowDialog()
                            nameTaken.Dispose()
                            If Not hadHyperlink Then t.Hyperlink.Delete()
                            Exit Sub
                        End If
                    End If
                    Dim docControl As New frmProcessHalted
                    docControl.GroupBox1.Text = "Document Already Controlled"
                    docControl.Label1.Text = "The file you are trying to add is already under OPTi-Docs™ control. The Topic will be updated."
                    docControl.ShowDialog()
                    docControl.Dispose()

                    ' The topic's link is kept, so the handoff reads the same file path again from
                    ' the topic.
                    documentAlreadyUnderControl()
                    Exit Sub
                End If
            End If

            ' SetAttributes replaces the whole set, so any Hidden or Archive flag the file had is
            ' cleared while it is made read-only.
            File.SetAttributes(fileInfo.FullName, FileAttributes.ReadOnly)

            Dim newDoc As New frmDocumentStatus

            ' Cancel, or OK with neither option checked, leaves Draft.
            If newDoc.ShowDialog = Windows.Forms.DialogResult.OK Then
                If newDoc.rbDraft.Checked = True Then
                    newStatus = "Draft"
                ElseIf newDoc.rbApproved.Checked = True Then
                    newStatus = "Approved"
                End If
                newDoc.Dispose()
            Else
                newDoc.Dispose()
                newStatus = "Draft"
            End If

            '-----------------CREATE NEW DIRECTORY-------------
            Directory.CreateDirectory(Connect.sfPath & "\Document History\" & fileInfo.Name)

            '----------------Create new XML Object------------
            File.Copy(Connect.resPath() & "System\DocumentXML.xml", Connect.sfPath & "\Document History\" & fileInfo.Name & "\" & fileInfo.Name & ".xml")

            Dim xmlPath As String = Connect.sfPath & "\Document History\" & fileInfo.Name & "\" & fileInfo.Name & ".xml"

            ' Normal clears Hidden and ReadOnly so the later Save can overwrite the file; Hidden
            ' is set again after saving.
            File.SetAttributes(xmlPath, FileAttributes.Normal)

            Dim xmlDoc As New Xml.XmlDocument
            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(xmlPath)

            Dim settings As Xml.XmlNode
            settings = xmlDoc.SelectSingleNode("/Document/Settings")

            ' Each assignment goes through .Value on an existing attribute, so the template must
            ' already hold every attribute set here or the call throws.
            settings.Attributes("Name").Value = fileInfo.Name
            settings.Attributes("Size").Value = fileInfo.Length.ToString
            settings.Attributes("Path").Value = fileInfo.FullName
            settings.Attributes("RevisionPath").Value = Connect.frmDMtP.txbDocumentHistoryFolder.Text
            settings.Attributes("LastAccess").Value = fileInfo.LastWriteTime.ToString
            settings.Attributes("Created").Value = fileInfo.CreationTime.ToString
            ' Revisions start at 0; each check-in raises the number by one.
            settings.Attributes("CurrentRevision").Value = "0"

            ' Draft becomes 1 and Approved 2, the codes documentAlreadyUnderControl reads back and
            ' check-in writes.
            If newStatus = "Draft" Then
                settings.Attributes("Status").Value = "1"
            ElseIf newStatus = "Approved" Then
                settings.Attributes("Status").Value = "2"
            End If

            ' First log entry; check-ins put newer entries in front, so the log reads newest
            ' first. The & operator writes DateTime.Now in the current culture's format.
            settings.Attributes("Log").Value = DateTime.Now & vbNewLine & newStatus & " document added by " & Connect.userName.ToString

            ' Always sleeps at least 500 ms, then polls every 500 ms while the file exists and is
            ' reported open, for FileWaitSeconds at most. `And` evaluates both tests every time.
            Dim giveUp As DateTime = Now.AddSeconds(FileWaitSeconds)
            Do
                Threading.Thread.Sleep(500)
            Loop While (File.Exists(xmlPath) And isFileOpen(xmlPath)) And Now < giveUp

            ' The save runs once the wait ends, whether the file was released or the time limit
            ' passed.
            xmlDoc.Save(xmlPath)

            ' Hidden alone, which the attachment and subtopic routines compare for by equality to
            ' leave the XML out.
            File.SetAttributes(xmlPath, FileAttributes.Hidden)

            ' Else covers Approved, the only other value newStatus can hold.
            If newStatus = "Draft" Then
                Connect.addCS(t, "csDraft")
            Else
                Connect.addCS(t, "csApproved")
            End If

            If app.ActiveDocument.ExternalDocument.IsExternal = False Then

                With doc
                    ' FullName equal to Name means no folder part, the case the dialog text treats
                    ' as a map never saved.
                    If .FullName = .Name Then
                        Dim saveWarning As New frmProcessHalted
                        saveWarning.GroupBox1.Text = "Current Map not Saved"
                        saveWarning.Label1.Text = "The current map has not been saved yet." & vbNewLine & vbNewLine & _
                                                    "OPTi-Docs™ will now prompt you to save the map."

                        ' Both results save, so the dialog only informs; the map is saved once
                        ' more after the With block either way.
                        If saveWarning.ShowDialog = Windows.Forms.DialogResult.OK Then
                            doc.Save()
                        Else
                            doc.Save()
                        End If
                        saveWarning.Dispose()
                    End If
                End With
                doc.Save()
            End If

        Catch ex As Exception
            ' Unlike documentAlreadyUnderControl, a failure here is also shown in full through
            ' MsgBox.
            dealWithError(ex)
            MsgBox(ex.ToString)
        End Try

        t = doc.Selection.PrimaryTopic
        ' update copies the catalogue's Log attribute into the -cLog.txt file, so the entry
        ' written above appears there.
        update()
        Connect.frmDMtP.GroupBox1.Visible = True
        ModuleRefreshTaskPane.Main()

    End Sub

    ''' <summary>
    ''' Re-marks a topic whose file already has a catalogue: the status strip comes from the stored
    ''' Status code rather than a dialog, and the catalogue is saved back with no values changed.
    ''' </summary>
    Public Sub documentAlreadyUnderControl()
        Dim app As Mindjet.MindManager.Interop.Application = Connect.applicationObject
        Dim doc As Mindjet.MindManager.Interop.Document = app.ActiveDocument
        Dim t As Mindjet.MindManager.Interop.Topic = doc.Selection.PrimaryTopic

        Try
            Dim addAddy As String = Connect.topicHyperlink.ToString
            ' The link that Main kept and checked stays; Connect.topicHyperlink is used only when
            ' the topic has none.
            If t.HasHyperlink = False Then t.CreateHyperlink(addAddy)

            Dim link As Mindjet.MindManager.Interop.Hyperlink
            link = t.Hyperlink
            link.Absolute = True

            Dim fileInfo As FileInfo
            fileInfo = New FileInfo(link.Address.ToString)

            Dim xmlPath As String = Connect.sfPath & "\Document History\" & fileInfo.Name & "\" & fileInfo.Name & ".xml"

            File.SetAttributes(xmlPath, FileAttributes.Normal)

            Dim xmlDoc As New Xml.XmlDocument
            xmlDoc.XmlResolver = Nothing

            xmlDoc.Load(xmlPath)

            Dim settings As Xml.XmlNode
            settings = xmlDoc.SelectSingleNode("/Document/Settings")

            ' A Status other than 1 or 2 adds no strip.
            Dim docStatus As String = settings.Attributes("Status").Value

            If docStatus = "1" Then
                Connect.addCS(t, "csDraft")
            ElseIf docStatus = "2" Then
                Connect.addCS(t, "csApproved")
            End If

            Dim giveUp As DateTime = Now.AddSeconds(FileWaitSeconds)
            Do
                Threading.Thread.Sleep(500)
            Loop While (File.Exists(xmlPath) And isFileOpen(xmlPath)) And Now < giveUp

            ' Reloaded, so that what another program wrote while this waited is kept.
            If File.Exists(xmlPath) Then xmlDoc.Load(xmlPath)
            ' Nothing is edited, so this save only rewrites what was just loaded.
            xmlDoc.Save(xmlPath)

            File.SetAttributes(xmlPath, FileAttributes.Hidden)

            If app.ActiveDocument.ExternalDocument.IsExternal = False Then

                With doc
                    If .FullName = .Name Then
                        Dim saveWarning As New frmProcessHalted
                        saveWarning.GroupBox1.Text = "Current Map not Saved"
                        saveWarning.Label1.Text = "The current map has not been saved yet." & vbNewLine & vbNewLine & _
                                                    "OPTi-Docs™ will now prompt you to save the map."

                        If saveWarning.ShowDialog = Windows.Forms.DialogResult.OK Then
                            doc.Save()
                        Else
                            doc.Save()
                        End If
                        saveWarning.Dispose()
                    End If
                End With
                doc.Save()
            End If


        Catch ex As Exception
            ' The catch does not leave the method, so the task pane below is refreshed after a
            ' failure too.
            dealWithError(ex)

        End Try

        '----------------Refresh Task Pane ----------------
        ModuleRefreshTaskPane.Main()


    End Sub

End Module
End Namespace
