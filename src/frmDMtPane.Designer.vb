Namespace OPTiDocs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDMtPane
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDMtPane))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tsDocumentHistoryFolderIndicator = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnAddDocument = New System.Windows.Forms.ToolStripButton()
        Me.tsbtnRemoveDocument = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnCheckOut = New System.Windows.Forms.ToolStripButton()
        Me.tsbtnCheckIn = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnEditDocument = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.HyperlinkRevisionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AttachRevisionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ViewCheckedOutDocumentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowDocumentHistoryFolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.AttachHyperlinkedDocumentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.AboutOPTiDocsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnHelp = New System.Windows.Forms.ToolStripButton()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnEditStorageLimit = New System.Windows.Forms.Button()
        Me.btnSelectDocumentHistoryFolder = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.llEmailUser = New System.Windows.Forms.LinkLabel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txbStorageLimit = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txbDocumentHistoryFolder = New System.Windows.Forms.TextBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox11 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsDocumentHistoryFolderIndicator, Me.ToolStripSeparator4, Me.tsbtnAddDocument, Me.tsbtnRemoveDocument, Me.ToolStripSeparator1, Me.tsbtnCheckOut, Me.tsbtnCheckIn, Me.ToolStripSeparator2, Me.tsbtnEditDocument, Me.ToolStripSeparator3, Me.ToolStripDropDownButton1, Me.ToolStripSeparator8, Me.tsbtnHelp})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStrip1.Size = New System.Drawing.Size(242, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tsDocumentHistoryFolderIndicator
        '
        Me.tsDocumentHistoryFolderIndicator.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsDocumentHistoryFolderIndicator.Image = My.Resources.Resources.Disconnect
        Me.tsDocumentHistoryFolderIndicator.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsDocumentHistoryFolderIndicator.Name = "tsDocumentHistoryFolderIndicator"
        Me.tsDocumentHistoryFolderIndicator.Size = New System.Drawing.Size(23, 22)
        Me.tsDocumentHistoryFolderIndicator.ToolTipText = "Connection Status of Selected File" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Connected : Online" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Dis-Connected : Offline"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'tsbtnAddDocument
        '
        Me.tsbtnAddDocument.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbtnAddDocument.Image = My.Resources.Resources.Add
        Me.tsbtnAddDocument.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnAddDocument.Name = "tsbtnAddDocument"
        Me.tsbtnAddDocument.Size = New System.Drawing.Size(23, 22)
        Me.tsbtnAddDocument.Text = "ToolStripButton1"
        Me.tsbtnAddDocument.ToolTipText = "Add a new controlled document to OPTi-Docs™"
        '
        'tsbtnRemoveDocument
        '
        Me.tsbtnRemoveDocument.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbtnRemoveDocument.Image = CType(resources.GetObject("tsbtnRemoveDocument.Image"), System.Drawing.Image)
        Me.tsbtnRemoveDocument.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnRemoveDocument.Name = "tsbtnRemoveDocument"
        Me.tsbtnRemoveDocument.Size = New System.Drawing.Size(23, 22)
        Me.tsbtnRemoveDocument.Text = "ToolStripButton2"
        Me.tsbtnRemoveDocument.ToolTipText = "Remove a controlled document from OPTi-Docs™"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'tsbtnCheckOut
        '
        Me.tsbtnCheckOut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbtnCheckOut.Image = My.Resources.Resources.document_flat_export
        Me.tsbtnCheckOut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnCheckOut.Name = "tsbtnCheckOut"
        Me.tsbtnCheckOut.Size = New System.Drawing.Size(23, 22)
        Me.tsbtnCheckOut.Text = "ToolStripButton3"
        Me.tsbtnCheckOut.ToolTipText = "Check out a controlled document for editing"
        '
        'tsbtnCheckIn
        '
        Me.tsbtnCheckIn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbtnCheckIn.Image = My.Resources.Resources.document_flat_import
        Me.tsbtnCheckIn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnCheckIn.Name = "tsbtnCheckIn"
        Me.tsbtnCheckIn.Size = New System.Drawing.Size(23, 22)
        Me.tsbtnCheckIn.Text = "ToolStripButton4"
        Me.tsbtnCheckIn.ToolTipText = "Check in a controlled document that has been edited"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'tsbtnEditDocument
        '
        Me.tsbtnEditDocument.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbtnEditDocument.Image = My.Resources.Resources.document_flat_edit
        Me.tsbtnEditDocument.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnEditDocument.Name = "tsbtnEditDocument"
        Me.tsbtnEditDocument.Size = New System.Drawing.Size(23, 22)
        Me.tsbtnEditDocument.Text = "ToolStripButton5"
        Me.tsbtnEditDocument.ToolTipText = "Edit a checked out controlled document"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripDropDownButton1
        '
        Me.ToolStripDropDownButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HyperlinkRevisionsToolStripMenuItem, Me.AttachRevisionsToolStripMenuItem, Me.ToolStripSeparator6, Me.ViewCheckedOutDocumentsToolStripMenuItem, Me.ShowDocumentHistoryFolderToolStripMenuItem, Me.ToolStripSeparator7, Me.AttachHyperlinkedDocumentToolStripMenuItem, Me.ToolStripSeparator5, Me.AboutOPTiDocsToolStripMenuItem})
        Me.ToolStripDropDownButton1.Image = My.Resources.Resources.settings_options
        Me.ToolStripDropDownButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        Me.ToolStripDropDownButton1.Size = New System.Drawing.Size(29, 22)
        Me.ToolStripDropDownButton1.Text = "ToolStripDropDownButton1"
        Me.ToolStripDropDownButton1.ToolTipText = "Action/Tools Menu:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Perform additional document actions and" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "access OPTi-Docs™ tools"
        '
        'HyperlinkRevisionsToolStripMenuItem
        '
        Me.HyperlinkRevisionsToolStripMenuItem.Image = My.Resources.Resources.document_flat_link
        Me.HyperlinkRevisionsToolStripMenuItem.Name = "HyperlinkRevisionsToolStripMenuItem"
        Me.HyperlinkRevisionsToolStripMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.HyperlinkRevisionsToolStripMenuItem.Text = "Hyperlink Revisions to Topic"
        Me.HyperlinkRevisionsToolStripMenuItem.ToolTipText = "Creates hyperlinks to the revisions of the controlled document" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "on a newSub-Topic and includes a Cha" & _
    "nge Log txt file."
        '
        'AttachRevisionsToolStripMenuItem
        '
        Me.AttachRevisionsToolStripMenuItem.Image = My.Resources.Resources.document_attach
        Me.AttachRevisionsToolStripMenuItem.Name = "AttachRevisionsToolStripMenuItem"
        Me.AttachRevisionsToolStripMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.AttachRevisionsToolStripMenuItem.Text = "Attach Revisions to Topic"
        Me.AttachRevisionsToolStripMenuItem.ToolTipText = "Attaches the revisions of the controlled document to the" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "current Topic and includes a Change Log txt f" & _
    "ile."
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(236, 6)
        '
        'ViewCheckedOutDocumentsToolStripMenuItem
        '
        Me.ViewCheckedOutDocumentsToolStripMenuItem.Image = My.Resources.Resources.document_flat_find
        Me.ViewCheckedOutDocumentsToolStripMenuItem.Name = "ViewCheckedOutDocumentsToolStripMenuItem"
        Me.ViewCheckedOutDocumentsToolStripMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.ViewCheckedOutDocumentsToolStripMenuItem.Text = "View Checked Out Documents"
        Me.ViewCheckedOutDocumentsToolStripMenuItem.ToolTipText = "Opens the Checked Out Documents folder."
        '
        'ShowDocumentHistoryFolderToolStripMenuItem
        '
        Me.ShowDocumentHistoryFolderToolStripMenuItem.Image = My.Resources.Resources.folder_open_find
        Me.ShowDocumentHistoryFolderToolStripMenuItem.Name = "ShowDocumentHistoryFolderToolStripMenuItem"
        Me.ShowDocumentHistoryFolderToolStripMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.ShowDocumentHistoryFolderToolStripMenuItem.Text = "Show Document History Folder"
        Me.ShowDocumentHistoryFolderToolStripMenuItem.ToolTipText = "Opens the Document History folder."
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(236, 6)
        '
        'AttachHyperlinkedDocumentToolStripMenuItem
        '
        Me.AttachHyperlinkedDocumentToolStripMenuItem.Image = My.Resources.Resources.attach
        Me.AttachHyperlinkedDocumentToolStripMenuItem.Name = "AttachHyperlinkedDocumentToolStripMenuItem"
        Me.AttachHyperlinkedDocumentToolStripMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.AttachHyperlinkedDocumentToolStripMenuItem.Text = "Attach Hyperlinked Document"
        Me.AttachHyperlinkedDocumentToolStripMenuItem.ToolTipText = "Converts a standard hyperlinked docuemnt into an" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "attachment on the selected Topic."
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(236, 6)
        '
        'AboutOPTiDocsToolStripMenuItem
        '
        Me.AboutOPTiDocsToolStripMenuItem.Image = My.Resources.Resources.help
        Me.AboutOPTiDocsToolStripMenuItem.Name = "AboutOPTiDocsToolStripMenuItem"
        Me.AboutOPTiDocsToolStripMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.AboutOPTiDocsToolStripMenuItem.Text = "About OPTi-Docs™"
        Me.AboutOPTiDocsToolStripMenuItem.ToolTipText = "Information about the OPTi-Docs™ application."
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 25)
        '
        'tsbtnHelp
        '
        Me.tsbtnHelp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbtnHelp.Image = My.Resources.Resources.help2
        Me.tsbtnHelp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnHelp.Name = "tsbtnHelp"
        Me.tsbtnHelp.Size = New System.Drawing.Size(23, 22)
        Me.tsbtnHelp.Text = "ToolStripButton6"
        Me.tsbtnHelp.ToolTipText = "OPTi-Docs™ Guide"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Advanced.png")
        Me.ImageList1.Images.SetKeyName(1, "Properties.png")
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "ApprovedDoc.png")
        Me.ImageList2.Images.SetKeyName(1, "CheckedOut.png")
        Me.ImageList2.Images.SetKeyName(2, "Text file.png")
        '
        'btnEditStorageLimit
        '
        Me.btnEditStorageLimit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnEditStorageLimit.BackgroundImage = My.Resources.Resources.Data
        Me.btnEditStorageLimit.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnEditStorageLimit.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.btnEditStorageLimit.FlatAppearance.MouseOverBackColor = System.Drawing.Color.AliceBlue
        Me.btnEditStorageLimit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnEditStorageLimit.Location = New System.Drawing.Point(202, 93)
        Me.btnEditStorageLimit.Name = "btnEditStorageLimit"
        Me.btnEditStorageLimit.Size = New System.Drawing.Size(28, 28)
        Me.btnEditStorageLimit.TabIndex = 76
        Me.btnEditStorageLimit.TabStop = False
        Me.ToolTip1.SetToolTip(Me.btnEditStorageLimit, "Edit/Save Document History folder size")
        Me.btnEditStorageLimit.UseVisualStyleBackColor = True
        '
        'btnSelectDocumentHistoryFolder
        '
        Me.btnSelectDocumentHistoryFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelectDocumentHistoryFolder.BackgroundImage = My.Resources.Resources.DocHistory
        Me.btnSelectDocumentHistoryFolder.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnSelectDocumentHistoryFolder.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.btnSelectDocumentHistoryFolder.FlatAppearance.MouseOverBackColor = System.Drawing.Color.AliceBlue
        Me.btnSelectDocumentHistoryFolder.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSelectDocumentHistoryFolder.Location = New System.Drawing.Point(202, 30)
        Me.btnSelectDocumentHistoryFolder.Name = "btnSelectDocumentHistoryFolder"
        Me.btnSelectDocumentHistoryFolder.Size = New System.Drawing.Size(28, 28)
        Me.btnSelectDocumentHistoryFolder.TabIndex = 75
        Me.btnSelectDocumentHistoryFolder.TabStop = False
        Me.ToolTip1.SetToolTip(Me.btnSelectDocumentHistoryFolder, "Change Document History Folder")
        Me.btnSelectDocumentHistoryFolder.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.OPTiDCSIconRedX
        Me.PictureBox1.Location = New System.Drawing.Point(6, 16)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(64, 64)
        Me.PictureBox1.TabIndex = 17
        Me.PictureBox1.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox1, "Document Status:-" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Red: Checked Out" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Amber: Draft" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "" & _
        "Green: Approved")
        '
        'llEmailUser
        '
        Me.llEmailUser.AutoSize = True
        Me.llEmailUser.Location = New System.Drawing.Point(118, 152)
        Me.llEmailUser.Name = "llEmailUser"
        Me.llEmailUser.Size = New System.Drawing.Size(59, 13)
        Me.llEmailUser.TabIndex = 67
        Me.llEmailUser.TabStop = True
        Me.llEmailUser.Text = "LinkLabel1"
        Me.ToolTip1.SetToolTip(Me.llEmailUser, "Send email to current holder of document")
        Me.llEmailUser.Visible = False
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ToolStrip1)
        Me.SplitContainer1.Panel1MinSize = 160
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.LinkLabel1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.GroupBox1)
        Me.SplitContainer1.Size = New System.Drawing.Size(242, 767)
        Me.SplitContainer1.SplitterDistance = 160
        Me.SplitContainer1.SplitterWidth = 2
        Me.SplitContainer1.TabIndex = 1
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.btnEditStorageLimit)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.txbStorageLimit)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.txbDocumentHistoryFolder)
        Me.GroupBox2.Controls.Add(Me.ProgressBar1)
        Me.GroupBox2.Controls.Add(Me.btnSelectDocumentHistoryFolder)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(0, 25)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(242, 135)
        Me.GroupBox2.TabIndex = 77
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Settings"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(125, 101)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(41, 13)
        Me.Label13.TabIndex = 74
        Me.Label13.Text = "Mbytes"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(12, 101)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(71, 13)
        Me.Label12.TabIndex = 72
        Me.Label12.Text = "Storage Limit:"
        '
        'txbStorageLimit
        '
        Me.txbStorageLimit.Enabled = False
        Me.txbStorageLimit.Location = New System.Drawing.Point(89, 98)
        Me.txbStorageLimit.Name = "txbStorageLimit"
        Me.txbStorageLimit.Size = New System.Drawing.Size(30, 20)
        Me.txbStorageLimit.TabIndex = 73
        Me.txbStorageLimit.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(12, 18)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(126, 13)
        Me.Label9.TabIndex = 68
        Me.Label9.Text = "Document History Folder:"
        '
        'txbDocumentHistoryFolder
        '
        Me.txbDocumentHistoryFolder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txbDocumentHistoryFolder.Enabled = False
        Me.txbDocumentHistoryFolder.Location = New System.Drawing.Point(12, 35)
        Me.txbDocumentHistoryFolder.Name = "txbDocumentHistoryFolder"
        Me.txbDocumentHistoryFolder.Size = New System.Drawing.Size(181, 20)
        Me.txbDocumentHistoryFolder.TabIndex = 69
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 74)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(218, 13)
        Me.ProgressBar1.TabIndex = 71
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(12, 58)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(160, 13)
        Me.Label8.TabIndex = 70
        Me.Label8.Text = "Document History Folder Usage:"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(3, 609)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(154, 13)
        Me.LinkLabel1.TabIndex = 72
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Copyright Contoso Software 2014"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.TextBox5)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.llEmailUser)
        Me.GroupBox1.Controls.Add(Me.TextBox11)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.TextBox6)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.TextBox4)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(242, 606)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Document Details"
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.PictureBox1)
        Me.GroupBox3.Location = New System.Drawing.Point(155, 58)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(77, 88)
        Me.GroupBox3.TabIndex = 70
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Status"
        '
        'TextBox5
        '
        Me.TextBox5.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox5.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.TextBox5.Location = New System.Drawing.Point(10, 188)
        Me.TextBox5.Multiline = True
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.ReadOnly = True
        Me.TextBox5.Size = New System.Drawing.Size(222, 412)
        Me.TextBox5.TabIndex = 69
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(10, 172)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(68, 13)
        Me.Label5.TabIndex = 68
        Me.Label5.Text = "Change Log:"
        '
        'TextBox11
        '
        Me.TextBox11.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.TextBox11.Location = New System.Drawing.Point(10, 149)
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.ReadOnly = True
        Me.TextBox11.Size = New System.Drawing.Size(102, 20)
        Me.TextBox11.TabIndex = 66
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(10, 133)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(40, 13)
        Me.Label14.TabIndex = 65
        Me.Label14.Text = "Status:"
        '
        'TextBox6
        '
        Me.TextBox6.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.TextBox6.Location = New System.Drawing.Point(10, 110)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.ReadOnly = True
        Me.TextBox6.Size = New System.Drawing.Size(37, 20)
        Me.TextBox6.TabIndex = 64
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(10, 94)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 13)
        Me.Label6.TabIndex = 63
        Me.Label6.Text = "Current Revision:"
        '
        'TextBox4
        '
        Me.TextBox4.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.TextBox4.Location = New System.Drawing.Point(10, 71)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.ReadOnly = True
        Me.TextBox4.Size = New System.Drawing.Size(124, 20)
        Me.TextBox4.TabIndex = 62
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 55)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(73, 13)
        Me.Label4.TabIndex = 61
        Me.Label4.Text = "Last Modified:"
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.TextBox1.Location = New System.Drawing.Point(10, 32)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(222, 20)
        Me.TextBox1.TabIndex = 60
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(52, 13)
        Me.Label1.TabIndex = 59
        Me.Label1.Text = "Filename:"
        '
        'frmDMtPane
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ClientSize = New System.Drawing.Size(242, 767)
        Me.Controls.Add(Me.SplitContainer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmDMtPane"
        Me.Text = "frmDMtPane"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbtnAddDocument As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbtnRemoveDocument As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbtnCheckOut As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbtnCheckIn As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbtnEditDocument As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbtnHelp As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Friend WithEvents tsDocumentHistoryFolderIndicator As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripDropDownButton1 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents HyperlinkRevisionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AttachRevisionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewCheckedOutDocumentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowDocumentHistoryFolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AttachHyperlinkedDocumentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AboutOPTiDocsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txbStorageLimit As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txbDocumentHistoryFolder As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents btnEditStorageLimit As System.Windows.Forms.Button
    Friend WithEvents btnSelectDocumentHistoryFolder As System.Windows.Forms.Button
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents llEmailUser As System.Windows.Forms.LinkLabel
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
End Class
End Namespace
