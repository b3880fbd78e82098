Imports System.Net
Imports OPTiDocs
Imports SiteStandIn

''' <summary>
''' The update check against the vendor site's stand-in on a free loopback port, reached as a proxy
''' (as http_proxy makes it for a run).
''' </summary>
Public Class UpdateTests

    ''' <summary>
    ''' The site serves only Current. As the tests below check, an UpdateURL of Current gives no
    ''' update, while the other address gets an update offered.
    ''' </summary>
    Private Const Current As String = "http://www.docvendor.example/opti-docs/current"

    ''' <summary>Runs the body with the site serving Current and the proxy pointed at it.</summary>
    Private Shared Sub WithSite(ByVal body As Action)
        Dim site As New VendorSite({Current})
        ' Start(0) lets the site take any free port, which is read back through site.Port to build
        ' the proxy address.
        site.Start(0)
        ' The default proxy is saved and then restored in Finally, and the site is stopped even
        ' when the body fails. Without this, later tests would send requests to a port nobody
        ' listens on.
        Dim proxy As IWebProxy = WebRequest.DefaultWebProxy
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & site.Port)
        Try
            OnUi(body)
        Finally
            WebRequest.DefaultWebProxy = proxy
            site.Stop()
        End Try
    End Sub

    ''' <summary>Answers frmUpdater with OK, first setting its box to check unless check is Nothing.</summary>
    Private Shared Function Updater(ByVal check As Boolean?, Optional ByVal seen As List(Of frmUpdater) = Nothing) As Func(Of Form, DialogResult)
        ' The form is added to seen before the box is touched. When check is Nothing the box keeps
        ' the state the form gave it, so a test can inspect that state.
        Return Function(f)
                   Dim form = DirectCast(f, frmUpdater)
                   If seen IsNot Nothing Then seen.Add(form)
                   If check.HasValue Then form.CheckBox1.Checked = check.Value
                   Return DialogResult.OK
               End Function
    End Function

    <Fact>
    Public Sub StartAsksOnlyWhenAnUpdateIsOut()
        WithSite(Sub()
                     Dim seen As New List(Of frmUpdater)
                     Answer(Updater(Nothing, seen))
                     StartAddIn(checkOnStart:="Yes", updateUrl:="http://www.docvendor.example/opti-docs/old")
                     Assert.True(Said("There is an update available"))
                     ' Button2 is shown only when an update is out. CheckBox1 is left as the form
                     ' set it and comes up ticked, and ChkUpdatesOnStart stays "Yes".
                     Assert.True(seen(0).Button2.Visible)
                     Assert.True(seen(0).CheckBox1.Checked)
                     Assert.Equal("Yes", Settings.GetValue("ChkUpdatesOnStart"))
                     StopAddIn()

                     ' Shown is cleared before each start, so Assert.Empty sees only that start. A
                     ' URL equal to Current shows nothing, and "No" skips the check even with the
                     ' old URL.
                     Shown.Clear()
                     StartAddIn(checkOnStart:="Yes", updateUrl:=Current)
                     Assert.Empty(Shown)
                     StopAddIn()

                     Shown.Clear()
                     StartAddIn(checkOnStart:="No", updateUrl:="http://www.docvendor.example/opti-docs/old")
                     Assert.Empty(Shown)
                     StopAddIn()
                 End Sub)
    End Sub

    <Fact>
    Public Sub CheckSaysWhetherThereIsAnUpdate()
        WithSite(Sub()
                     Dim seen As New List(Of frmUpdater)
                     ' checkUpdates called directly runs although ChkUpdatesOnStart is "No".
                     ' Ticking the box in the dialog writes "Yes" back to the setting.
                     Settings.SetValue("ChkUpdatesOnStart", "No")
                     Settings.SetValue("UpdateURL", Current)
                     Answer(Updater(True, seen))
                     ModuleCheckForUpdates.checkUpdates()
                     Assert.True(Said("There are no updates available"))
                     ' Button2 stays hidden when there is no update.
                     Assert.False(seen(0).Button2.Visible)
                     Assert.Equal("Yes", Settings.GetValue("ChkUpdatesOnStart"))

                     Settings.SetValue("UpdateURL", "http://www.docvendor.example/opti-docs/old")
                     ' A new answer is needed for the second dialog, and seen keeps both forms, so
                     ' the second one is seen(1).
                     Answer(Updater(True, seen))
                     ModuleCheckForUpdates.checkUpdates()
                     Assert.True(Said("There is an update available"))
                     Assert.True(seen(1).Button2.Visible)
                 End Sub)
    End Sub

    <Fact>
    Public Sub CheckWithoutTheSiteReportsTheConnection()
        Dim proxy As IWebProxy = WebRequest.DefaultWebProxy
        ' Nothing listens on port 9 of the loopback.
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:9")
        Try
            OnUi(Sub()
                     Settings.SetValue("UpdateURL", Current)
                     Settings.SetValue("ChkUpdatesOnStart", "Yes")
                     ModuleCheckForUpdates.checkUpdates()
                     Assert.True(Said("problem with your Internet connection"))
                 End Sub)
        Finally
            WebRequest.DefaultWebProxy = proxy
        End Try
    End Sub

End Class
