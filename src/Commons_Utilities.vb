Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32
Imports Mindjet.MindManager.Interop

Namespace OPTiDocs
Partial Friend Module Commons

    ' #### 1.8.3042.18515 Added module

#Region "Strings"

    ''' <summary>
    ''' The caption goes on the first line. Inner exceptions recurse with an empty caption. An inner
    ''' exception with an empty message stops the chain there, and nothing below it is reported.
    ''' </summary>
    Friend Function f_GetExceptionText(ByVal oEx As Exception, _
                              Optional ByVal sCaption As String = "") As String
        Dim sReport As String
        sReport = f_Format("%1%%n%" & _
                          "Message: %2%%n%" & _
                          "Source: %3%%n%" & _
                          "Stack: %4%", _
                      sCaption, _
                      oEx.Message, oEx.Source, oEx.StackTrace)
        If oEx.InnerException IsNot Nothing AndAlso _
            oEx.InnerException.Message.Length > 0 Then
            sReport = sReport & vbCrLf & f_GetExceptionText(oEx.InnerException)
        End If
        Return sReport
    End Function

    ''' <summary>
    ''' IDs start at 10001 and rise by one per call. They are unique only within the current
    ''' process.
    ''' </summary>
    Friend Function f_GetNextPrivateID() As Long
        Static l As Long = 10000
        l += 1
        Return l
    End Function

    ''' <summary>
    ''' " " &amp; CRLF is replaced first so a space before a break does not become a double space. A
    ''' CR without a following LF is left in place. Replace makes one pass, so four spaces become
    ''' two and three spaces become two.
    ''' </summary>
    Friend Function f_CleanTopicText(ByVal sText As String) As String
        ' Turn the topic text into a string that looks like the same text if it were displayed
        ' with MM's word-wrapping.
        sText = sText.Replace(" " & vbCrLf, vbLf)
        sText = sText.Replace(vbCrLf, vbLf)
        sText = sText.Replace(vbLf, " ")
        Return sText.Trim.Replace(Indent, " ")
    End Function

    ''' <summary>
    ''' Placeholders are expanded before wrapping so lines are measured at their final length.
    ''' </summary>
    Friend Function f_MessageBox(ByVal sMessage As String, _
                                Optional ByVal iStyle As MsgBoxStyle = MsgBoxStyle.Information _
                               ) As MsgBoxResult
        ' #### 1.8.3084.18595 Tidied

        Return MsgBox(f_Wrap(f_Format(sMessage), 80), _
                       iStyle, My.Resources.T_AppName)
    End Function

    Friend Function f_Format(ByVal sMessage As String, _
                       Optional ByVal s1 As String = "%1%", _
                       Optional ByVal s2 As String = "%2%", _
                       Optional ByVal s3 As String = "%3%", _
                       Optional ByVal s4 As String = "%4%", _
                       Optional ByVal s5 As String = "%5%", _
                       Optional ByVal s6 As String = "%6%", _
                       Optional ByVal s7 As String = "%7%", _
                       Optional ByVal s8 As String = "%8%", _
                       Optional ByVal s9 As String = "%9%") As String
        ' Format the string s1.
        ' #### 1.5.2068.11092 Forced decimal separator for numbers.
        ' #### 1.5.2081.16251 Fixed f_Format for numbers, general tidy-up
        ' #### 1.5.2067.31862 Added %n% to f_Format
        ' #### 1.5.2067.31862 Modified f_Format to use %appname%, %appversion% etc. in resource text.
        ' #### 1.8.3043.18520 Added %lf% and %cr% deliiters

        ' Replace <cr> (CR in PPT, LF in MM) etc. in the source text
        sMessage = sMessage.Replace(Cr, vbCr)
        sMessage = sMessage.Replace(Lf, vbLf)

        ' Symbols
        sMessage = sMessage.Replace("%reg%", Chr(174))
        ' Chr maps these codes through the current ANSI code page.
        sMessage = sMessage.Replace("%tm%", Chr(153))
        sMessage = sMessage.Replace("%copy%", Chr(169))

        ' <!%n%!> goes to <new line>
        sMessage = sMessage.Replace("%n%", vbCrLf)

        ' Format in version code strings 
        sMessage = sMessage.Replace("%appname%", My.Resources.T_AppName)
        sMessage = sMessage.Replace("%progidbase%", "OPTiDocs")
        sMessage = sMessage.Replace("%appversion%", Utilities.f_GetAppVersion())
        sMessage = sMessage.Replace("%appbuild%", Utilities.f_GetAppBuild())
        sMessage = sMessage.Replace("%hostbase%", Utilities.f_GetHostBase())
        sMessage = sMessage.Replace("%hostedition%", Utilities.f_GetTargetHostEdition())
        sMessage = sMessage.Replace("%hostversion%", Utilities.f_GetRunningHostVersion())

        ' %1% goes to s1, etc.
        sMessage = sMessage.Replace("%1%", s1)
        sMessage = sMessage.Replace("%2%", s2)
        sMessage = sMessage.Replace("%3%", s3)
        sMessage = sMessage.Replace("%4%", s4)
        sMessage = sMessage.Replace("%5%", s5)
        sMessage = sMessage.Replace("%6%", s6)
        sMessage = sMessage.Replace("%7%", s7)
        sMessage = sMessage.Replace("%8%", s8)
        sMessage = sMessage.Replace("%9%", s9)

        Return sMessage
    End Function

    ''' <summary>
    ''' The result always uses CRLF, including where the input had a lone LF. For example, "aaaa
    ''' bbbb cccc" at 10 columns becomes "aaaa bbbb" CRLF "cccc".
    ''' </summary>
    Friend Function f_Wrap(ByVal sText As String, _
                           Optional ByVal iColumns As Integer = 40) As String
        ' Format a string consisting of l-t-r words with vbcrlf linebreaks
        ' into another string in which any line that exceeds iColumns 
        ' has been broken at the last word before it got too long.
        ' #### 1.5.2067.31859 Changed wrapping algorithm - who it handles longer words better.

        Dim nStartAt As Integer = 0
        Dim nEndAt As Integer
        Dim nSpaceAt As Integer

        ' We'll work with line ending lf only
        sText = sText.Replace(vbCrLf, vbLf)

        ' Work out where we want to split long lines.
        ' To make sure we deal with the end of the text normally, add an LF at the end,
        ' and chop it off at the end.
        sText = sText & vbLf

        While nStartAt < sText.Length
            ' Find the end of this line of text by looking for the next linefeed
            nEndAt = sText.IndexOf(vbLf, nStartAt, StringComparison.Ordinal)
            If nEndAt < 0 Then
                ' If there isn't one, we've reached the last line of text
                Exit While
            End If
            If (nEndAt - nStartAt) > iColumns Then
                ' If this linefeed doesn't fall within iColumns of nStartAt then
                ' see if we can find a space to satisfy that test...
                nSpaceAt = sText.LastIndexOf(" ", nStartAt + iColumns, iColumns, StringComparison.Ordinal)
                If nSpaceAt < 0 Then
                    ' ...if we cannot, then accept that the first word is more than iColumns
                    nSpaceAt = nStartAt + iColumns
                    sText = sText.Substring(0, nSpaceAt) & vbLf & sText.Substring(nSpaceAt)
                Else
                    ' If there was a space available that was within iColumns of the start, split at that space's position.
                    sText = sText.Substring(0, nSpaceAt) & vbLf & sText.Substring(nSpaceAt + 1)
                End If
                ' iColumns must be at least 1, or the hard split inserts an empty line each pass
                ' and this never advances.
                nStartAt = nSpaceAt + vbLf.Length
            Else
                ' If we can:  search for another vblf, starting from where we finished.
                nStartAt = nEndAt + vbLf.Length
            End If
        End While

        ' Remove the added terminating LF
        sText = sText.Substring(0, sText.Length - vbLf.Length)

        ' Reset linefeed that came in (usually the case)
        Return sText.Replace(vbLf, vbCrLf)

    End Function

    ''' <summary>
    ''' Each CRLF-separated line is wrapped in the pads. For example, "a" CRLF "b" with sPadLeft
    ''' "&gt; " gives "&gt; a " CRLF "&gt; b ".
    ''' </summary>
    Friend Function f_Pad(ByVal sText As String, _
                           Optional ByVal sPadLeft As String = "", _
                           Optional ByVal sPadRight As String = " ") As String

        Return sPadLeft & sText.Replace(vbCrLf, sPadRight & vbCrLf & sPadLeft) & sPadRight

    End Function


    ''' <summary>
    ''' Every occurrence of sOmit is removed, not just the ends. For example, ("a-b", "-") gives
    ''' "&lt;ab&gt;".
    ''' </summary>
    Friend Function f_Quote(ByVal sText As String, Optional ByVal sOmit As String = "") As String
        If sOmit.Length > 0 Then
            sText = sText.Replace(sOmit, "")
        End If
        Return "<" & sText & ">"
    End Function

    ''' <summary>
    ''' One clock-seeded Random is created on first use. Hex is unpadded, so the result is 1 to 8
    ''' characters long.
    ''' </summary>
    Friend Function f_Random() As String
        ' #### 1.5.2096.14139 Added for random names.
        ' We'll never use a seed that can be affected by the order in which the classes are initialised
        Static oRand As Random = Nothing
        If oRand Is Nothing Then
            oRand = New Random
        End If
        f_Random = Hex(oRand.Next)
    End Function
