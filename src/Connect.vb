' Connects the add-in to MindManager through the IDTExtensibility2 lifecycle and keeps shared
' state that other modules read. On connection it sets up options and the licence, checks that the
' host has a user name and email, loads storage settings from the current user's registry into the
' task pane form, adds that pane, registers three control strip types and starts event handling.
' Both early exits clear flg_connected, which OnDisconnection reads to choose between full
' teardown and only dropping the application reference. The strips' commands stay enabled and open
' the pane on click.
Imports System.Runtime.InteropServices
Imports Extensibility
Imports OPTiDocs.ModuleError
Imports System.Windows.Forms
Imports Mindjet.MindManager.Interop

Namespace OPTiDocs
<Guid("F2E4F855-0E94-4920-9CFE-051EF9204630"), ProgId("OPTiDocs.Connect")> _
Partial Public Class Connect
    Implements Extensibility.IDTExtensibility2

    Public Const AddinProgIdBase As String = "OPTiDocs"
    ''' <summary>
    ''' Evaluates to the same text as the ProgId attribute on the class.
    ''' </summary>
    Public Const AddinProgIdAttr As String = AddinProgIdBase & ".Connect"
    Public Const AddInProgIdSuffix As String = ".1"

    ''' <summary>
    ''' Opened writable at type initialisation; OpenSubKey returns Nothing when the key is absent,
    ''' which OnConnection handles by creating it.
    ''' </summary>
    Public Shared storageRegistryKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\OPTi-Docs", True)
    Public Shared storageRegistryValue As String
    Public Shared storageLimit As String
    Public Shared userName As String
    Public Shared userEmail As String

    Public Shared topicHyperlink As String
    Dim Regkeyx As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\clkopd")
    Dim regkeyy As Microsoft.Win32.RegistryKey

    Public Shared applicationObject As Mindjet.MindManager.Interop.Application
    Private addInInstance As Object
    Public Shared flgUserName As Boolean = False
    Public Shared flgUserEmail As Boolean = False
    Public Shared sfPath As String
    ''' <summary>
    ''' Filled once at type initialisation by calling resPath.
    ''' </summary>
    Public Shared rPath As String = resPath()
    ''' <summary>
    ''' Keeps "Empty" unless checkUserName finds a value in the host options.
    ''' </summary>
    Public Shared strUserNameMM As String = "Empty"
    Public Shared strUserEmailMM As String = "Empty"
    Public Shared DMtP As Mindjet.MindManager.Interop.TaskPane
    ''' <summary>
    ''' Created at type initialisation, so OnConnection can fill its text boxes before the pane is
    ''' added.
    ''' </summary>
    Public Shared frmDMtP As frmDMtPane = New frmDMtPane
    Public Shared csCheckedOut As Mindjet.MindManager.Interop.ControlStripType
    Public WithEvents csCheckedOutCommand As Mindjet.MindManager.Interop.Command
    Public Shared csDraft As Mindjet.MindManager.Interop.ControlStripType
    Public WithEvents csDraftCommand As Mindjet.MindManager.Interop.Command
    Public Shared csApproved As Mindjet.MindManager.Interop.ControlStripType
    Public WithEvents csApprovedCommand As Mindjet.MindManager.Interop.Command
    ''' <summary>
    ''' Starts as True and is cleared only by the two early exits in OnConnection.
    ''' </summary>
    Public Shared flg_connected As Boolean = True
    ''' <summary>
    ''' Set by frmTrialSplash, a form of another version, when it activates a trial.
    ''' </summary>
    Public Shared flg As Boolean

    'Called when the host loads the add-in
    Public Sub OnConnection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection
        Try
            applicationObject = application
            addInInstance = addInInst

            ' The licence comes first: a first run starts its own trial, and nothing more is
            ' connected without a usable licence.
            Commons.OOptions = New ClsOptions
            ' Runs before the licence test so that a first run can set up its trial.
            Commons.p_ModalSplash(False, False)
            If Not Commons.OOptions.License.HasUsableLicense Then
                flg_connected = False
                Exit Sub
            End If

            checkUserName()
            ' Both flags were just set by checkUserName, which has already told the user what is
            ' missing.
            If Not (flgUserName And flgUserEmail) Then
                flg_connected = False
                Exit Sub
            End If
            userName = applicationObject.Options.UserName
            userEmail = applicationObject.Options.UserEmail

            ' The pane's buttons write to this key, so it is created when missing.
            If storageRegistryKey Is Nothing Then storageRegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\OPTi-Docs")
            ' The "" default means an absent value gives an empty string, not Nothing, before
            ' ToString.
            storageRegistryValue = storageRegistryKey.GetValue("DefaultStorageLocation", "").ToString
            sfPath = storageRegistryValue
            frmDMtP.txbDocumentHistoryFolder.Text = storageRegistryValue
            storageLimit = storageRegistryKey.GetValue("StorageLimit", "").ToString
            frmDMtP.txbStorageLimit.Text = storageLimit

            ' The form's fields are filled first, so the pane shows the stored settings when it
            ' opens.
            DMtP = applicationObject.AddTaskPane(frmDMtP, "OPTi-Docs™")
            ' These three names must match the UnRegisterControlStripType calls in OnDisconnection
            ' and the names passed to addCS.
            csCheckedOut = applicationObject.ControlStripTypeRegistry.RegisterControlStripType("csCheckedOut")
            csCheckedOutCommand = csCheckedOut.Command
            csDraft = applicationObject.ControlStripTypeRegistry.RegisterControlStripType("csDraft")
            csDraftCommand = csDraft.Command
            csApproved = applicationObject.ControlStripTypeRegistry.RegisterControlStripType("csApproved")
            csApprovedCommand = csApproved.Command
            ' Runs only after the strips are registered; OnDisconnection calls EventDeInit before
            ' it unregisters them.
            ModuleEvents.EventInit()
            flg_connected = True

            ' Last step, so a connection is complete even before the update check runs.
            ModuleCheckForUpdates.checkUpdatesOnStart()
        Catch ex As Exception
            dealWithError(ex)
        End Try
    End Sub

    'Called when addins are updated
    Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate
    End Sub

    'Called after addins are loaded on startup
    Public Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete
    End Sub

    'Addins are unloaded prior to shutdown 
    Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown
    End Sub

    'Addins are unloaded
    Public Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection

        ' When False, no pane or strip was created, so only the application reference is dropped.
        If flg_connected Then
            'Removes all 3 control strips
            ModuleEvents.EventDeInit()
            ' The pane is hidden and its tab removed before its COM object is released below.
            DMtP.Visible = False
            DMtP.TabVisible = False
            applicationObject.ControlStripTypeRegistry.UnRegisterControlStripType("csCheckedOut")
            applicationObject.ControlStripTypeRegistry.UnRegisterControlStripType("csDraft")
            applicationObject.ControlStripTypeRegistry.UnRegisterControlStripType("csApproved")
            ' Each Command object is released before its strip type.
            Runtime.InteropServices.Marshal.ReleaseComObject(DMtP)
            Runtime.InteropServices.Marshal.ReleaseComObject(csCheckedOutCommand)
            Runtime.InteropServices.Marshal.ReleaseComObject(csCheckedOut)
            Runtime.InteropServices.Marshal.ReleaseComObject(csDraftCommand)
            Runtime.InteropServices.Marshal.ReleaseComObject(csDraft)
            Runtime.InteropServices.Marshal.ReleaseComObject(csApprovedCommand)
            Runtime.InteropServices.Marshal.ReleaseComObject(csApproved)
            applicationObject = Nothing
            ' Forces collection so that released runtime wrappers are cleaned up while the host
            ' shuts the add-in down.
            GC.Collect()
        Else
            applicationObject = Nothing
            GC.Collect()
        End If

    End Sub

    'Reports that control strip is on at load-up
    Public Sub csCheckedOutCommand_UpdateState(ByRef Enabled As Boolean, ByRef pChecked As Boolean) Handles csCheckedOutCommand.UpdateState
        ' Called whenever the host asks for the command's state; pChecked is left unchanged.
        Enabled = True
    End Sub

    'Shows Taskpane when control strip is clicked
    Public Sub csCheckedOutCommand_Click() Handles csCheckedOutCommand.Click
        ' Only a hidden pane is activated and refreshed; clicking while it is visible does
        ' nothing.
        If DMtP.Visible = False Then
            DMtP.Activate()
            ModuleRefreshTaskPane.Main()
        End If
    End Sub

    'Shows Taskpane when control strip is clicked
    Public Sub csDraftCommand_Click() Handles csDraftCommand.Click
        ' Same behaviour as the checked-out strip's click handler.
        If DMtP.Visible = False Then
            DMtP.Activate()
            ModuleRefreshTaskPane.Main()
        End If
    End Sub

    'Reports that control strip is on at load-up
    Public Sub csDraftCommand_UpdateState(ByRef Enabled As Boolean, ByRef pChecked As Boolean) Handles csDraftCommand.UpdateState
        Enabled = True
    End Sub

    'Shows Taskpane when control strip is clicked
    Public Sub csApprovedCommand_Click() Handles csApprovedCommand.Click
        ' Same behaviour as the checked-out strip's click handler.
        If DMtP.Visible = False Then
            DMtP.Activate()
            ModuleRefreshTaskPane.Main()
        End If
    End Sub

    'Reports that control strip is on at load-up
    Public Sub csApprovedCommand_UpdateState(ByRef Enabled As Boolean, ByRef pChecked As Boolean) Handles csApprovedCommand.UpdateState
        Enabled = True
    End Sub

    'Adds CS to topic
    Public Shared Sub addCS(ByVal Topic As Mindjet.MindManager.Interop.Topic, ByVal ControlStrip As String)
        ' ControlStrip names a type registered in OnConnection, for example "csDraft".
        Topic.AddControlStripType(ControlStrip)
    End Sub

    'Finds path that resources were installed to
    Public Shared Function resPath() As String
        ' Builds a folder under the Program Files special folder; it does not check that the
        ' folder exists.
        resPath = System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\Northwind Ltd\" & "\OPTi-Docs\"
    End Function

    'Checks that user name and email are stored in MindManager
    Public Sub checkUserName()
        ' Sets the two shared flags that OnConnection tests, and shows a modal notice when either
        ' value is empty. For example, a name set with an empty email gives flgUserName True and
        ' flgUserEmail False, so the notice opens.
        Try
            'Check that username is stored in MindManager
            If applicationObject.Options.UserName <> "" Then
                strUserNameMM = applicationObject.Options.UserName.ToString
                flgUserName = True
            Else
                flgUserName = False
            End If

            'Check that user email is stored in MindManager
            If applicationObject.Options.UserEmail <> "" Then
                strUserEmailMM = applicationObject.Options.UserEmail.ToString
                flgUserEmail = True
            Else
                flgUserEmail = False
            End If

            ' And on Booleans evaluates both flags; the notice covers a missing name, a missing
            ' email or both.
            If Not (flgUserName And flgUserEmail) Then
                Dim frmProcessHalted1 As New frmProcessHalted
                'Resizes notification screen

                frmProcessHalted1.Size = New System.Drawing.Size(331, 210)
                ' Sizes are set in code so the longer message fits the shared notice form.
                frmProcessHalted1.Button1.Location = New System.Drawing.Point(238, 150)
                frmProcessHalted1.GroupBox1.Size = New System.Drawing.Size(301, 130)
                frmProcessHalted1.Label1.Size = New System.Drawing.Size(291, 95)

                'Populate fields in notification screen
                frmProcessHalted1.Text = "OPTi-Docs™ Notification"
                frmProcessHalted1.GroupBox1.Text = "User Name and User Email Missing"
                ' One message covers all three missing cases.
                frmProcessHalted1.Label1.Text = "You need to have the Username and Email details completed in the MindManager Options before you can use OPTi-Docs™." & System.Environment.NewLine & System.Environment.NewLine & "You can do this by going to MindManager Options and then User Information."


                'Show notification form
                frmProcessHalted1.ShowDialog()
                ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
                ' here.
                frmProcessHalted1.Dispose()
            End If

        Catch ex As Exception
            'If an error occurs then handle it
            dealWithError(ex)
            ' After dealWithError, the full exception text is also shown to the user.
            MsgBox(ex.ToString)
        End Try
    End Sub
End Class
End Namespace
