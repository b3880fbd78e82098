Imports System.IO
Imports Mindjet.MindManager.Interop
Imports OPTiDocs

''' <summary>
''' The pane's actions, clicked as a user clicks them, on a started add-in with a storage folder of
''' its own; the dialogs are answered by the test.
''' </summary>
Public Class ActionTests

    ''' <summary>
    ''' Read anew on each use rather than cached, so it follows whatever pane Connect.frmDMtP holds
    ''' after the latest StartAddIn.
    ''' </summary>
    Private Shared ReadOnly Property Pane As frmDMtPane
        Get
            Return Connect.frmDMtP
        End Get
    End Property

    ''' <summary>
    ''' Each file gets a fresh folder of its own, so two files of the same name land at different
    ''' paths, as the twin spec.txt needs. The default text "first" is what later assertions compare
    ''' against.
    ''' </summary>
    Private Shared Function NewFile(ByVal name As String, Optional ByVal text As String = "first") As String
        Dim file As String = Path.Combine(NewFolder(), name)
        IO.File.WriteAllText(file, text)
        Return file
    End Function

    ''' <summary>A new subtopic linked to the file, selected.</summary>
    Private Shared Function LinkedTopic(ByVal app As Application, ByVal file As String) As Topic
        Dim t As Topic = app.ActiveDocument.CentralTopic.AddSubTopic(Path.GetFileName(file))
        ' With Nothing the topic gets no hyperlink, which gives the plain, unlinked topic that
        ' SelectionSetsThePane and AttachTheHyperlinkedDocument need.
        If file IsNot Nothing Then t.CreateHyperlink(file)
        ' Selecting comes last because the pane's buttons and fields follow the selected topic,
        ' and every pane action that follows works on it.
        app.ActiveDocument.SelectTopic(t)
        Return t
    End Function

    ''' <summary>
    ''' Answers frmDocumentStatus by checking exactly one of its two radio buttons and confirming.
    ''' It must be queued with Answer before the click that shows the dialog, because replies are
    ''' taken in order.
    ''' </summary>
    Private Shared Function Status(ByVal approved As Boolean) As Func(Of Form, DialogResult)
        Return Function(f)
                   DirectCast(f, frmDocumentStatus).rbApproved.Checked = approved
                   DirectCast(f, frmDocumentStatus).rbDraft.Checked = Not approved
                   Return DialogResult.OK
               End Function
    End Function

    ''' <summary>Answers frmCheckIn: its second choice (Approved, or Exclusive for a check-out).</summary>
    Private Shared Function Choose(ByVal second As Boolean, Optional ByVal comment As String = "") As Func(Of Form, DialogResult)
        Return Function(f)
                   DirectCast(f, frmCheckIn).rbApproved.Checked = second
                   DirectCast(f, frmCheckIn).rbDraft.Checked = Not second
                   ' The comment is written to the log after the action line, as in "Exclusivity =
                   ' On", a line break, then "mine".
                   DirectCast(f, frmCheckIn).txbComments.Text = comment
                   Return DialogResult.OK
               End Function
    End Function

    ''' <summary>Adds the file through the pane, on a new topic, as Draft or Approved.</summary>
    Private Shared Function AddDocument(ByVal app As Application, ByVal file As String, Optional ByVal approved As Boolean = False) As Topic
        Dim t As Topic = LinkedTopic(app, file)
        ' On a linked, uncontrolled, selected topic the add button must be on. A failure here
        ' points at the pane not refreshing on selection rather than at the add itself.
        Assert.True(Pane.tsbtnAddDocument.Enabled)
        ' The reply is queued before PerformClick because the click does not return while the
        ' modal dialog is up; the harness timer answers it from inside that dialog's loop.
        Answer(Status(approved))
        Pane.tsbtnAddDocument.PerformClick()
        Return t
    End Function

    ''' <summary>
    ''' The history folder is keyed by file name alone, not by full path, which is why a second file
    ''' with the same name in another folder is refused.
    ''' </summary>
    Private Shared Function History(ByVal name As String) As String
        Return Path.Combine(Connect.sfPath, "Document History", name)
    End Function

    Private Shared Function WorkingCopy(ByVal name As String) As String
        Return Path.Combine(Connect.sfPath, "Checked Out Documents", name)
    End Function

    ''' <summary>
    ''' Loaded from disk on each call, so it shows what the add-in last wrote. For example, plan.txt
    ''' is read from Document History/plan.txt/plan.txt.xml, and its values are attributes of
    ''' /Document/Settings.
    ''' </summary>
    Private Shared Function Catalogue(ByVal name As String) As Xml.XmlNode
        Dim xml As New Xml.XmlDocument
        xml.Load(Path.Combine(History(name), name & ".xml"))
        Return xml.SelectSingleNode("/Document/Settings")
    End Function

    Private Shared Function Setting(ByVal name As String, ByVal attribute As String) As String
        ' Attributes(attribute) is Nothing for an attribute that is absent, so a missing setting
        ' fails here with NullReferenceException rather than returning an empty string.
        Return Catalogue(name).Attributes(attribute).Value
    End Function

    ''' <summary>A document added, checked out, changed and checked in: revision 1.</summary>
    Private Shared Function RevisedDocument(ByVal app As Application, ByVal name As String) As Topic
        ' Add as Draft (revision 0), then check out non-exclusively. Writing "second" into the
        ' working copy makes the check-in see a change, so no "unchanged" question is asked. The
        ' Draft check-in then makes revision 1 and keeps Rev-0 in the history folder. Each Answer
        ' precedes its click.
        Dim file As String = NewFile(name)
        Dim t As Topic = AddDocument(app, file)
        Answer(Choose(False))
        Pane.tsbtnCheckOut.PerformClick()
        IO.File.WriteAllText(WorkingCopy(name), "second")
        Answer(Choose(False))
        Pane.tsbtnCheckIn.PerformClick()
        Return t
    End Function

    <Fact>
    Public Sub AddDraftToAnUnsavedMap()
        OnUi(Sub()
                 Dim app = StartAddIn()
                 Dim file As String = NewFile("plan.txt")
                 Dim t = AddDocument(app, file)
                 ' A Draft add leaves the single strip csDraft and Status "1" with CurrentRevision
                 ' "0"; Path holds the file's full original path.
                 Assert.Equal({"csDraft"}, t.ControlStripTypes)
                 Assert.Equal("1", Setting("plan.txt", "Status"))
                 Assert.Equal("0", Setting("plan.txt", "CurrentRevision"))
                 Assert.Equal(file, Setting("plan.txt", "Path"))
                 Assert.Contains("Draft document added by Ann", Setting("plan.txt", "Log"))
                 ' After the add, the original file is read-only.
                 Assert.True(IO.File.GetAttributes(file).HasFlag(FileAttributes.ReadOnly))
                 ' The map had no file, so the user is told and it is saved.
                 Assert.True(Said("Current Map not Saved"))
                 ' StartAddIn opens a map with no file. Its AskFileName returns map.xml in the
                 ' storage folder, so this shows that the add saved the map through that prompt.
                 Assert.True(IO.File.Exists(app.ActiveDocument.FullName))
                 ' TextBox1 carries the selected document's file name and TextBox11 its status
                 ' word.
                 Assert.Equal("plan.txt", Pane.TextBox1.Text)
                 Assert.Equal("Draft", Pane.TextBox11.Text)
                 StopAddIn()
             End Sub)
    End Sub

    <Fact>
    Public Sub AddApprovedAlreadyControlledAndInUse()
        OnUi(Sub()
                 Dim app = StartAddIn()
                 Dim file As String = NewFile("spec.txt")
                 ' approved:=True makes the status reply pick Approved, giving the strip
                 ' csApproved and Status "2".
                 Assert.Equal({"csApproved"}, AddDocument(app, file, approved:=True).ControlStripTypes)
                 Assert.Equal("2", Setting("spec.txt", "Status"))

                 ' Another topic linked to the same file takes its status; nothing is added.
                 Dim again = LinkedTopic(app, file)
                 ' No reply is queued: the topic takes the existing status and only the message is
                 ' expected. Any dialog that did appear would get OK from the timer.
                 Pane.tsbtnAddDocument.PerformClick()
                 Assert.True(Said("Document Already Controlled"))
                 Assert.Equal({"csApproved"}, again.ControlStripTypes)

                 ' A file in use is refused, and the topic keeps its link.
                 Dim busy As String = NewFile("busy.txt")
                 Dim t = LinkedTopic(app, busy)
                 ' The FileShare.None handle is held only around the click, so the add finds the
                 ' file in use. The lock is gone before the asserts run.
                 Using held As New FileStream(busy, FileMode.Open, FileAccess.Read, FileShare.None)
                     Pane.tsbtnAddDocument.PerformClick()
                 End Using
                 Assert.True(Said("Target File Open"))
                 Assert.Equal(busy, t.Hyperlink.Address)
                 ' A refused add creates no history folder.
                 Assert.False(Directory.Exists(History("busy.txt")))

                 ' A file of the same name in another folder is another document, and is refused.
                 Dim twin = LinkedTopic(app, NewFile("spec.txt"))
                 Pane.tsbtnAddDocument.PerformClick()
                 Assert.True(Said("Document Name Already Controlled"))
                 Assert.Empty(twin.ControlStripTypes)
                 ' The catalogue still names the first spec.txt, so the refused twin changed
                 ' nothing.
                 Assert.Equal(file, Setting("spec.txt", "Path"))

                 ' Entered with the link of an earlier add, the topic keeps its own link and status.
                 Dim own = LinkedTopic(app, file)
                 ' Calls the add module's entry point directly, not through the button.
                 ModuleAddDocument.Main()
                 Assert.Equal(file, own.Hyperlink.Address)
                 Assert.Equal({"csApproved"}, own.ControlStripTypes)
                 StopAddIn()
             End Sub)
    End Sub

    <Fact>
    Public Sub CheckOutExclusiveOrNot()
        OnUi(Sub()
                 Dim app = StartAddIn()
                 Dim file As String = NewFile("report.txt")
                 Dim t = AddDocument(app, file)
                 Assert.True(Pane.tsbtnCheckOut.Enabled)
                 ' Choose(True, "mine") makes this an exclusive check-out with the comment "mine".
                 Answer(Choose(True, "mine"))
                 Pane.tsbtnCheckOut.PerformClick()
                 Assert.Equal({"csCheckedOut"}, t.ControlStripTypes)
                 ' Check-out copies the content into the working copy, keeps Rev-0 in history and
                 ' replaces the original with a file.chkOut marker, so the original path no longer
                 ' exists.
                 Assert.Equal("first", IO.File.ReadAllText(WorkingCopy("report.txt")))
                 Assert.True(IO.File.Exists(Path.Combine(History("report.txt"), "Rev-0-report.txt")))
                 Assert.True(IO.File.Exists(file & ".chkOut"))
                 Assert.False(IO.File.Exists(file))
                 ' Status is "0" while checked out, against "1" for Draft and "2" for Approved in
                 ' the tests above.
                 Assert.Equal("0", Setting("report.txt", "Status"))
                 Assert.Equal("True", Setting("report.txt", "checkOutExclusive"))
                 Assert.Equal("ann@example.com", Setting("report.txt", "checkedOutEmail"))
                 Assert.Contains("Exclusivity = On" & vbCrLf & "mine", Setting("report.txt", "Log"))
                 Assert.True(Pane.tsbtnCheckIn.Enabled)
                 Assert.Equal("Checked Out", Pane.TextBox11.Text)
                 Assert.Equal("Ann", Pane.llEmailUser.Text)

                 ' Only its holder may check in an exclusive check-out.
                 app.Options.UserName = "Bob"
                 ' Changing the user name has no effect until the topic is selected again, which
                 ' makes the pane reassess who holds the check-out.
                 app.ActiveDocument.SelectTopic(t)
                 Assert.False(Pane.tsbtnCheckIn.Enabled)
                 Assert.False(Pane.tsbtnEditDocument.Enabled)

                 ' Anyone may check in one that is not exclusive.
                 Dim other = AddDocument(app, NewFile("notes.txt"))
                 Answer(Choose(False))
                 Pane.tsbtnCheckOut.PerformClick()
                 ' The check-out records the user current at the time, here the second user.
                 Assert.Equal("Bob", Setting("notes.txt", "checkedOutBy"))
                 app.Options.UserName = "Ann"
                 app.ActiveDocument.SelectTopic(other)
                 ' Back as the first user, a non-exclusive check-out by someone else still allows
                 ' check-in and edit.
                 Assert.True(Pane.tsbtnCheckIn.Enabled)
                 Assert.True(Pane.tsbtnEditDocument.Enabled)
                 StopAddIn()
             End Sub)
    End Sub

    <Fact>
    Public Sub CheckOutRefusedWhenOpenOrNotControlled()
        OnUi(Sub()
                 Dim app = StartAddIn()
                 Dim file As String = NewFile("open.txt")
                 Dim t = AddDocument(app, file)
                 Using held As New FileStream(file, FileMode.Open, FileAccess.Read, FileShare.None)
                     ' If the refused check-out never shows frmCheckIn, this reply stays queued.
                     ' The next reply is the identical Choose(False), so which of the two the
                     ' later dialog takes makes no difference.
                     Answer(Choose(False))
                     Pane.tsbtnCheckOut.PerformClick()
                 End Using
                 Assert.True(Said("This file is currently open"))
                 Assert.Equal({"csDraft"}, t.ControlStripTypes)

                 ' A strip without a history folder: the check-out stops.
                 Dim stray = LinkedTopic(app, NewFile("stray.txt"))
                 ' Adding the strip by hand makes a topic that looks controlled but has no history
                 ' folder or catalogue.
                 stray.AddControlStripType("csDraft")
                 Answer(Choose(False))
                 Pane.tsbtnCheckOut.PerformClick()
                 Assert.True(Said("There is a problem with the location of this document"))
                 Assert.False(IO.File.Exists(WorkingCopy("stray.txt")))
                 StopAddIn()
             End Sub)
    End Sub

    <Fact>
    Public Sub CheckInAChangedDocument()
        OnUi(Sub()
                 Dim app = StartAddIn()
                 Dim file As String = NewFile("draft.txt")
                 Dim t = AddDocument(app, file)
                 Answer(Choose(False))
                 Pane.tsbtnCheckOut.PerformClick()
                 ' Writing "second" makes the working copy differ from revision 0, so the check-in
                 ' takes the changed path.
                 IO.File.WriteAllText(WorkingCopy("draft.txt"), "second")
                 Assert.True(Pane.tsbtnCheckIn.Enabled)
                 Answer(Choose(True, "reviewed"))
                 Pane.tsbtnCheckIn.PerformClick()
                 Assert.False(Said("does not appear to have changed"))
                 Assert.Equal("1", Setting("draft.txt", "CurrentRevision"))
                 Assert.Equal("2", Setting("draft.txt", "Status"))
                 Dim log As String = Setting("draft.txt", "Log")
                 Assert.Contains("Approved checked in by Ann" & vbCrLf & "reviewed", log)
                 Assert.Contains("Checked out by Ann", log)
                 ' The log is kept twice: in the catalogue's Log attribute and, with the same
                 ' text, in name-cLog.txt in the history folder.
                 Assert.Equal(log, IO.File.ReadAllText(Path.Combine(History("draft.txt"), "draft.txt-cLog.txt")))
                 ' Check-in copies the working copy back over the original, then deletes both the
                 ' .chkOut marker and the working copy.
                 Assert.Equal("second", IO.File.ReadAllText(file))
                 Assert.False(IO.File.Exists(file & ".chkOut"))
                 Assert.False(IO.File.Exists(WorkingCopy("draft.txt")))
                 Assert.Equal({"csApproved"}, t.ControlStripTypes)
                 ' TextBox6 shows the current revision number.
                 Assert.Equal("1", Pane.TextBox6.Text)
                 StopAddIn()
             End Sub)
    End Sub

    <Fact>
    Public Sub CheckInUnchangedAsksAndNotCheckedOutStops()
        OnUi(Sub()
                 Dim app = StartAddIn()
                 Dim file As String = NewFile("same.txt")
                 Dim t = AddDocument(app, file)
                 Answer(Choose(False))
                 Pane.tsbtnCheckOut.PerformClick()

                 ' Two replies, in order: the first answers frmCheckIn, the second the "does not
                 ' appear to have changed" question. No keeps the document checked out and leaves
                 ' the working copy in place.
                 Answer(Choose(False), Reply(DialogResult.No))
                 Pane.tsbtnCheckIn.PerformClick()
                 Assert.True(Said("does not appear to have changed"))
                 Assert.Equal({"csCheckedOut"}, t.ControlStripTypes)
                 Assert.True(IO.File.Exists(WorkingCopy("same.txt")))

                 ' Yes checks the unchanged copy in anyway: the revision still becomes 1 and the
                 ' original keeps "first".
                 Answer(Choose(False), Reply(DialogResult.Yes))
                 Pane.tsbtnCheckIn.PerformClick()
                 Assert.Equal({"csDraft"}, t.ControlStripTypes)
                 Assert.Equal("1", Setting("same.txt", "CurrentRevision"))
                 Assert.Equal("first", IO.File.ReadAllText(file))

                 Answer(Choose(False))
                 ' Already checked in, so only the "not checked out" message shows. The queued
                 ' reply may go unused; OnUi clears the queue before the next test.
                 Pane.tsbtnCheckIn.PerformClick()
                 Assert.True(Said("does not appear to be checked out"))
                 Assert.Equal("1", Setting("same.txt", "CurrentRevision"))
                 StopAddIn()
             End Sub)
    End Sub

    <Fact>
    Public Sub EditOpensTheWorkingCopy()
        OnUi(Sub()
                 Dim app = StartAddIn()
                 ' The document is a script, so that opening it runs it and leaves a mark.
                 Dim mark As String = Path.Combine(NewFolder(), "opened")
                 ' The script writes $0, the path it was started from, into the mark file, so the
                 ' file that was opened can be identified afterwards.
                 Dim file As String = NewFile("edit.sh", "#!/bin/sh" & vbLf & "echo ""$0"" > '" & mark & "'" & vbLf)
                 ' The executable bit is set so that opening the file runs it.
                 Dim chmod = Process.Start("chmod", "+x '" & file & "'")
                 chmod.WaitForExit()
                 AddDocument(app, file)
                 ' Edit before any check-out is refused with a message and opens nothing.
                 Pane.tsbtnEditDocument.PerformClick()
                 Assert.True(Said("does not appear to be checked out"))

                 Answer(Choose(False))
                 Pane.tsbtnCheckOut.PerformClick()
                 Pane.tsbtnEditDocument.PerformClick()
                 ' Polls up to 50 times at 100 ms, about 5 s, because the opened program runs
                 ' apart from the test.
                 Dim waited As Integer = 0
                 While Not IO.File.Exists(mark) AndAlso waited < 50
                     Threading.Thread.Sleep(100)
                     waited += 1
                 End While
                 ' Since $0 is the path that was run, a match with WorkingCopy shows that Edit
                 ' opened the working copy and not the original.
                 Assert.Equal(WorkingCopy("edit.sh"), IO.File.ReadAllText(mark).Trim())
                 StopAddIn()
             End Sub)
    End Sub

    <Fact>
    Public Sub RemoveKeepsTheLogOrAllOrNothing()
        OnUi(Sub()
                 Dim app = StartAddIn()
                 Dim t = AddDocument(app, NewFile("keep.txt"))
                 ' Cancel in the remove dialog leaves the strip and the catalogue untouched.
                 Answer(Reply(DialogResult.Cancel))
                 Pane.tsbtnRemoveDocument.PerformClick()
                 Assert.Equal({"csDraft"}, t.ControlStripTypes)
                 Assert.Equal("1", Setting("keep.txt", "Status"))

                 Dim log As String = Setting("keep.txt", "Log")
                 ' No reply is queued, so the dialog gets OK with its default choice. That choice
                 ' drops the strip and the catalogue XML but leaves the log file matching the old
                 ' Log attribute.
                 Pane.tsbtnRemoveDocument.PerformClick()
                 Assert.Empty(t.ControlStripTypes)
                 Assert.False(IO.File.Exists(Path.Combine(History("keep.txt"), "keep.txt.xml")))
                 Assert.Equal(log, IO.File.ReadAllText(Path.Combine(History("keep.txt"), "keep.txt-cLog.txt")))
                 Assert.Equal("", Pane.TextBox1.Text)

                 Dim gone = AddDocument(app, NewFile("gone.txt"))
                 ' Picking rbRemove before OK deletes the whole history folder.
                 Answer(Function(f)
                            DirectCast(f, frmRemoveDocument).rbRemove.Checked = True
                            Return DialogResult.OK
                        End Function)
                 Pane.tsbtnRemoveDocument.PerformClick()
                 Assert.Empty(gone.ControlStripTypes)
                 Assert.False(Directory.Exists(History("gone.txt")))

                 Dim stray = LinkedTopic(app, NewFile("stray.txt"))
                 ' A linked topic that was never added has no history folder, so removal stops
                 ' with "Revision Folder Missing".
                 Pane.tsbtnRemoveDocument.PerformClick()
                 Assert.True(Said("Revision Folder Missing"))
                 StopAddIn()
             End Sub)
    End Sub

    <Fact>
    Public Sub AttachRevisionsOnce()
        OnUi(Sub()
                 Dim app = StartAddIn()
                 Dim t = RevisedDocument(app, "rev.txt")
                 Assert.True(Pane.AttachRevisionsToolStripMenuItem.Enabled)
                 Pane.AttachRevisionsToolStripMenuItem.PerformClick()
                 ' After one revision, the attachments include the Rev-0 file and the cLog file
                 ' from the history folder.
                 Assert.Contains(Path.Combine(History("rev.txt"), "Rev-0-rev.txt"), t.Attachments)
                 Assert.Contains(Path.Combine(History("rev.txt"), "rev.txt-cLog.txt"), t.Attachments)
                 Dim count As Integer = t.Attachments.Count
                 ' A second click only shows a message; the unchanged count shows that nothing was
                 ' attached twice.
                 Pane.AttachRevisionsToolStripMenuItem.PerformClick()
                 Assert.True(Said("already added the revisions"))
                 Assert.Equal(count, t.Attachments.Count)
                 StopAddIn()
             End Sub)
    End Sub

    <Fact>
    Public Sub HyperlinkRevisionsOnSubtopics()
        OnUi(Sub()
                 Dim app = StartAddIn()
                 Dim t = RevisedDocument(app, "link.txt")
                 Assert.True(Pane.HyperlinkRevisionsToolStripMenuItem.Enabled)
                 Pane.HyperlinkRevisionsToolStripMenuItem.PerformClick()
                 ' ToDictionary throws if two subtopics share a text, so this also requires each
                 ' added link subtopic to have a distinct name.
                 Dim links = t.SubTopics.ToDictionary(Function(s) s.Text, Function(s) s.Hyperlink.Address)
                 Assert.Equal(Path.Combine(History("link.txt"), "Rev-0-link.txt"), links("Rev-0-link.txt"))
                 Assert.Equal(Path.Combine(History("link.txt"), "link.txt-cLog.txt"), links("link.txt-cLog.txt"))
                 StopAddIn()
             End Sub)
    End Sub

    <Fact>
    Public Sub AttachTheHyperlinkedDocument()
        OnUi(Sub()
                 Dim app = StartAddIn()
                 Dim file As String = NewFile("linked.txt")
                 Dim t = LinkedTopic(app, file)
                 Pane.AttachHyperlinkedDocumentToolStripMenuItem.PerformClick()
                 ' The attachment list is exactly the linked file.
                 Assert.Equal({file}, t.Attachments)

                 ' The link points at a path in a new folder that was never created.
                 LinkedTopic(app, Path.Combine(NewFolder(), "missing.txt"))
                 Pane.AttachHyperlinkedDocumentToolStripMenuItem.PerformClick()
                 Assert.True(Said("Problem with Hyperlink"))

                 LinkedTopic(app, Nothing)
                 Pane.AttachHyperlinkedDocumentToolStripMenuItem.PerformClick()
                 Assert.True(Said("No Hyperlink Detected"))
                 StopAddIn()
             End Sub)
    End Sub

    <Fact>
    Public Sub SelectionWaitsForAHeldCatalogue()
        OnUi(Sub()
                 Dim app = StartAddIn()
                 Dim t = AddDocument(app, NewFile("held.txt"))
                 Dim xml As String = Path.Combine(History("held.txt"), "held.txt.xml")
                 ' The central topic is selected first so that the later SelectTopic(t) is a
                 ' change and the pane reads the catalogue again.
                 app.ActiveDocument.SelectTopic(app.ActiveDocument.CentralTopic)

                 ' Another program holds the catalogue, writes a change to it, then lets it go.
                 Dim changed As String = IO.File.ReadAllText(xml).Replace("added by Ann", "added by Bob")
                 Dim reader As New FileStream(xml, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                 ' The task waits 1 s, writes the changed catalogue (up to 20 tries, skipping
                 ' IOException), then closes the reader. Meanwhile the selection runs on the UI
                 ' thread with the file held open.
                 Dim other = Threading.Tasks.Task.Run(Sub()
                                                          Threading.Thread.Sleep(1000)
                                                          For tries As Integer = 1 To 20
                                                              Try
                                                                  IO.File.WriteAllText(xml, changed)
                                                                  Exit For
                                                              Catch ex As IOException
                                                              End Try
                                                          Next
                                                          reader.Dispose()
                                                      End Sub)
                 app.ActiveDocument.SelectTopic(t)
                 other.Wait()
                 ' Setting reads the file from disk, so this confirms the other program's change
                 ' is what remains after the selection.
                 Assert.Contains("added by Bob", Setting("held.txt", "Log"))

                 ' One that keeps it open is waited for no longer than FileWaitSeconds.
                 app.ActiveDocument.SelectTopic(app.ActiveDocument.CentralTopic)
                 Dim holder As New FileStream(xml, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                 ' The delay is 3000 × FileWaitSeconds ms, three times the wait. For example, with
                 ' 5 the file is freed at 15 s, while the selection must finish within 10 s, so it
                 ' must give up before the release.
                 Threading.Tasks.Task.Delay(3000 * ModuleFileUseCheck.FileWaitSeconds).ContinueWith(Sub(x) holder.Dispose())
                 Dim watch = Stopwatch.StartNew()
                 app.ActiveDocument.SelectTopic(t)
                 Assert.InRange(watch.Elapsed.TotalSeconds, 0, 2 * ModuleFileUseCheck.FileWaitSeconds)
                 ' Closes the handle now so it does not outlive the test. The delayed Dispose that
                 ' runs later repeats it harmlessly.
                 holder.Dispose()
                 StopAddIn()
             End Sub)
    End Sub

    <Fact>
    Public Sub SelectionSetsThePane()
        OnUi(Sub()
                 Dim app = StartAddIn()
                 ' A plain topic leaves only Add enabled; every action that needs a controlled
                 ' document is off.
                 Dim plain = LinkedTopic(app, Nothing)
                 Assert.True(Pane.tsbtnAddDocument.Enabled)
                 Assert.False(Pane.tsbtnCheckOut.Enabled Or Pane.tsbtnCheckIn.Enabled Or Pane.tsbtnRemoveDocument.Enabled Or Pane.tsbtnEditDocument.Enabled)
                 Assert.False(Pane.AttachRevisionsToolStripMenuItem.Enabled)

                 Dim draft = AddDocument(app, NewFile("d.txt"))
                 Dim approved = AddDocument(app, NewFile("a.txt"), approved:=True)
                 ' o.txt is the one checked out, because AddDocument selected it last before the
                 ' check-out click.
                 Dim out = AddDocument(app, NewFile("o.txt"))
                 Answer(Choose(False))
                 Pane.tsbtnCheckOut.PerformClick()

                 ' Each case pairs a topic with its expected status word and whether it is checked
                 ' out, which decides the check-out, remove, check-in and holder-link states.
                 For Each c In {New With {.Topic = draft, .Status = "Draft", .Out = False},
                                New With {.Topic = approved, .Status = "Approved", .Out = False},
                                New With {.Topic = out, .Status = "Checked Out", .Out = True}}
                     app.ActiveDocument.SelectTopic(c.Topic)
                     Assert.Equal(c.Status, Pane.TextBox11.Text)
                     Assert.False(Pane.tsbtnAddDocument.Enabled)
                     Assert.Equal(Not c.Out, Pane.tsbtnCheckOut.Enabled)
                     Assert.Equal(Not c.Out, Pane.tsbtnRemoveDocument.Enabled)
                     Assert.Equal(c.Out, Pane.tsbtnCheckIn.Enabled)
                     Assert.Equal(c.Out, Pane.llEmailUser.Visible)
                     Assert.True(Pane.GroupBox1.Visible)
                 Next

                 app.ActiveDocument.SelectTopic(plain)
                 ' Leaving a controlled topic for a plain one hides GroupBox1 and clears the
                 ' status word.
                 Assert.False(Pane.GroupBox1.Visible)
                 Assert.Equal("", Pane.TextBox11.Text)
                 StopAddIn()
             End Sub)
    End Sub

End Class