#End Region

#Region "Objects"

    ''' <summary>
    ''' When ShowToolTips is off, any tip already set on the control stays as it was. AutoPopDelay
    ''' is 20 seconds.
    ''' </summary>
    Friend Sub p_SetToolTip(ByVal oTip As ToolTip, ByVal oControl As Control, _
                             ByVal sText As String)
        If OOptions.ShowToolTips Then
            oTip.SetToolTip(oControl, f_ToolTipText(sText))
            oTip.ToolTipTitle = f_ToolTipText(sText, True)
            oTip.AutoPopDelay = 20000
            oTip.ToolTipIcon = ToolTipIcon.Info
        End If
    End Sub

    Friend Function f_ToolTipText(ByVal sTip As String, _
                          Optional ByVal bGetTitle As Boolean = False) As String
        ' This is a horrible bit of code that should be replaced when microsoft 
        ' sort out the bug in their control which causes tooltips to display with CRs 
        ' all over the place
        Dim nEndAt As Integer = sTip.IndexOf(vbLf, StringComparison.Ordinal)
        If bGetTitle Then
            If nEndAt >= 0 Then
                sTip = sTip.Substring(nEndAt + vbLf.Length)
            Else
                sTip = ""
            End If
        Else
            If nEndAt >= 0 Then
                sTip = sTip.Substring(0, nEndAt)
            End If
        End If
        Return f_Wrap(f_Format(sTip), 60)
    End Function

    Friend Function f_IsDocumentValid(ByVal mDocument As Document) As Boolean
        ' True if the document is a valid map or map template
        Dim bValid As Boolean = False

        ' Or evaluates both Type reads. IsValid is only read when the type matches.
        If (mDocument.Type = MmDocumentType.mmDocumentTypeMap Or _
            mDocument.Type = MmDocumentType.mmDocumentTypeMapTemplate) AndAlso mDocument.IsValid Then
            bValid = True
        End If

        Return bValid
    End Function

    Friend Function f_ObjectToDocumentObject(ByVal oObject As Object) As DocumentObject
        ' Returns a safe, wholly-cast DocumentObject from any object
        Dim mDocumentObject As DocumentObject = Nothing

        Try
            If oObject IsNot Nothing Then
                ' A failed cast returns Nothing instead of throwing.
                mDocumentObject = CType(oObject, DocumentObject)
            End If
        Catch ex As Exception
            mDocumentObject = Nothing
        End Try

        Return mDocumentObject
    End Function

    Friend Function f_ObjectToDocument(ByRef oObject As Object) As Document
        ' Returns a safe, wholly-cast Document from an object
        Dim mDocument As Document = Nothing

        If oObject IsNot Nothing Then
            Try
                If oObject IsNot Nothing Then
                    mDocument = CType(oObject, Document)
                End If
            Catch ex As Exception
                mDocument = Nothing
            End Try
        End If

        Return mDocument
    End Function

    Friend Function f_GetAssemblyPath() As String
        ' The path is cached after the first call. Unescaping turns "%20" in the CodeBase URI back
        ' into spaces. The result always ends with a directory separator.
        Static sAssemblyPath As String = ""

        If sAssemblyPath.Length = 0 Then
            Dim kUri As New Uri(Reflection.Assembly.GetExecutingAssembly().CodeBase)
            sAssemblyPath = Path.GetDirectoryName(Uri.UnescapeDataString(kUri.AbsolutePath)) & Path.DirectorySeparatorChar
        End If

        Return sAssemblyPath

    End Function

    Friend Function f_GetWinVersion() As String
        Return Environment.OSVersion.VersionString
    End Function

    ''' <summary>
    ''' sPath is joined directly to sFile, so it needs a trailing separator. A verb is matched
    ''' without regard to case against those registered for the file. An unknown verb is only
    ''' traced, and the process starts with the default verb.
    ''' </summary>
    Friend Sub p_ShellExecute(ByVal sPath As String, _
                              ByVal sFile As String, _
                     Optional ByVal sArguments As String = "", _
                     Optional ByVal sVerb As String = "")
        ' Starts a process, passing in a string of arguments.
        Dim sTest As String
        Dim sVerbs As String = ""
        Dim bVerbFound As Boolean = False
        Dim oProcess As New Process

        With oProcess
            .StartInfo.FileName = sPath & sFile
            .StartInfo.UseShellExecute = True
            .StartInfo.RedirectStandardOutput = False
            If sArguments.Length > 0 Then
                .StartInfo.Arguments = sArguments
            End If
            If sVerb.Length > 0 Then
                ' Verbs depends on FileName, which is already set above.
                For Each sTest In .StartInfo.Verbs
                    sVerbs &= sTest & ", "
                    If sVerb.ToUpper = sTest.ToUpper Then
                        bVerbFound = True
                        .StartInfo.Verb = sTest
                        Exit For
                    End If
                Next sTest
                If Not bVerbFound Then
                    p_Trace(f_Format("Unknown verb <%1%> in verbs <%2%>" & _
                                     "when launching <%3%%4%>", sVerb, sVerbs, sPath, sFile))
                End If
            End If
            .Start()
        End With
        ' Give it time to run
        Threading.Thread.Sleep(250)
        oProcess.Dispose()
        oProcess = Nothing
    End Sub

    Friend Sub p_OpenCHM(ByVal sPath As String, _
                         ByVal sFile As String, _
                         Optional ByVal sPageId As String = "")
        ' Launch the HTML viewer to display a help file.
        Dim sCommand As String = ""
        Dim oProcess As New Process

        With oProcess
            .StartInfo.FileName = ChmApp
            .StartInfo.UseShellExecute = True
            .StartInfo.RedirectStandardOutput = False
            If sPageId.Length > 0 Then
                ' The page ID goes before the file. For example, page "12" and file "x.chm" give:
                ' -mapid 12 "x.chm". Quoting keeps paths with spaces intact.
                sCommand &= f_Format(" -mapid %1%", sPageId)
            End If
            sCommand &= f_Format(" ""%1%""", sPath & sFile)
            .StartInfo.Arguments = sCommand.Trim
            .Start()
        End With
        ' Give it time to run
        Threading.Thread.Sleep(250)
        oProcess.Dispose()
    End Sub

#End Region

#Region "Text manipulation"

    ''' <summary>
    ''' The separator is only added when sText already has content. An empty sSuffix still adds the
    ''' separator.
    ''' </summary>
    Friend Sub p_Append(ByRef sText As String, _
                        ByVal sSeparator As String, _
                        ByVal sSuffix As String, _
                        Optional ByVal bEnable As Boolean = True)
        If bEnable Then
            If sText.Length = 0 Then
                sText &= sSuffix
            Else
                sText &= sSeparator & sSuffix
            End If
        End If
    End Sub

    Friend Function f_Append(ByVal sText As String, _
                        ByVal sSeparator As String, _
                        ByVal sSuffix As String) As String
        If sText.Length = 0 Then
            Return sText & sSuffix
        Else
            Return sText & sSeparator & sSuffix
        End If
    End Function

    Friend Sub p_AppendLine(ByRef sText As String, _
                             ByVal sSuffix As String)
        If sText.Length > 0 Then
            sText &= vbCrLf
        End If
        sText &= sSuffix
    End Sub

    ''' <summary>
    ''' With bPrefix, the text up to and including the first underscore is kept. If the underscore
    ''' is missing or at index 0, the result is "". Without bPrefix, everything through the first
    ''' underscore is dropped. For example, "mm_Value" gives "mm_" or "Value".
    ''' </summary>
    Friend Function f_CleanEnumName(ByVal sEnumName As String, _
                          Optional ByVal bPrefix As Boolean = False) As String
        ' Given an enum like wdAutomationCloseDocumentBehavior.wdKeepOpen
        ' If bPrefix is true, this function will remove the word leading up to and including _
        ' If bPrefix is false, this function will remove the _, leaing everything up to and including  _
        Dim nUnderscoreAt As Integer = sEnumName.IndexOf("_", StringComparison.Ordinal)
        If bPrefix Then
            If nUnderscoreAt > 0 Then
                sEnumName = sEnumName.Substring(0, nUnderscoreAt + 1)
            Else
                sEnumName = ""
            End If
        Else
            If nUnderscoreAt >= 0 Then
                sEnumName = sEnumName.Substring(nUnderscoreAt + 1)
            End If
        End If
        Return sEnumName
    End Function

    Friend Function f_Space(ByVal iChars As Integer) As String
        ' #### 1.5.2086.13786 Added f_Space
        ' To return a series of spaces of a given length, initialise to nothing 
        Dim sResult As String = ""

        ' Zero or negative counts return "".
        While iChars > 0
            sResult &= " "
            iChars -= 1
        End While

        Return sResult
    End Function

    Friend Function f_Indent(ByVal sText As String) As String
        ' Indent a read-only string displayed in the form 
        ' (therefore not text to be displayed in a textbox) 
        sText = sText.Replace(vbCrLf, vbCrLf & "   ")
        ' TrimEnd also removes the final CRLF. For example, "a" CRLF returns "   a".
        If sText.EndsWith("   ") Then
            sText = sText.TrimEnd
        End If
        Return "   " & sText
    End Function

