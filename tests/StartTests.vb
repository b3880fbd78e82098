Imports Microsoft.Win32
Imports OPTiDocs

''' <summary>
''' The start and the shutdown, through Connect as the host stand-in calls it.
''' </summary>
Public Class StartTests

    ''' <summary>Selects a new plain topic and tells whether the pane then offers Add.</summary>
    Private Shared Function AddOfferedForPlainTopic(ByVal app As Mindjet.MindManager.Interop.Application) As Boolean
        ' Add is switched off first, so True can come only from the pane enabling it again in
        ' answer to the selection. A state left over from earlier could not make the check pass.
        Connect.frmDMtP.tsbtnAddDocument.Enabled = False
        Dim doc = app.ActiveDocument
        doc.SelectTopic(doc.CentralTopic.AddSubTopic("Plain"))
        Return Connect.frmDMtP.tsbtnAddDocument.Enabled
    End Function

    <Fact>
    Public Sub FreshStartConnects()
        OnUi(Sub()
                 ' With the licence keys cleared, Start takes the first-run path. Exactly one
                 ' message may be shown, and it must be the trial splash.
                 FreshLicence()
                 Dim app = Start("Ann", "ann@example.com")
                 ' The first run starts a trial and shows the splash, and nothing else.
                 Assert.Single(Shown)
                 Assert.True(Said("Trial licence"))
                 Assert.True(Connect.flg_connected)
                 Assert.Same(Connect.frmDMtP, Assert.Single(app.TaskPanes).Content)
                 ' The keys are sorted before comparing, so registration order does not matter,
                 ' but exactly these three strip types must exist.
                 Assert.Equal({"csApproved", "csCheckedOut", "csDraft"}, app.ControlStripTypeRegistry.Types.Keys.OrderBy(Function(k) k))
                 Assert.Equal("Ann", Connect.userName)
                 Assert.True(AddOfferedForPlainTopic(app))
                 StopAddIn()
             End Sub)
    End Sub

    <Fact>
    Public Sub StartWithoutUsableLicenceConnectsNothing()
        OnUi(Sub()
                 FreshLicence()
                 ' ClsOptions needs Connect.applicationObject set before it is built. Building one
                 ' here uses up the first run, so the start below is not treated as a first run.
                 Connect.applicationObject = New Mindjet.MindManager.Interop.Application
                 Dim earlier As New ClsOptions
                 ' The telltale of the earlier trial stays, but its key is gone.
                 Registry.CurrentUser.DeleteSubKeyTree("Software\OPTiDocs 2")
                 Dim app = Start("Ann", "ann@example.com")
                 Assert.True(Said("No licence key"))
                 Assert.False(Connect.flg_connected)
                 Assert.Empty(app.TaskPanes)
                 Assert.Empty(app.ControlStripTypeRegistry.Types)
                 Assert.False(AddOfferedForPlainTopic(app))
                 StopAddIn()
             End Sub)
    End Sub

    <Fact>
    Public Sub StartWithoutEmailConnectsNothing()
        OnUi(Sub()
                 ' The empty email stops the start before anything connects, and no StopAddIn
                 ' follows because nothing is left to remove.
                 Dim app = StartAddIn(email:="")
                 Assert.True(Said("User Name and User Email Missing"))
                 Assert.False(Connect.flg_connected)
                 Assert.Empty(app.TaskPanes)
                 Assert.False(AddOfferedForPlainTopic(app))
             End Sub)
    End Sub

    <Fact>
    Public Sub DisconnectionRemovesWhatTheStartMade()
        OnUi(Sub()
                 Dim app = StartAddIn()
                 Dim pane = app.TaskPanes(0)
                 ' The pane is made visible first, so its hiding by the disconnection can be seen
                 ' in the assertions.
                 pane.Visible = True
                 StopAddIn()
                 Assert.False(pane.Visible)
                 Assert.False(pane.TabVisible)
                 Assert.Empty(app.ControlStripTypeRegistry.Types)
                 Assert.False(AddOfferedForPlainTopic(app))
             End Sub)
    End Sub

End Class
