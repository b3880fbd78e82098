' Keeps the task pane in step with the selection in the active map. EventInit registers a document
' event whose Fire handler sorts the selection into three cases: not a topic, a topic carrying a
' checked-out, draft or approved strip, or a topic without one. Each case sets the pane's group
' box, buttons and menu items, and the two topic cases end with ModuleRefreshTaskPane.Main. For
' stripped topics the hidden XML catalogue under Document History is read, the strip is reset from
' its Status, and check-in rights follow checkOutExclusive and checkedOutBy. EventDeInit disables
' the event.
Imports Mindjet.MindManager.Interop

Namespace OPTiDocs
Module ModuleEvents

    ''' <summary>
    ''' WithEvents routes this object's Fire to the handler below; the field is Nothing until
    ''' EventInit succeeds and again after EventDeInit.
    ''' </summary>
    Private WithEvents m_EventSelectionChanged As Mindjet.MindManager.Interop.Event

    Friend Sub EventInit()
        Try
            Dim EventFlag As Integer
            EventFlag = 2048

            ' Any failure while registering is swallowed, leaving the field Nothing, so no Fire
            ' reaches the handler.
            m_EventSelectionChanged = Connect.applicationObject.Events.AddDocumentEvent(EventFlag, False, True, Nothing)

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Every exception inside the Try, including those from the helper methods it calls, is shown
    ''' through dealWithError.
    ''' </summary>
    Private Sub m_EventSelectionChanged_Fire(ByVal eventFlag As Integer, ByVal time As Mindjet.MindManager.Interop.MmEventTime, ByVal pSource As Object, ByRef pExtra As Object) _
        Handles m_EventSelectionChanged.Fire

        Dim doc As Mindjet.MindManager.Interop.Document

        ' Called outside the Try; f_ObjectToDocument catches its own cast failure and returns
        ' Nothing.
        doc = f_ObjectToDocument(pSource)
        Try

            ' A source that is not a document, or an empty selection, leaves the pane as it was.
            If doc Is Nothing = False Then

                If Not doc.Selection.IsEmpty Then
                    ' A non-topic selection is handled before any strip test; a topic with any of
                    ' the three strips gets the full catalogue-based refresh.
                    If Not doc.Selection.PrimaryObject.Type = Mindjet.MindManager.Interop.MmDocumentObjectType.mmDocumentObjectTypeTopic Then
                        selectionIsNotTopic()
                    ElseIf doc.Selection.PrimaryTopic.ContainsControlStripType("csCheckedOut") Or doc.Selection.PrimaryTopic.ContainsControlStripType("csDraft") Or doc.Selection.PrimaryTopic.ContainsControlStripType("csApproved") Then
                        selectionContainsControlStrip()
                    Else
                        SelectionDoesNotContainControlStrip()

                    End If

                End If

            End If
        Catch ex As Exception
            dealWithError(ex)
        End Try

        doc = Nothing

    End Sub

    ''' <summary>
    ''' o_Object has no declared type, so it is an Object; assigning it to a Document variable is a
    ''' late-bound cast that throws for other objects, which the Catch turns into Nothing.
    ''' </summary>
    Friend Function f_ObjectToDocument(ByRef o_Object) As Mindjet.MindManager.Interop.Document

        Dim l_Document As Mindjet.MindManager.Interop.Document = Nothing

        If Not o_Object Is Nothing Then
            Try
                l_Document = o_Object
            Catch ex As Exception
                l_Document = Nothing
            End Try
        End If

        Return l_Document

    End Function

    ''' <summary>
    ''' Disables the event and clears the module field itself, because p_DestroyEvent takes it
    ''' ByRef; a second call finds Nothing and does nothing.
    ''' </summary>
    Friend Sub EventDeInit()

        p_DestroyEvent(m_EventSelectionChanged)


    End Sub

    Private Sub p_DestroyEvent(ByRef m_Event As Mindjet.MindManager.Interop.Event)

        If Not m_Event Is Nothing Then

            m_Event.Enabled = False
            m_Event = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Only hides the group box; buttons keep whatever state the previous selection left.
    ''' </summary>
    Private Sub selectionIsNotTopic()


        Connect.frmDMtP.GroupBox1.Visible = False

    End Sub

    ''' <summary>
    ''' A missing catalogue attribute yields Nothing and the following .Value throws; that reaches
    ''' the Fire handler's Catch with the pane only partly updated.
    ''' </summary>
    Private Sub selectionContainsControlStrip()

        Connect.frmDMtP.GroupBox1.Visible = True

        Dim app As Mindjet.MindManager.Interop.Application
        Dim doc As Mindjet.MindManager.Interop.Document


        app = Connect.applicationObject
        doc = app.ActiveDocument

        ' Without storage under Connect.sfPath every action is disabled and no catalogue is read.
        If storageExists(Connect.sfPath) Then


            Dim hlk As Mindjet.MindManager.Interop.Hyperlink = doc.Selection.PrimaryTopic.Hyperlink

            hlk.Absolute = True

            Dim hlkAddress As String = hlk.Address.ToString


            ' Indicator and icon set depend on whether the hyperlinked file still exists;
            ' check-out deletes that file, so a checked-out topic normally gets Disconnect and
            ' OPTiDCSIconRedX.
            If (System.IO.File.Exists(hlkAddress)) Then
                Connect.frmDMtP.tsDocumentHistoryFolderIndicator.Image = My.Resources.Resources.Connect
                If doc.Selection.PrimaryTopic.ContainsControlStripType("csCheckedOut") Then

                    Connect.frmDMtP.PictureBox1.Image = My.Resources.Resources.OPTiDCSIconRedx64
                ElseIf doc.Selection.PrimaryTopic.ContainsControlStripType("csDraft") Then

                    Connect.frmDMtP.PictureBox1.Image = My.Resources.Resources.OPTiDCSIconAmberx64

                ElseIf doc.Selection.PrimaryTopic.ContainsControlStripType("csApproved") Then
                    Connect.frmDMtP.PictureBox1.Image = My.Resources.Resources.OPTiDCSIconGreenx64

        
                End If
            ElseIf (System.IO.File.Exists(hlkAddress) = False) Then

                Connect.frmDMtP.tsDocumentHistoryFolderIndicator.Image = My.Resources.Resources.Disconnect

                If doc.Selection.PrimaryTopic.ContainsControlStripType("csCheckedOut") Then

                    Connect.frmDMtP.PictureBox1.Image = My.Resources.Resources.OPTiDCSIconRedX
                ElseIf doc.Selection.PrimaryTopic.ContainsControlStripType("csDraft") Then

                    Connect.frmDMtP.PictureBox1.Image = My.Resources.Resources.OPTiDCSIconAmberX

                ElseIf doc.Selection.PrimaryTopic.ContainsControlStripType("csApproved") Then

                    Connect.frmDMtP.PictureBox1.Image = My.Resources.Resources.OPTiDCSIconGreenX


                End If

            End If

        
            Dim hlkAddressPath As New System.IO.FileInfo(hlk.Address.ToString)
            Dim CheckOutExclusive As Boolean = False
            Dim checkedOutBY As String
            Dim xmlPath As String
            ' Example: a hyperlink to ...\Plan.docx gives sfPath\Document
            ' History\Plan.docx\Plan.docx.xml, the catalogue ModuleCheckOut writes.
            xmlPath = Connect.sfPath + "\Document History\" + hlkAddressPath.Name + "\" + hlkAddressPath.Name + ".xml"
            If System.IO.File.Exists(xmlPath) Then
                ' The hidden flag is cleared so the Save further down can overwrite the file, and
                ' set again after saving.
                System.IO.File.SetAttributes(xmlPath, IO.FileAttributes.Normal)
                Dim xmlDoc As System.Xml.XmlDocument
                xmlDoc = New System.Xml.XmlDocument()
                xmlDoc.XmlResolver = Nothing
                xmlDoc.Load(xmlPath)

                Dim root As System.Xml.XmlNode = xmlDoc.SelectSingleNode("/Document/Settings")


                ' The strip is rebuilt from the catalogue: the first of the three strips found is
                ' removed, then Status picks the new one, so a Status other than 0, 1 or 2 leaves
                ' the topic with no strip.
                Dim hlktpc As Mindjet.MindManager.Interop.Topic = doc.Selection.PrimaryTopic
                If hlktpc.ContainsControlStripType("csCheckedOut") Then
                    hlktpc.RemoveControlStripType("csCheckedOut")
                ElseIf hlktpc.ContainsControlStripType("csDraft") Then
                    hlktpc.RemoveControlStripType("csDraft")
                ElseIf hlktpc.ContainsControlStripType("csApproved") Then
                    hlktpc.RemoveControlStripType("csApproved")
                End If

                If root.Attributes("Status").Value = "1" Then
                    Connect.addCS(hlktpc, "csDraft")
                ElseIf root.Attributes("Status").Value = "2" Then
                    Connect.addCS(hlktpc, "csApproved")
                ElseIf root.Attributes("Status").Value = "0" Then
                    Connect.addCS(hlktpc, "csCheckedOut")
                End If

                ' A value other than True or False leaves CheckOutExclusive False, so the
                ' check-out is treated as open to every user.
                If root.Attributes("checkOutExclusive").Value = "True" Then

                    CheckOutExclusive = True
                ElseIf root.Attributes("checkOutExclusive").Value = "False" Then
                    CheckOutExclusive = False
                End If

                checkedOutBY = root.Attributes("checkedOutBy").Value

                ' Document actions are enabled only when the catalogue's RevisionPath equals the
                ' folder shown in txbDocumentHistoryFolder, compared as strings; otherwise
                ' everything is disabled below.
                If xmlDoc.SelectSingleNode("/Document/Settings").Attributes("RevisionPath").Value = Connect.frmDMtP.txbDocumentHistoryFolder.Text Then
                    Connect.frmDMtP.tsbtnAddDocument.Enabled = False
                    Connect.frmDMtP.HyperlinkRevisionsToolStripMenuItem.Enabled = True
                    Connect.frmDMtP.AttachRevisionsToolStripMenuItem.Enabled = True
                    Connect.frmDMtP.ShowDocumentHistoryFolderToolStripMenuItem.Enabled = True
                    Connect.frmDMtP.ViewCheckedOutDocumentsToolStripMenuItem.Enabled = True
                    Connect.frmDMtP.btnEditStorageLimit.Enabled = True

                    If doc.Selection.PrimaryTopic.ContainsControlStripType("csCheckedOut") Then
                        Connect.frmDMtP.tsbtnCheckOut.Enabled = False
                        Connect.frmDMtP.tsbtnRemoveDocument.Enabled = False

                        ' Exclusive check-outs allow check-in and edit only for the user named in
                        ' checkedOutBy; after an exclusive check-out by one user, any other
                        ' MindManager user name sees both buttons disabled.
                        If CheckOutExclusive = True Then

                            If app.Options.UserName.ToString = checkedOutBY Then
                                Connect.frmDMtP.tsbtnCheckIn.Enabled = True
                                Connect.frmDMtP.tsbtnEditDocument.Enabled = True
                            Else
                                Connect.frmDMtP.tsbtnCheckIn.Enabled = False
                                Connect.frmDMtP.tsbtnEditDocument.Enabled = False
                            End If
                        ElseIf CheckOutExclusive = False Then
                            Connect.frmDMtP.tsbtnCheckIn.Enabled = True
                            Connect.frmDMtP.tsbtnEditDocument.Enabled = True

                        End If


                    Else

                        ' Not checked out: only check out and remove are offered.
                        Connect.frmDMtP.tsbtnCheckIn.Enabled = False
                        Connect.frmDMtP.tsbtnCheckOut.Enabled = True

                        Connect.frmDMtP.tsbtnEditDocument.Enabled = False
                        Connect.frmDMtP.tsbtnRemoveDocument.Enabled = True
                    End If
                Else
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
                End If


                ' Wait in 50 ms steps until no process holds the catalogue, for FileWaitSeconds at
                ' most, then reload it, so that what another program wrote meanwhile is kept, write
                ' it back and hide it again.
                Dim threadwait As Boolean
                threadwait = True
                Dim giveUp As DateTime = Now.AddSeconds(FileWaitSeconds)
                While threadwait And Now < giveUp
                    System.Threading.Thread.Sleep(50)
                    If Not System.IO.File.Exists(xmlPath) Then
                        threadwait = False
                    ElseIf Not isFileOpen(xmlPath) Then
                        threadwait = False
                    Else
                        threadwait = True
                    End If
                End While
                If System.IO.File.Exists(xmlPath) Then xmlDoc.Load(xmlPath)
                xmlDoc.Save(xmlPath)
                System.IO.File.SetAttributes(xmlPath, IO.FileAttributes.Hidden)
            Else

                ' No catalogue for this file name: all actions are disabled.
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

            End If

        Else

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
        End If

        ' Runs after every branch of this method, including the fully disabled ones.
        ModuleRefreshTaskPane.Main()

    End Sub

    ''' <summary>
    ''' Topic without a status strip: with storage present, adding it is allowed and the
    ''' history-folder and checked-out views stay available; without storage everything is disabled
    ''' and the indicator shows Disconnect.
    ''' </summary>
    Private Sub SelectionDoesNotContainControlStrip()


        Connect.frmDMtP.GroupBox1.Visible = False

        If storageExists(Connect.sfPath) Then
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
        Else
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
        End If


    End Sub

End Module
End Namespace