#End Region

#Region "Options"

    ''' <summary>
    ''' The key opens read-write and is created if missing. The default name is the resource text
    ''' after f_Format expansion. The caller must Close the returned key.
    ''' </summary>
    Friend Function f_OpenOptionsRegKey(Optional ByVal sKeyname As String = "") As RegistryKey
        If sKeyname.Length = 0 Then
            sKeyname = f_Format(My.Resources.T_RegKeyOptions)
        End If
        ' Caller responsibility is to close key
        f_OpenOptionsRegKey = Registry.CurrentUser.OpenSubKey(sKeyname, RegistryKeyPermissionCheck.ReadWriteSubTree)
        If f_OpenOptionsRegKey Is Nothing Then
            f_OpenOptionsRegKey = Registry.CurrentUser.CreateSubKey(sKeyname, RegistryKeyPermissionCheck.ReadWriteSubTree)
        End If
    End Function

#Region "Booleans"
    Friend Function f_ReadBooleanOption(ByVal sValueName As String, _
                               ByVal bDefault As Boolean, _
                               Optional ByVal sKeyname As String = "") _
                               As Boolean
        ' Reads a boolean value in the specified key or in HKCU (the default) 
        ' if the key name is missing.
        Dim oRegKey As RegistryKey

        f_ReadBooleanOption = bDefault
        oRegKey = f_OpenOptionsRegKey(sKeyname)
        If oRegKey IsNot Nothing Then
            ' Any non-zero value reads as True. The read functions have no Try, so a registry or
            ' conversion error reaches the caller.
            f_ReadBooleanOption = (CInt(oRegKey.GetValue(sValueName, IIf(bDefault, 1, 0))) <> 0)
            oRegKey.Close()
        End If

    End Function

    Friend Sub p_WriteBooleanOption(ByVal sValueName As String, _
                                   ByVal bValue As Boolean, _
                                   Optional ByVal sKeyname As String = "")
        ' Writes a boolean value in the specified key or in HKCU (the default)
        ' if the key name is missing.
        Dim oRegKey As RegistryKey

        Try
            oRegKey = f_OpenOptionsRegKey(sKeyname)
            oRegKey.SetValue(sValueName, IIf(bValue, 1, 0), RegistryValueKind.DWord)
            oRegKey.Close()
        Catch ex As Exception
            p_HandleError("While reading HKCU", sValueName, ex)
        End Try
    End Sub
