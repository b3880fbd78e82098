Imports System.Reflection
Imports Microsoft.Win32
Imports Mindjet.MindManager.Interop

Namespace OPTiDocs
Friend Module Commons

    ' #### 1.8.3069.18588 Added module

#Region "Constants"

    ' Delimiters.
    ' We can't code newlines in resource text because the PPT PlugIn reads LF in / out of PPT and replaces it with CR.
    ' Similarly, CR gets translated on the way out of PPT to LF.
    ' And in the Command line, LF gets swallowed, so we can't use the literal format "^n" either to get newlines through.
    ' To get around these issues, we can code %lf% in resource text to mean a literal LF in MM.
    ' and %cr% to mean carraige return (LF in MM, LF in PPT).
    Friend Const Lf As String = "%lf%"
    Friend Const Cr As String = "%cr%"

    ' Indent
    Friend Const NNoIndex As Integer = -99999

    ' Coordinate value that indicates 'not a real coordinate.'
    Friend Const KNotACoord As Single = 987654.3

    ' Text indicating no tags
    Friend Const NoTag As String = "No tag"

    ' There are often places where we need to generate similar but non-essential white space, like 
    ' tooltips for names in the Browse window, or the text for the command line.
    Friend Const Indent As String = "  "

    ' The names of options that control tooltip values
    Friend Const MmLocalLibraryDirectory As String = "LocalLibraryDirectory"

    ' Passwords for scramble encode/decode and for ClsOptions.
    Friend Const Scramble As String = "dk9w &i*"
    ''' <summary>
    ''' Sixteen characters, one for each hex digit 0 to F. f_PlugBoard replaces a digit of value n
    ''' with the character at index n, so the length must stay 16.
    ''' </summary>
    Private Const PlugBoard As String = "9C5BF2A7E0631D84"

    Friend Const ChmFileExt As String = ".chm"
    Friend Const ChmApp As String = "hh.exe"
    Friend Const MmapFileExt As String = ".mmap"

#End Region

#Region "Variables"
    ' Options object
    Friend OOptions As ClsOptions

    Friend MmSettingsKey As String = "Software\Mindjet\MindManager\20\Settings"

    Friend MMindManager As Application = Nothing

#Region "PopUps"

    Friend OFrmSplash As FrmSplash = Nothing

#End Region

    ' OPTiDocs mmom version
    Friend SMmomVersion As String = ""

    ' URL schemes that aren't files
    Friend SNonFilePrefixes() As String = {"http:", "https:", "ftp:", "telnet:", "mailto:"}
    ''' <summary>
    ''' SWebLinkPrefixes plus SEmailLinkPrefixes hold the same schemes as SNonFilePrefixes, so add a
    ''' new scheme to both lists.
    ''' </summary>
    Friend SWebLinkPrefixes() As String = {"http:", "https:", "ftp:", "telnet:"}
    Friend SEmailLinkPrefixes() As String = {"mailto:"}

#End Region

#Region "User interface"

    ''' <summary>
    ''' ShowDialog blocks until the splash closes. bForce shows it even when the ShowSplash option
    ''' is off.
    ''' </summary>
    Friend Sub p_ModalSplash(ByVal bForce As Boolean, _
                             ByVal bShowAsAboutDialogue As Boolean)
        ' #### 1.5.2068.11092 Fixed bug of splash appearing during QA if OuputCWarn option is set (fn -QA option).
        ' Note that the -QA option forces ModalSplash to be called to dismiss startup splash
        If OOptions.ShowSplash Or bForce Then
            OFrmSplash = New FrmSplash
            OFrmSplash.ShowDialog()
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
            ' Clearing the shared reference then lets other code see that no splash is up.
            OFrmSplash.Dispose()
            OFrmSplash = Nothing
        End If
    End Sub

    Friend Sub p_TimedSplash(ByVal bShow As Boolean)
        If OFrmSplash Is Nothing And OOptions.ShowSplash Then
            OFrmSplash = New FrmSplash
        End If
    End Sub

#End Region

#Region "Debugging"

    ''' <summary>
    ''' sMessage must not be Nothing because its Length is read. The report goes to the trace before
    ''' the message box, so it is logged even while the modal box waits.
    ''' </summary>
    Friend Sub p_HandleError(ByVal sContext As String, ByVal sMessage As String, _
                             Optional ByRef oEx As Exception = Nothing)
        Dim sReport As String = "Error: " & sContext
        If sMessage.Length > 0 Then
            sReport = sReport & vbCrLf & sMessage
        End If
        If oEx IsNot Nothing Then
            sReport = sReport & vbCrLf & f_GetExceptionText(oEx)
        End If
        p_Trace(sReport)
        f_MessageBox(sReport, MsgBoxStyle.Critical)
    End Sub

    Friend Sub p_Trace(ByVal sMessage As String, _
                       Optional ByVal bOutputSpan As Boolean = False)
        ' These statics persist across calls. The first span is measured from the first time this
        ' line runs.
        Static nTraces As Integer = 0
        Static dLastTrace As DateTime = Now

        Dim dNow As DateTime = Now
        Dim kSpan As TimeSpan
        Dim sSpan As String = ""

        If bOutputSpan Then
            kSpan = dNow - dLastTrace
            ' A gap of 12.5 ms prints as " (+012.50mS)".
            sSpan = String.Format(" (+{0}mS)", Format(kSpan.TotalMilliseconds, "000.00"))
        End If
        dLastTrace = dNow

        nTraces += 1
        ' Each line carries the program name, the time to a ten-thousandth of a second, a
        ' four-digit running count, the optional span and the message.
        Trace.WriteLine(String.Format("{0} {1} #{2}{3}: {4}", _
                                      "OPTiDocs", Format(dNow, "HH:mm:ss.ffff"), Format(nTraces, "0000"), sSpan, sMessage))
    End Sub

#End Region

End Module
End Namespace
