Imports System.IO
Imports System.Threading
Imports Microsoft.Win32
Imports Mindjet.MindManager.Interop
Imports OPTiDocs

' The tests share the add-in's static state (Connect's shared fields, the registry), so they run
' one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Test helpers: one UI thread for every test, modal dialogs answered by the test, and the add-in
''' started as the host stand-in starts it, with a storage folder in a fresh temporary directory.
''' </summary>
Public Module Harness

    Private ReadOnly work As New Concurrent.BlockingCollection(Of Action)
    Private uiThread As Thread
    Private WithEvents answerTimer As System.Windows.Forms.Timer
    Private ReadOnly replies As New Queue(Of Func(Of Form, DialogResult))

    ''' <summary>What each dialog shown said: its caption and the texts of its controls.</summary>
    Public ReadOnly Shown As New List(Of String)

    ''' <summary>Runs the body on the UI thread and rethrows what it throws.</summary>
    Public Sub OnUi(ByVal body As Action)
        If uiThread Is Nothing Then
            uiThread = New Thread(Sub()
                                      answerTimer = New System.Windows.Forms.Timer With {.Interval = 50, .Enabled = True}
                                      For Each a As Action In work.GetConsumingEnumerable()
                                          a()
                                      Next
                                  End Sub) With {.IsBackground = True}
            uiThread.SetApartmentState(ApartmentState.STA)
            uiThread.Start()
        End If
        Dim failure As Exception = Nothing
        Dim done As New ManualResetEventSlim
        work.Add(Sub()
                     Shown.Clear()
                     replies.Clear()
                     Try
                         body()
                     Catch ex As Exception
                         failure = ex
                     Finally
                         done.Set()
                     End Try
                 End Sub)
        done.Wait()
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>How the next dialogs are answered, in order; one with no reply left gets OK.</summary>
    Public Sub Answer(ByVal ParamArray answers() As Func(Of Form, DialogResult))
        For Each a In answers
            replies.Enqueue(a)
        Next
    End Sub

    Public Function Reply(ByVal result As DialogResult) As Func(Of Form, DialogResult)
        Return Function(f) result
    End Function

    Private Sub answerTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles answerTimer.Tick
        For Each f As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form).ToArray()
            If f.Modal AndAlso f.Visible Then
                Shown.Add(Describe(f))
                Dim answer As Func(Of Form, DialogResult) = If(replies.Count > 0, replies.Dequeue(), Reply(DialogResult.OK))
                f.DialogResult = answer(f)
                Exit For
            End If
        Next
    End Sub

    Private Function Describe(ByVal c As Control) As String
        Dim s As String = c.Text
        ' Mono's message box draws its text, which it keeps in a private field.
        If c.GetType().Name = "MessageBoxForm" Then
            For Each field In c.GetType().GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Where(Function(x) x.FieldType Is GetType(String))
                s &= " | " & CStr(field.GetValue(c))
            Next
        End If
        For Each child As Control In c.Controls
            s &= " | " & Describe(child)
        Next
        Return s
    End Function

    ''' <summary>True when a dialog shown so far says this.</summary>
    Public Function Said(ByVal text As String) As Boolean
        Return Shown.Any(Function(s) s.Contains(text))
    End Function

    Public Function NewFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "optidocs-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

''' <summary>Clears the licence's keys, so that the next start is a first run.</summary>
    Public Sub FreshLicence()
        Registry.CurrentUser.DeleteSubKeyTree("Software\OPTiDocs 2", False)
        Registry.CurrentUser.DeleteSubKeyTree(Commons.MmSettingsKey, False)
    End Sub

    Public ReadOnly Property Settings As RegistryKey
        Get
            Return Registry.CurrentUser.CreateSubKey("Software\OPTi-Docs")
        End Get
    End Property

    ''' <summary>
    ''' Starts the add-in as the host stand-in does, on a new map, with a new storage folder and
    ''' the splash and update check off. Returns the host's application.
    ''' </summary>
    Public Function StartAddIn(Optional ByVal user As String = "Ann", Optional ByVal email As String = "ann@example.com",
                               Optional ByVal checkOnStart As String = "No", Optional ByVal updateUrl As String = "http://127.0.0.1:9/none") As Mindjet.MindManager.Interop.Application
        FreshLicence()
        Registry.CurrentUser.CreateSubKey("Software\OPTiDocs 2").SetValue("ShowSplash", 0)
        Return Start(user, email, checkOnStart, updateUrl)
    End Function

    ''' <summary>Starts the add-in with the licence's own settings as they are.</summary>
    Public Function Start(ByVal user As String, ByVal email As String, Optional ByVal checkOnStart As String = "No", Optional ByVal updateUrl As String = "http://127.0.0.1:9/none") As Mindjet.MindManager.Interop.Application
        Dim storage As String = NewFolder()
        Directory.CreateDirectory(storage & "/Document History")
        Directory.CreateDirectory(storage & "/Checked Out Documents")
        Settings.SetValue("DefaultStorageLocation", storage)
        Settings.SetValue("StorageLimit", "10")
        Settings.SetValue("UpdateURL", updateUrl)
        Settings.SetValue("ChkUpdatesOnStart", checkOnStart)

        Dim app As New Mindjet.MindManager.Interop.Application
        app.Options.UserName = user
        app.Options.UserEmail = email
        app.ActiveDocument = New Document(app, "Central")
        app.ActiveDocument.AskFileName = Function() Path.Combine(storage, "map.xml")
        Dim custom As Array = Nothing
        Dim addIn As New Connect
        addIn.OnConnection(app, Extensibility.ext_ConnectMode.ext_cm_Startup, Nothing, custom)
        ' The host shows the pane while the add-in keeps it visible.
        For Each pane As TaskPane In app.TaskPanes
            Dim content As Form = DirectCast(pane.Content, Form)
            AddHandler pane.VisibleChanged, Sub() content.Visible = pane.Visible
            pane.Visible = True
        Next
        current = addIn
        Return app
    End Function

    Private current As Connect

    ''' <summary>
    ''' Disconnects the add-in. The stand-in's objects are not COM wrappers, so the release at the
    ''' end of OnDisconnection throws ArgumentException after everything else is undone.
    ''' </summary>
    Public Sub StopAddIn()
        Dim custom As Array = Nothing
        Try
            current.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, custom)
        Catch ex As ArgumentException
        End Try
    End Sub

End Module