#End Region

#Region "Integers"
    Friend Function f_ReadIntegerOption(ByVal sValueName As String, _
                               ByVal iMin As Integer, ByVal iMax As Integer, _
                               ByVal iDefault As Integer, _
                               Optional ByVal sKeyname As String = "") _
                               As Integer
        ' Reads an integer value in the specified key or in HKCU (the default) 
        ' if the key name is missing.
        Dim oRegKey As RegistryKey

        f_ReadIntegerOption = iDefault
        oRegKey = f_OpenOptionsRegKey(sKeyname)
        If oRegKey IsNot Nothing Then
            f_ReadIntegerOption = CInt(oRegKey.GetValue(sValueName, iDefault))
            ' Clamping applies only when iMax >= iMin, so pass iMin > iMax to skip it. For
            ' example, a stored 25 with a range of 1 to 10 reads as 10.
            If iMax >= iMin Then
                f_ReadIntegerOption = CInt(f_ApplyLimits(f_ReadIntegerOption, iMin, iMax))
            End If
            oRegKey.Close()
        End If

    End Function

    Friend Sub p_WriteIntegerOption(ByVal sValueName As String, _
                                   ByVal iValue As Integer, _
                                   Optional ByVal sKeyname As String = "")
        ' Writes an integer value in the 'OPTiDocs 2' subkey of HKCU.
        Dim oRegKey As RegistryKey

        Try
            oRegKey = f_OpenOptionsRegKey(sKeyname)
            oRegKey.SetValue(sValueName, iValue, RegistryValueKind.DWord)
            oRegKey.Close()
        Catch ex As Exception
            p_HandleError("While writing HKCU", sValueName, ex)
        End Try
    End Sub
