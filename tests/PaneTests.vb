Imports System.IO
Imports Microsoft.Win32
Imports Mindjet.MindManager.Interop
Imports OPTiDocs

''' <summary>
''' The pane's settings, folders, links, About and the status strips. There is no xdg-open here, so
''' opening a folder or a web address ends in the code's own error report.
''' </summary>
Public Class PaneTests

    ''' <summary>
    ''' Pane reads Connect.frmDMtP again on every access instead of keeping a copy, so each test
    ''' works with the form that its own StartAddIn call made.
    ''' </summary>
    Private Shared ReadOnly Property Pane As frmDMtPane
        Get
            Return Connect.frmDMtP
        End Get
    End Property

    ''' <summary>
    ''' ClickLink calls the protected OnLinkClicked of LinkLabel through reflection, passing the
    ''' label's first link, which raises LinkClicked the way a real click does. The label must hold
    ''' at least one link, or Links(0) throws before the call is made.
    ''' </summary>
    Private Shared Sub ClickLink(ByVal link As LinkLabel)
        GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(link, {New LinkLabelLinkClickedEventArgs(link.Links(0))})
    End Sub

    ''' <summary>
    ''' OpeningReported passes the full type name of Win32Exception to Said, so it matches a report
    ''' naming the exception that comes up when a folder or web address cannot be opened.
    ''' </summary>
    Private Shared Function OpeningReported() As Boolean
        Return Said("System.ComponentModel.Win32Exception")
    End Function

    <Fact>
    Public Sub FoldersHelpAndCopyrightAreOpened()
        OnUi(Sub()
                 StartAddIn()
                 ' The list of reports is cleared before each click, so no item can pass on a
                 ' report left by the one before it. item.Name in the assertion message tells
                 ' which item failed.
                 For Each item As ToolStripItem In {Pane.ViewCheckedOutDocumentsToolStripMenuItem, Pane.ShowDocumentHistoryFolderToolStripMenuItem, Pane.tsbtnHelp}
                     Shown.Clear()
                     item.PerformClick()
                     Assert.True(OpeningReported(), item.Name)
                 Next
                 Shown.Clear()
                 ' LinkLabel1 has no PerformClick, so it is clicked through ClickLink after its
                 ' own clear.
                 ClickLink(Pane.LinkLabel1)
                 Assert.True(OpeningReported())
                 StopAddIn()
             End Sub)
    End Sub

    <Fact>
    Public Sub ChooseTheHistoryFolder()
        OnUi(Sub()
                 StartAddIn()
                 ' The test never creates Store or its two subfolders itself, so their existence
                 ' afterwards can only come from the button's handler.
                 Dim chosen As String = Path.Combine(NewFolder(), "Store")
                 Answer(Function(f)
                            ' Mono's folder dialog: its tree view knows the dialog.
                            Dim tree As Control = f.Controls.Cast(Of Control).First(Function(c) c.GetType().Name = "FolderBrowserTreeView")
                            ' The dialog is reached through the private parentDialog field of its
                            ' tree view. SelectedPath is set before OK is returned, so the handler
                            ' reads the path as if a user had picked it.
                            Dim dialog = DirectCast(tree.GetType().GetField("parentDialog", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(tree), FolderBrowserDialog)
                            dialog.SelectedPath = chosen
                            Return DialogResult.OK
                        End Function)
                 Pane.btnSelectDocumentHistoryFolder.PerformClick()
                 ' After the single click, the same path must appear in three places:
                 ' Connect.sfPath, the DefaultStorageLocation setting and the pane's text box.
                 Assert.Equal(chosen, Connect.sfPath)
                 Assert.Equal(chosen, Settings.GetValue("DefaultStorageLocation"))
                 Assert.Equal(chosen, Pane.txbDocumentHistoryFolder.Text)
                 Assert.True(Directory.Exists(Path.Combine(chosen, "Document History")))
                 Assert.True(Directory.Exists(Path.Combine(chosen, "Checked Out Documents")))
                 StopAddIn()
             End Sub)
    End Sub

    <Fact>
    Public Sub StorageLimitAndUsage()
        OnUi(Sub()
                 Dim app = StartAddIn()
                 Assert.False(Pane.txbStorageLimit.Enabled)
                 ' btnEditStorageLimit works as a toggle. The first click makes the box editable,
                 ' and the second click locks it again and stores its text as the string "20" in
                 ' the setting and in Connect.storageLimit.
                 Pane.btnEditStorageLimit.PerformClick()
                 Assert.True(Pane.txbStorageLimit.Enabled)
                 Pane.txbStorageLimit.Text = "20"
                 Pane.btnEditStorageLimit.PerformClick()
                 Assert.False(Pane.txbStorageLimit.Enabled)
                 Assert.Equal("20", Settings.GetValue("StorageLimit"))
                 Assert.Equal("20", Connect.storageLimit)

                 ' 5 MB of history is a quarter of 20 MB.
                 File.WriteAllBytes(Path.Combine(Connect.sfPath, "Document History", "big"), New Byte(5 * 1048576 - 1) {})
                 ' Usage is checked right after a topic is selected, and that selection is the
                 ' step in this test that brings the bar up to date. The value of 25 holds only if
                 ' Document History held nothing before the file was written.
                 app.ActiveDocument.SelectTopic(app.ActiveDocument.CentralTopic)
                 Assert.Equal(25, Pane.ProgressBar1.Value)
                 StopAddIn()
             End Sub)
    End Sub

    <Fact>
    Public Sub AboutShowsTheLicenceAndTakesAKey()
        OnUi(Sub()
                 StartAddIn()
                 ' status collects the label text of each splash in the order they are shown, so
                 ' status(0) comes from the first About and status(1) from the second.
                 Dim status As New List(Of String)
                 ' The show-on-startup choice is kept when the splash is left with Continue.
                 Answer(Function(f)
                            ' The answer works on the splash directly: it ticks chkShowSplash and
                            ' clicks Continue itself, and then returns Cancel as the dialog's
                            ' result.
                            Dim splash = DirectCast(f, FrmSplash)
                            status.Add(splash.lblLicenseStatus.Text)
                            splash.chkShowSplash.Checked = True
                            splash.btnContinue.PerformClick()
                            Return DialogResult.Cancel
                        End Function)
                 Pane.AboutOPTiDocsToolStripMenuItem.PerformClick()
                 Assert.Contains("Trial licence", status(0))
                 ' The value is compared with the Integer 1 as an object, so the test needs
                 ' ShowSplash stored as a number, not as the text "1".
                 Assert.Equal(1, Registry.CurrentUser.OpenSubKey("Software\OPTiDocs 2").GetValue("ShowSplash"))

                 ' The timed splash is made when none is up, and only then.
                 Commons.p_TimedSplash(True)
                 ' A second call while OFrmSplash is set must leave the same instance in place.
                 ' Afterwards the form is disposed and the field is reset to Nothing, so later
                 ' code does not find a disposed splash.
                 Dim timed As FrmSplash = Commons.OFrmSplash
                 Assert.NotNull(timed)
                 Commons.p_TimedSplash(True)
                 Assert.Same(timed, Commons.OFrmSplash)
                 timed.Dispose()
                 Commons.OFrmSplash = Nothing

                 ' A key that does not check out is stored, and shown as not valid.
                 Answer(Function(f)
                            Dim splash = DirectCast(f, FrmSplash)
                            ' The text has the dashed shape of a key but fails the check. The
                            ' assertions below need the label to say "not valid" and need it to
                            ' replace the trial, leaving no usable licence.
                            splash.txtLicense.Text = "818-1-ABC-0000"
                            splash.btnEnter.PerformClick()
                            status.Add(splash.lblLicenseStatus.Text)
                            Return DialogResult.Cancel
                        End Function)
                 Pane.AboutOPTiDocsToolStripMenuItem.PerformClick()
                 Assert.Contains("not valid", status(1))
                 Assert.False(Commons.OOptions.License.HasUsableLicense)
                 StopAddIn()
             End Sub)
    End Sub

    <Fact>
    Public Sub EmailTheHolder()
        OnUi(Sub()
                 Dim app = StartAddIn()
                 Dim held As String = Path.Combine(NewFolder(), "held.txt")
                 File.WriteAllText(held, "text")
                 ' A topic linked to a real file, added and then checked out, is what makes
                 ' llEmailUser visible. The OK reply answers the dialog that Add or Check Out puts
                 ' up.
                 Dim t As Topic = app.ActiveDocument.CentralTopic.AddSubTopic("held")
                 t.CreateHyperlink(held)
                 app.ActiveDocument.SelectTopic(t)
                 Answer(Reply(DialogResult.OK))
                 Pane.tsbtnAddDocument.PerformClick()
                 Pane.tsbtnCheckOut.PerformClick()
                 Assert.True(Pane.llEmailUser.Visible)

                 ' Without a mail program, the address is run as a program found on PATH.
                 Dim bin As String = NewFolder()
                 Dim mark As String = Path.Combine(bin, "mailed")
                 Dim mailer As String = Path.Combine(bin, "mailto:ann@example.com")
                 ' The script is named after the mailto address, so running that address as a
                 ' command finds it on PATH, and running it creates the mark file.
                 File.WriteAllText(mailer, "#!/bin/sh" & vbLf & "touch '" & mark & "'" & vbLf)
                 ' File.WriteAllText leaves the file without the execute bit, so chmod must finish
                 ' before the link is clicked.
                 Process.Start("chmod", "+x '" & mailer & "'").WaitForExit()
                 Dim searchPath As String = Environment.GetEnvironmentVariable("PATH")
                 ' PATH entries are separated by colons here, and putting bin first means it is
                 ' searched before any real program of the same name.
                 Environment.SetEnvironmentVariable("PATH", bin & ":" & searchPath)
                 Try
                     ClickLink(Pane.llEmailUser)
                     ' The script may finish after the click returns, so the test polls every 100
                     ' ms for up to 50 tries, about 5 seconds, before asserting.
                     Dim waited As Integer = 0
                     While Not File.Exists(mark) AndAlso waited < 50
                         Threading.Thread.Sleep(100)
                         waited += 1
                     End While
                     Assert.True(File.Exists(mark))
                 Finally
                     ' PATH is restored in Finally, so a failed assertion does not leave the
                     ' temporary folder on PATH for later tests.
                     Environment.SetEnvironmentVariable("PATH", searchPath)
                 End Try
                 StopAddIn()
             End Sub)
    End Sub

    <Fact>
    Public Sub StripClickShowsThePane()
        OnUi(Sub()
                 Dim app = StartAddIn()
                 Dim pane As TaskPane = app.TaskPanes(0)
                 pane.Visible = False
                 ' The csDraft strip type's command must report itself enabled before DoClick, and
                 ' clicking it has to bring the hidden task pane back.
                 Dim command As Command = app.ControlStripTypeRegistry.Types("csDraft").Command
                 Assert.True(command.IsEnabled())
                 command.DoClick()
                 Assert.True(pane.Visible)
                 Assert.True(Pane.Visible)
                 StopAddIn()
             End Sub)
    End Sub

End Class
