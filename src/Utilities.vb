' Helpers that report the add-in assembly's version, the running host's version and branding, a
' library folder from the current user's registry, and language names. Host lookups form a chain:
' f_GetHostBase and f_GetTargetHostEdition branch on f_GetRunningHostVersionMajor, which parses
' f_GetRunningHostVersion, which reads Connect.applicationObject.Version. Each link caches its
' first non-empty result in a Static local, so an empty cached value means the lookup runs again
' on the next call.
Imports Microsoft.VisualBasic
Imports System
Imports Microsoft.Win32
Imports System.Globalization
Imports System.Reflection
Imports System.Runtime.InteropServices.Marshal
Imports System.Xml.XPath
Imports Mindjet.MindManager.Interop
Namespace OPTiDocs
Module Utilities

#Region " Const "
    Friend Const KButtonWidth As Integer = 85
    Friend Const KButtonHeight As Integer = 24
    Friend Const KFormPadding As Integer = 10
    Friend Const KPanePadding As Integer = 6
#End Region


    Friend Function f_GetAppVersion() As String
        Return Assembly.GetExecutingAssembly.GetName.Version.Major.ToString & "." & Assembly.GetExecutingAssembly.GetName.Version.Minor.ToString
    End Function

    Friend Function f_GetAppBuild() As String
        Return Assembly.GetExecutingAssembly.GetName.Version.Major.ToString & "." & Assembly.GetExecutingAssembly.GetName.Version.Minor.ToString & "." & Assembly.GetExecutingAssembly.GetName.Version.Build.ToString
    End Function

    Friend Function f_GetHostBase() As String
        Static _hostBase As String = String.Empty
        If _hostBase.Length = 0 Then
            ' The default is set before the version chain, so an unlisted major such as "12"
            ' yields "Host", and that value is cached for later calls.
            _hostBase = "Host"
            If f_GetRunningHostVersionMajor() = "7" Then
                _hostBase = "MindManager"
            ElseIf f_GetRunningHostVersionMajor() = "8" Then
                _hostBase = "MindManager"
            ElseIf f_GetRunningHostVersionMajor() = "9" Then
                _hostBase = "MindManager"
            ElseIf f_GetRunningHostVersionMajor() = "10" Then
                _hostBase = "MindManager"
            ElseIf f_GetRunningHostVersionMajor() = "11" Then
                ' Only major "11" maps to "Mindjet"; the other listed majors give "MindManager".
                _hostBase = "Mindjet"
            ElseIf f_GetRunningHostVersionMajor() = "14" Then
                _hostBase = "MindManager"
            ElseIf f_GetRunningHostVersionMajor() = "15" Then
                _hostBase = "MindManager"
            End If
        End If
        Return _hostBase
    End Function

    Friend Function f_GetTargetHostEdition() As String
        Static _targetHostEdition As String = String.Empty
        ' An unlisted or empty major leaves the value empty, so this returns "" and repeats the
        ' lookup on every call.
        If _targetHostEdition.Length = 0 Then
            If f_GetRunningHostVersionMajor() = "7" Then
                _targetHostEdition = "7"
            ElseIf f_GetRunningHostVersionMajor() = "8" Then
                _targetHostEdition = "8"
            ElseIf f_GetRunningHostVersionMajor() = "9" Then
                _targetHostEdition = "9"
            ElseIf f_GetRunningHostVersionMajor() = "10" Then
                _targetHostEdition = "10"
            ElseIf f_GetRunningHostVersionMajor() = "11" Then
                _targetHostEdition = "11"
            ElseIf f_GetRunningHostVersionMajor() = "14" Then
                _targetHostEdition = "14"
            ElseIf f_GetRunningHostVersionMajor() = "15" Then
                _targetHostEdition = "15"
            End If
        End If
        Return _targetHostEdition
    End Function

    Friend Function f_GetRunningHostVersion() As String
        Static _runningHostVersion As String = String.Empty
        If _runningHostVersion.Length = 0 Then
            ' If the host reports an empty version, nothing is cached and the host is asked again
            ' next time.
            _runningHostVersion = Connect.applicationObject.Version
        End If
        Return _runningHostVersion
    End Function

    Friend Function f_GetRunningHostVersionMajor() As String
        Static _runningHostVersionMajor As String = String.Empty
        If _runningHostVersionMajor.Length = 0 Then
            Try
                ' Takes the text before the first dot, e.g. "15.1.0" gives "15". With no dot,
                ' IndexOf returns -1 and Substring throws, so the result stays empty.
                _runningHostVersionMajor = f_GetRunningHostVersion.Substring(0, f_GetRunningHostVersion.IndexOf("."))
            Catch ex As Exception
                _runningHostVersionMajor = String.Empty
            End Try
        End If
        Return _runningHostVersionMajor
    End Function


    Friend Function f_GetMMLocalLibraryDirectory() As String
        Dim _libFolder As String = ""
        Try
            ' A missing key returns Nothing and the function returns ""; any exception while
            ' reading also gives "".
            Dim _keyMMSettings As RegistryKey = Registry.CurrentUser.OpenSubKey(Commons.MmSettingsKey)
            If Not _keyMMSettings Is Nothing Then
                _libFolder = CType(_keyMMSettings.GetValue("LocalLibraryDirectory", ""), String)
                _keyMMSettings.Close()
            End If
        Catch ex As Exception
            _libFolder = ""
        End Try
        Return _libFolder
    End Function

    Friend Function f_GetWindowsLanguageName() As String
        ' Uses the current thread culture, e.g. en-US gives "ENU".
        Return CultureInfo.CurrentCulture.ThreeLetterWindowsLanguageName
    End Function

    Friend Function f_GetMMLanguage() As String
        Return Commons.MMindManager.MindManagerLanguage
    End Function

End Module
End Namespace