#End Region

#Region "Strings"
    Friend Function f_ReadStringOption(ByVal sValueName As String, _
                              ByVal sDefault As String, _
                              Optional ByVal sKeyname As String = "" _
                              ) As String
        ' Reads a string value in the specified key or in HKCU (the default) 
        ' if the key name is missing.
        Dim oRegKey As RegistryKey

        f_ReadStringOption = sDefault
        oRegKey = f_OpenOptionsRegKey(sKeyname)
        If oRegKey IsNot Nothing Then
            ' A non-string value is converted by CStr, so a DWord comes back as its digits.
            f_ReadStringOption = CStr(oRegKey.GetValue(sValueName, sDefault))
            oRegKey.Close()
        End If

    End Function

    Friend Sub p_WriteStringOption(ByVal sValueName As String, _
                                  ByVal sValue As String, _
                                  Optional ByVal sKeyname As String = "" _
                                  )
        ' Writes a string value in the OPTiDocs 2 subkey of HKCU.
        Dim oRegKey As RegistryKey

        Try
            oRegKey = f_OpenOptionsRegKey(sKeyname)
            oRegKey.SetValue(sValueName, sValue, RegistryValueKind.String)
            oRegKey.Close()
        Catch ex As Exception
            p_HandleError("While writing HKCU", sValueName, ex)
        End Try
    End Sub
