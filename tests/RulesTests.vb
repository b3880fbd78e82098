Imports System.IO
Imports Microsoft.Win32
Imports OPTiDocs

''' <summary>
''' The rules the actions rest on: the licence, the key's hash, the text helpers and the file checks.
''' </summary>
Public Class RulesTests

    ''' <summary>Clears the licence's keys, so the next ClsOptions is a first run.</summary>
    Private Shared Sub FirstRun()
        Connect.applicationObject = New Mindjet.MindManager.Interop.Application
        FreshLicence()
    End Sub

    <Fact>
    Public Sub FirstRunStartsAUsableTrial()
        OnUi(Sub()
                 FirstRun()
                 Dim options As New ClsOptions
                 Assert.True(options.License.HasUsableLicense)
                 Assert.Equal(ClsLicense.EnumLicenseKeyStatus.LksUnexpired, options.License.LicenseStatus)
                 Assert.Equal(ClsLicense.EnumKeyRole.KrTrial, options.License.KeyRole)
                 Assert.InRange(options.License.DaysLeft, 15, 16)
                 ' The trial is kept: a second start reads the same key and starts no new one.
                 Dim again As New ClsOptions
                 Assert.Equal(options.License.KeyTextRaw, again.License.KeyTextRaw)
             End Sub)
    End Sub

    <Fact>
    Public Sub KeysThatAreNotUsable()
        OnUi(Sub()
                 FirstRun()
                 Dim options As New ClsOptions
                 Dim key As String = options.License.KeyTextRaw
                 Dim parts() As String = key.Split("-"c)
                 ' The same key with a changed checksum is invalid.
                 options.License.KeyText = String.Join("-", parts(0), parts(1), parts(2), "0" & parts(3))
                 Assert.Equal(ClsLicense.EnumLicenseKeyStatus.LksInvalid, options.License.LicenseStatus)
                 Assert.False(options.License.HasUsableLicense)
                 Assert.True(options.ForceSplash)
                 ' Text that is not a key at all is invalid too.
                 options.License.KeyText = "not a key"
                 Assert.Equal(ClsLicense.EnumLicenseKeyStatus.LksInvalid, options.License.LicenseStatus)
                 ' A trial whose date has passed is expired.
                 FirstRun()
                 Dim lapsed As New ClsLicense(818, 5)
                 lapsed.SetTrial(False, 818, -3, 5)
                 Assert.Equal(ClsLicense.EnumLicenseKeyStatus.LksExpired, lapsed.LicenseStatus)
                 Assert.False(lapsed.HasUsableLicense)
                 Assert.Equal(0, lapsed.DaysLeft)
             End Sub)
    End Sub

    <Fact>
    Public Sub HashAndPlugBoard()
        OnUi(Sub()
                 ' "A": 319 + 29 + 65 = 413 = hex 19D, given as plugboard("19"), hex(3 * 3), "D".
                 Assert.Equal("0C9D", Commons.f_Hash("A"))
                 Assert.NotEqual(Commons.f_Hash("AB"), Commons.f_Hash("BA"))
                 ' Each hex digit goes through the board, anything else passes; then reversed.
                 Assert.Equal("49", Commons.f_PlugBoard("0f"))
                 Assert.Equal("CG", Commons.f_PlugBoard("G1"))
                 Assert.Equal("key 1", Commons.f_Unserialise(Commons.f_Serialise("key 1")))
             End Sub)
    End Sub

    <Fact>
    Public Sub FormatAndWrap()
        OnUi(Sub()
                 Connect.applicationObject = New Mindjet.MindManager.Interop.Application
                 Assert.Equal("2 of 3" & vbCrLf & "OPTi-Docs™" & vbLf & "%3%",
                              Commons.f_Format("%1% of %2%%n%%appname%%lf%%3%", "2", "3"))
                 Assert.Equal("aaaa bbbb" & vbCrLf & "cccc", Commons.f_Wrap("aaaa bbbb cccc", 10))
                 ' A word longer than the line is cut; a line break already there is kept.
                 Assert.Equal("abcd" & vbCrLf & "efg" & vbCrLf & "h", Commons.f_Wrap("abcdefg" & vbLf & "h", 4))
             End Sub)
    End Sub

    <Fact>
    Public Sub CompareFilesAndFileInUse()
        OnUi(Sub()
                 Dim folder As String = NewFolder()
                 Dim one As String = Path.Combine(folder, "one.txt")
                 Dim two As String = Path.Combine(folder, "two.txt")
                 File.WriteAllText(one, "abc")
                 File.WriteAllText(two, "abc")
                 Assert.True(ModuleCompareFiles.CompareFiles(one, two))
                 File.WriteAllText(two, "abd")
                 Assert.False(ModuleCompareFiles.CompareFiles(one, two))
                 File.WriteAllText(two, "abcd")
                 Assert.False(ModuleCompareFiles.CompareFiles(one, two))
                 ' A file that another program reads is compared too.
                 Using reader As New FileStream(one, FileMode.Open, FileAccess.Read, FileShare.Read)
                     Assert.False(ModuleCompareFiles.CompareFiles(one, two))
                 End Using
                 ' A missing second file throws, and leaves the first one closed.
                 Assert.Throws(Of FileNotFoundException)(Function() ModuleCompareFiles.CompareFiles(one, Path.Combine(folder, "missing.txt")))

                 Assert.False(ModuleFileUseCheck.isFileOpen(one))
                 Using held As New FileStream(one, FileMode.Open, FileAccess.Read, FileShare.None)
                     Assert.True(ModuleFileUseCheck.isFileOpen(one))
                 End Using
                 Assert.True(ModuleFileUseCheck.isFileOpen(Path.Combine(folder, "missing.txt")))
             End Sub)
    End Sub

    <Fact>
    Public Sub FolderSize()
        OnUi(Sub()
                 Dim folder As String = NewFolder()
                 File.WriteAllBytes(Path.Combine(folder, "a"), New Byte(99) {})
                 Directory.CreateDirectory(Path.Combine(folder, "sub"))
                 File.WriteAllBytes(Path.Combine(folder, "sub", "b"), New Byte(49) {})
                 Assert.Equal(150L, ModuleDirectory.GetFolderSize(folder, True))
                 Assert.Equal(100L, ModuleDirectory.GetFolderSize(folder, False))
                 ' A missing folder gives -1, and the error is reported.
                 Assert.Equal(-1L, ModuleDirectory.GetFolderSize(Path.Combine(folder, "none"), True))
                 Assert.Single(Shown)
             End Sub)
    End Sub

End Class
