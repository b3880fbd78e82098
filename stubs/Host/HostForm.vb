' Stand-in of the mind-map host, NOT the real host: a small WinForms window that loads the OPTiDocs
' add-in as the host does (by its ProgId, through IDTExtensibility2), shows the map as a tree and the
' add-in's task pane beside it, and offers the few host commands the add-in reacts to.
' Usage: HostStandIn.exe [--user NAME] [--email ADDRESS] [MAPFILE]
Imports System.Runtime.InteropServices

''' <summary>
''' Loads the add-in by its ProgId, calls OnConnection in startup mode when the form loads, and
''' calls OnBeginShutdown then OnDisconnection when it closes. Each task pane the add-in creates is
''' docked into a right-hand panel, and that panel is shown only while some pane is Visible. The map
''' is mirrored in a tree view that a 500 ms timer and each command bring back in line in place.
''' Each node's Tag holds its topic, so a tree selection reaches the document through SelectTopic.
''' Toolbar commands add subtopics, hyperlink files, click a topic's first strip through its
''' registered command, hide or activate the panes, and save, asking for a file name through a save
''' dialog.
''' </summary>
Public Class HostForm
    Inherits Form

    Public Const AddInProgId As String = "OPTiDocs.Connect"

    Private ReadOnly app As New MM.Application
    Private ReadOnly doc As MM.Document
    Private addIn As IDTExtensibility2
    Private custom As Array = New Object() {}

    Private tools As New ToolStrip
    Private WithEvents btnAddTopic As New ToolStripButton("Add subtopic...")
    Private WithEvents btnHyperlink As New ToolStripButton("Hyperlink file...")
    Private WithEvents btnClickStrip As New ToolStripButton("Click strip")
    Private WithEvents btnClosePane As New ToolStripButton("Close pane")
    Private WithEvents btnShowPane As New ToolStripButton("Show pane")
    Private WithEvents btnSave As New ToolStripButton("Save")
    Private WithEvents tree As New TreeView With {.Dock = DockStyle.Fill, .HideSelection = False}
    Private txtDetails As New TextBox With {.Dock = DockStyle.Bottom, .Height = 110, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical}
    Private panePanel As New Panel With {.Dock = DockStyle.Right, .Width = 260, .Visible = False}
    Private WithEvents refreshTimer As New Timer With {.Interval = 500}

    Public Sub New(ByVal userName As String, ByVal userEmail As String, ByVal mapFile As String)
        app.Options.UserName = userName
        app.Options.UserEmail = userEmail
        If mapFile = "" Then
            doc = New MM.Document(app, "Central Topic")
        Else
            doc = MM.Document.Open(app, mapFile)
        End If
        doc.AskFileName = AddressOf AskMapFileName
        app.ActiveDocument = doc

        Size = New Size(1000, 820)
        tools.Items.AddRange(New ToolStripItem() {btnAddTopic, New ToolStripSeparator, btnHyperlink, btnClickStrip, _
                                                  New ToolStripSeparator, btnClosePane, btnShowPane, New ToolStripSeparator, btnSave})
        ' Docking runs from the last control added: the tool strip on top, the pane on the right,
        ' the details under the tree.
        Controls.AddRange(New Control() {tree, txtDetails, panePanel, tools})
        RefreshTree()
        tree.ExpandAll()
    End Sub

    ''' <summary>
    ''' Creates the add-in from its ProgId. Mono has no COM class registry, so when CreateObject
    ''' fails the class is looked up by its ProgIdAttribute in OPTiDocs.dll instead.
    ''' </summary>
    Private Shared Function CreateAddIn() As IDTExtensibility2
        Try
            Return CType(CreateObject(AddInProgId), IDTExtensibility2)
        Catch ex As Exception
            ' Under Mono: "Cannot create ActiveX component."
        End Try
        For Each t As Type In Reflection.Assembly.Load("OPTiDocs").GetTypes()
            Dim progId As ProgIdAttribute = CType(Attribute.GetCustomAttribute(t, GetType(ProgIdAttribute)), ProgIdAttribute)
            If progId IsNot Nothing AndAlso progId.Value = AddInProgId Then Return CType(Activator.CreateInstance(t), IDTExtensibility2)
        Next
        Throw New TypeLoadException("No class with ProgId " & AddInProgId & " in OPTiDocs.dll.")
    End Function

    Private Sub HostForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            addIn = CreateAddIn()
            addIn.OnConnection(app, ext_ConnectMode.ext_cm_Startup, Nothing, custom)
        Catch ex As Exception
            MessageBox.Show("The add-in could not be loaded: " & ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        For Each pane As MM.TaskPane In app.TaskPanes
            Dim content As Control = TryCast(pane.Content, Control)
            If content Is Nothing Then Continue For
            Dim paneForm As Form = TryCast(content, Form)
            If paneForm IsNot Nothing Then
                paneForm.TopLevel = False
                paneForm.FormBorderStyle = FormBorderStyle.None
            End If
            content.Dock = DockStyle.Fill
            panePanel.Controls.Add(content)
            AddHandler pane.VisibleChanged, AddressOf pane_VisibleChanged
            pane.Visible = True
        Next
        refreshTimer.Start()
    End Sub

    Private Sub HostForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed
        refreshTimer.Stop()
        If addIn Is Nothing Then Exit Sub
        Try
            addIn.OnBeginShutdown(custom)
            Try
                addIn.OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, custom)
            Catch ex As ArgumentException
                ' OnDisconnection ends with Marshal.ReleaseComObject on the pane and strip types,
                ' which throws ArgumentException here because the stand-in objects are not COM
                ' wrappers; everything else has been undone by then.
            End Try
        Catch ex As Exception
            MessageBox.Show("The add-in failed to unload: " & ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        For Each pane As MM.TaskPane In app.TaskPanes
            RemoveHandler pane.VisibleChanged, AddressOf pane_VisibleChanged
        Next
    End Sub

    ''' <summary>Shows or hides a pane's content as the pane's Visible says.</summary>
    Private Sub pane_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim content As Control = TryCast(CType(sender, MM.TaskPane).Content, Control)
        If content IsNot Nothing Then content.Visible = CType(sender, MM.TaskPane).Visible
        panePanel.Visible = app.TaskPanes.Exists(Function(p) p.Visible)
    End Sub

    Private Function AskMapFileName() As String
        Using dlg As New SaveFileDialog With {.Filter = "Maps (*.mmap)|*.mmap|All files (*.*)|*.*", .DefaultExt = "mmap", .FileName = doc.Name}
            If dlg.ShowDialog(Me) = DialogResult.OK Then Return dlg.FileName
        End Using
        Return Nothing
    End Function

    Private Function SelectedTopic() As MM.Topic
        If tree.SelectedNode Is Nothing Then
            MessageBox.Show("Select a topic first.", Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return Nothing
        End If
        Return CType(tree.SelectedNode.Tag, MM.Topic)
    End Function

    Private Shared Function NodeText(ByVal t As MM.Topic) As String
        NodeText = t.Text
        If t.ControlStripTypes.Count > 0 Then NodeText &= " [" & String.Join(", ", t.ControlStripTypes) & "]"
        If t.HasHyperlink Then NodeText &= " -> " & t.Hyperlink.Address
        If t.Attachments.Count > 0 Then NodeText &= " (" & t.Attachments.Count & " attached)"
    End Function

    ''' <summary>
    ''' Brings the tree in line with the map, changing nodes in place so that the selection stays.
    ''' </summary>
    Private Sub RefreshTree()
        If Text <> "Mind-map host stand-in - " & doc.Name Then Text = "Mind-map host stand-in - " & doc.Name
        UpdateNodes(tree.Nodes, New List(Of MM.Topic) From {doc.CentralTopic})
        Dim details As String = ""
        If tree.SelectedNode IsNot Nothing Then
            Dim t As MM.Topic = CType(tree.SelectedNode.Tag, MM.Topic)
            details = "Topic: " & t.Text & vbCrLf & "Strips: " & String.Join(", ", t.ControlStripTypes) & vbCrLf & _
                      "Hyperlink: " & If(t.HasHyperlink, t.Hyperlink.Address, "") & vbCrLf & "Attachments:"
            For Each a As String In t.Attachments
                details &= vbCrLf & "  " & a
            Next
        End If
        If txtDetails.Text <> details Then txtDetails.Text = details
    End Sub

    Private Sub UpdateNodes(ByVal nodes As TreeNodeCollection, ByVal topics As List(Of MM.Topic))
        For i As Integer = 0 To topics.Count - 1
            If i >= nodes.Count OrElse nodes(i).Tag IsNot topics(i) Then
                nodes.Insert(i, New TreeNode With {.Tag = topics(i)})
                If nodes(i).Parent IsNot Nothing Then nodes(i).Parent.Expand()
            End If
            If nodes(i).Text <> NodeText(topics(i)) Then nodes(i).Text = NodeText(topics(i))
            UpdateNodes(nodes(i).Nodes, topics(i).SubTopics)
        Next
        While nodes.Count > topics.Count
            nodes.RemoveAt(nodes.Count - 1)
        End While
    End Sub

    Private Function FindNode(ByVal nodes As TreeNodeCollection, ByVal t As MM.Topic) As TreeNode
        For Each n As TreeNode In nodes
            If n.Tag Is t Then Return n
            Dim found As TreeNode = FindNode(n.Nodes, t)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    Private Sub refreshTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles refreshTimer.Tick
        RefreshTree()
    End Sub

    Private Sub tree_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles tree.AfterSelect
        doc.SelectTopic(CType(e.Node.Tag, MM.Topic))
        RefreshTree()
    End Sub

    Private Sub btnAddTopic_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddTopic.Click
        Dim parent As MM.Topic = SelectedTopic()
        If parent Is Nothing Then Exit Sub
        Dim topicText As String = InputBox("Text of the new subtopic of " & parent.Text & ":", Text).Trim()
        If topicText = "" Then Exit Sub
        Dim t As MM.Topic = parent.AddSubTopic(topicText)
        RefreshTree()
        tree.SelectedNode = FindNode(tree.Nodes, t)
    End Sub

    Private Sub btnHyperlink_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnHyperlink.Click
        Dim t As MM.Topic = SelectedTopic()
        If t Is Nothing Then Exit Sub
        Using dlg As New OpenFileDialog With {.Title = "Hyperlink to file"}
            If dlg.ShowDialog(Me) = DialogResult.OK Then t.CreateHyperlink(dlg.FileName)
        End Using
        RefreshTree()
    End Sub

    ''' <summary>Clicks the selected topic's first strip, as a click on it in the host's map does.</summary>
    Private Sub btnClickStrip_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClickStrip.Click
        Dim t As MM.Topic = SelectedTopic()
        If t Is Nothing Then Exit Sub
        If t.ControlStripTypes.Count = 0 Then
            MessageBox.Show("The selected topic has no strip.", Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf app.ControlStripTypeRegistry.Types.ContainsKey(t.ControlStripTypes(0)) Then
            Dim cmd As MM.Command = app.ControlStripTypeRegistry.Types(t.ControlStripTypes(0)).Command
            If cmd.IsEnabled() Then cmd.DoClick()
        End If
    End Sub

    Private Sub tree_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As TreeNodeMouseClickEventArgs) Handles tree.NodeMouseDoubleClick
        If CType(e.Node.Tag, MM.Topic).ControlStripTypes.Count > 0 Then btnClickStrip.PerformClick()
    End Sub

    Private Sub btnClosePane_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClosePane.Click
        For Each pane As MM.TaskPane In app.TaskPanes
            pane.Visible = False
        Next
    End Sub

    Private Sub btnShowPane_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnShowPane.Click
        For Each pane As MM.TaskPane In app.TaskPanes
            pane.Activate()
        Next
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Try
            doc.Save()
            RefreshTree()
        Catch ex As Exception
            MessageBox.Show("The map could not be saved: " & ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