#End Region

#End Region

#Region "Maths / Numbers"

    ''' <summary>
    ''' For example, (15, 0, 10) gives 10, (-3, 0, 10) gives 0, and (15, 20, 10) gives 15.
    ''' </summary>
    Friend Function f_ApplyLimits(ByVal kValue As Double, _
                                  ByVal kMin As Double, _
                                  ByVal kMax As Double) As Double
        ' Test a value against a range optionally constrained by kMin and/or kMax the criteria
        ' for the range and the result is kMin if kValue < kMin kMax if kValue > kMax
        ' kValue otherwise.
        ' If kMin is specified as > kMax, there is no range, so the result is kValue.

        If kMin > kMax Then
            f_ApplyLimits = kValue
        ElseIf kValue < kMin Then
            f_ApplyLimits = kMin
        ElseIf kValue > kMax Then
            f_ApplyLimits = kMax
        Else
            f_ApplyLimits = kValue
        End If
    End Function

    Friend Function f_HigherOf(ByVal i1 As Integer, ByVal i2 As Integer) As Integer
        ' Eminently general little function to return the higher of two values
        Dim nResult As Integer = i1
        If i1 < i2 Then
            nResult = i2
        End If
        Return nResult
    End Function

#End Region

#Region "Encryption"

    ''' <summary>
    ''' XOR with the same key undoes itself, so f_Unserialise reverses this. The hex step carries
    ''' characters through as two digits each.
    ''' </summary>
    Friend Function f_Serialise(ByVal sIn As String) As String
        Return f_StringToHex(f_Scramble(sIn, Scramble))
    End Function

    Friend Function f_Unserialise(ByVal sIn As String) As String
        Return f_Scramble(f_StringFromHex(sIn), Scramble)
    End Function

    Friend Function f_Hex(ByVal iValue As Integer, _
                          Optional ByVal iDigits As Integer = 0) As String
        ' Return the hex value of the given integer and pad it out with zeroes 
        ' to the requested length.
        If iDigits = 0 Then
            f_Hex = Hex(iValue)
        Else
            ' Right keeps only the last iDigits digits. For example, (10, 2) gives "0A" and (255,
            ' 1) gives "F".
            f_Hex = Right(StrDup(iDigits, "0") & Hex(iValue), iDigits)
        End If
        f_Hex = f_Hex.ToUpper
    End Function

    Friend Function f_StringToHex(ByVal sIn As String, _
                                  Optional ByVal sSep As String = "") As String
        ' Turn string sIn into a string of hex digits 
        ' (one for every character in the input string)
        ' << This is a somewhat pedestrian way of doing it. Let's face it 
        ' these strings are always used to convey Ascii values through registry
        ' keys or other ANSI text streams >>
        Dim nCurrent As Integer

        f_StringToHex = ""
        For nCurrent = 1 To sIn.Length
            If f_StringToHex.Length > 0 Then
                f_StringToHex &= sSep
            End If
            ' Each character becomes exactly two digits, which holds only for codes below 256.
            f_StringToHex &= f_Hex(Asc(sIn.Substring(nCurrent - 1, 1)), 2)
        Next
    End Function

    Friend Function f_StringFromHex(ByVal sIn As String) As String
        ' Turn string sIn comprising a string of hex digits 
        ' (one for each character in the output string)
        ' back into a readable string
        Dim nCurrent As Integer

        f_StringFromHex = ""
        Try
            ' An odd length or a non-hex pair throws here. The whole result is then the fixed
            ' error text rather than an exception.
            For nCurrent = 1 To sIn.Length Step 2
                f_StringFromHex &= Chr(Convert.ToInt16(sIn.Substring(nCurrent - 1, 2), 16)).ToString
            Next nCurrent
        Catch ex As Exception
            f_StringFromHex = "f_StringFromHex conversion error"
        End Try
    End Function

    Friend Function f_StringIsHex(ByVal sIn As String) As Boolean
        ' True if the string consists only of hex digits 
        If sIn.Length = 0 Then
            f_StringIsHex = False
        Else
            f_StringIsHex = True
            For Each c As Char In sIn   ' System.Char
                If Not f_CharIsHex(c) Then
                    f_StringIsHex = False
                    Exit For
                End If
            Next
        End If
    End Function

    Friend Function f_CharIsHex(ByVal cIn As Char) As Boolean
        ' True if the character is a hex digit
        Dim i As Integer = Asc(Char.ToLower(cIn))
        ' Character codes 48 to 57 are '0' to '9', and 97 to 102 are 'a' to 'f' after lowercasing.
        Return ((i >= 48 And i <= 57) Or (i >= 97 And i <= 102))
    End Function

    Friend Function f_Hash(ByVal sSource As String) As String
        ' #### 1.5.2068.11092 Fixed hash so it doesn't overflow
        Dim nSeed As Long
        Dim nI As Integer, nC As Integer
        Dim sResult As String
        Dim nHalf As Integer

        nSeed = 319     ' A prime
        ' Pad the source string out according to its length
        nSeed = nSeed + (sSource.Length * 29)   ' *prime

        Try
            For nI = 1 To sSource.Length
                nC = Asc(sSource.Substring(nI - 1, 1))
                ' Each character adds nC * (nI + 7 * (length - nI)). For example, "A" (65) gives
                ' 319 + 29 + 65 = 413, which is hex "19D".
                nSeed = nSeed + (nI * nC)
                nSeed = nSeed + ((sSource.Length - nI) * 7 * nC)
            Next
        Catch ex As Exception

        End Try

        sResult = Hex(nSeed).ToUpper
        ' CInt rounds halves to even, so a length of 3 gives 2, 5 gives 2 and 7 gives 4. For
        ' "19D", the result is f_PlugBoard("19") & "9" & "D".
        nHalf = Int(CInt(sResult.Length / 2))

        ' Present the result in the format <hex half-hash><hex length><rest of hash written backwards>
        f_Hash = _
            f_PlugBoard(sResult.Substring(0, nHalf)) & _
            Hex(sResult.Length * 3) & _
            StrReverse(sResult.Substring(nHalf, sResult.Length - nHalf))
    End Function

    ''' <summary>
    ''' A cycling XOR, so applying it twice with the same password restores the input. An empty
    ''' input or password returns the input unchanged. The output can hold control characters, which
    ''' f_Serialise hex-encodes.
    ''' </summary>
    Friend Function f_Scramble(ByVal sIn As String, ByVal sPass As String) As String
        ' Scramble a string against a password
        Dim nC As Integer
        Dim nP As Integer

        f_Scramble = sIn

        If sIn.Length > 0 And sPass.Length > 0 Then
            f_Scramble = ""
            nP = 0
            For nC = 0 To sIn.Length - 1
                f_Scramble = f_Scramble & Chr(Asc(sIn.Substring(nC, 1)) Xor Asc(sPass.Substring(nP, 1)))
                nP = nP + 1
                If nP > (sPass.Length - 1) Then
                    nP = 0
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Each hex digit is replaced through PlugBoard, and any other character passes through
    ''' unchanged. The output is then reversed.
    ''' </summary>
    Friend Function f_PlugBoard(ByVal sInput As String) As String
        Dim nC As Integer
        Dim sIn As String
        Dim sOut As String

        sOut = ""
        sInput = sInput.ToUpper
        For nC = 0 To sInput.Length - 1
            sIn = sInput.Substring(nC, 1)
            Try
                sOut = sOut & PlugBoard.Substring(Convert.ToInt32(sIn, 16), 1)
            Catch ex As Exception
                sOut &= sIn
            End Try
        Next nC
        Return StrReverse(sOut)
    End Function

#End Region

End Module
End Namespace
