Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Xml
Imports Mindjet.MindManager.Interop
Imports System.Threading


Namespace OPTiDocs
''' <summary>
''' Takes the document linked from the selected topic out of revision tracking. It keeps only its
''' change log, or it deletes its whole history folder.
''' </summary>
Module ModuleRemoveDocument
    'declare that this new procedure is callable
    Public Sub Main()
        Dim doKeep As Boolean
        doKeep = True
        Dim _oDoc As Document = Connect.applicationObject.ActiveDocument
        ' Only the primary selected topic is used. Its hyperlink must point at the tracked file.
        Dim _oTopic As Topic = _oDoc.Selection.PrimaryTopic

        'Bullitproof by using handled errors throughout
        Try
            Dim _keepFiles As Boolean
            _keepFiles = True
            Dim _oHyperlink As Hyperlink = _oTopic.Hyperlink
            _oHyperlink.Address() = _oTopic.Hyperlink.Address.ToString
            _oHyperlink.Absolute = True
            Dim _ofile As New System.IO.FileInfo(_oHyperlink.Address.ToString)
            ' This throws if the linked file is missing. The outer handler catches it before any
            ' history file is touched.
            System.IO.File.SetAttributes(_ofile.FullName, System.IO.FileAttributes.Normal)

            'check for the existance of the folder and proceed if found.
            If System.IO.Directory.Exists(Connect.sfPath & "\" & "Document History" & "\" & _ofile.Name) = True Then
                ' The history folder is named after the file name with its extension. For example,
                ' "Plan.docx" gives sfPath\Document History\Plan.docx\Plan.docx.xml.
                Dim _frmRemove As New frmRemoveDocument
                If _frmRemove.ShowDialog = Windows.Forms.DialogResult.OK Then
                    If _frmRemove.rbKeep.Checked = True Then
                        _keepFiles = True
                    ElseIf _frmRemove.rbRemove.Checked = True Then
                        ' If neither option is checked, _keepFiles stays True, so keeping the log
                        ' is the default.
                        _keepFiles = False
                    End If
                    _frmRemove.Dispose()
                Else
                    ' Cancelling exits before any icon, file or field is changed.
                    _frmRemove.Dispose()
                    Exit Sub
                End If
            Else
                Dim frmPH As New frmProcessHalted
                frmPH.GroupBox1.Text = "Revision Folder Missing"
                frmPH.Label1.Text = "The revision history folder for this document does not appear to exist." & vbCrLf & vbCrLf & "Please check the folder and try again,"
                frmPH.ShowDialog()
                frmPH.Dispose()
                Exit Sub
            End If

            If _keepFiles = True Then
                If _keepFiles = doKeep = True Then

                    'remove added control strip icons so further processes not confused
                    If _oTopic.ContainsControlStripType("csCheckedOut") Then
                        ' Only the first icon type found is removed, checked in the order
                        ' CheckedOut, Draft, Approved.
                        _oTopic.RemoveControlStripType("csCheckedOut")
                    ElseIf _oTopic.ContainsControlStripType("csDraft") Then
                        _oTopic.RemoveControlStripType("csDraft")
                    ElseIf _oTopic.ContainsControlStripType("csApproved") Then
                        _oTopic.RemoveControlStripType("csApproved")
                    End If

                    'set file path to the xml file
                    Dim sDocPath As String = Connect.sfPath & "\" & "Document History" & "\" & _ofile.Name & "\" & _ofile.Name & ".xml"

                    'remove readonly flag from xml file and load into memory
                    System.IO.File.SetAttributes(sDocPath, System.IO.FileAttributes.Normal)
                    Dim xmlDoc As New XmlDocument
                    ' The log must be read before the XML file is deleted below. Afterwards it
                    ' exists only in prevLog.
                    xmlDoc.Load(sDocPath)

                    'read document log from previous xml file
                    Dim prevLog As String = xmlDoc.SelectSingleNode("/Document/Settings").Attributes("Log").Value

                    'wait loop to be sure file is available, for FileWaitSeconds at most
                    Dim giveUp As DateTime = Now.AddSeconds(FileWaitSeconds)
                    Do
                        'wait just a tad to be sure file is available
                        System.Threading.Thread.Sleep(500)
                    Loop While System.IO.File.Exists(sDocPath) = True And isFileOpen(sDocPath) = True And Now < giveUp

                    'remove original xml file
                    System.IO.File.Delete(sDocPath)

                    'set a file path for the cLog file
                    Dim sLog As String = Connect.sfPath & "\" & "Document History" & "\" & _ofile.Name & "\" & _ofile.Name & "-cLog.txt"

                    'Write the previous document log to the cLog file
                    If System.IO.File.Exists(sLog) = True Then
                        ' The old cLog is deleted first, so the append below leaves only the
                        ' latest log rather than adding to it.
                        System.IO.File.Delete(sLog)
                        'wait loop to be sure file is available
                        Do
                            'wait just a tad to be sure file is available
                            System.Threading.Thread.Sleep(500)
                        Loop While System.IO.File.Exists(sLog) = True And isFileOpen(sLog) = True
                        System.IO.File.AppendAllText(sLog, prevLog)
                    Else
                        ' AppendAllText creates the file when it is absent.
                        System.IO.File.AppendAllText(sLog, prevLog)
                    End If

                    'clear current form fields
                    Connect.frmDMtP.TextBox1.Text = ""
                    ' The panel fields are cleared only after the history files have been handled.
                    Connect.frmDMtP.TextBox4.Text = ""
                    Connect.frmDMtP.TextBox6.Text = ""
                    Connect.frmDMtP.TextBox11.Text = ""
                    Connect.frmDMtP.TextBox5.Text = ""
                End If
            Else
                'remove added control strip icons so further processes not confused
                If _oTopic.ContainsControlStripType("csCheckedOut") Then
                    _oTopic.RemoveControlStripType("csCheckedOut")
                ElseIf _oTopic.ContainsControlStripType("csDraft") Then
                    _oTopic.RemoveControlStripType("csDraft")
                ElseIf _oTopic.ContainsControlStripType("csApproved") Then
                    _oTopic.RemoveControlStripType("csApproved")
                End If

                'set file path to the xml file
                Dim sDocPath As String = Connect.sfPath & "\" & "Document History" & "\" & _ofile.Name & "\" & _ofile.Name & ".xml"

                'remove readonly flag from xml file
                System.IO.File.SetAttributes(sDocPath, System.IO.FileAttributes.Normal)

                'wait loop to be sure file is available, for FileWaitSeconds at most
                Dim giveUp As DateTime = Now.AddSeconds(FileWaitSeconds)
                Do
                    'wait just a tad to be sure file is available
                    System.Threading.Thread.Sleep(500)
                Loop While System.IO.File.Exists(sDocPath) = True And isFileOpen(sDocPath) = True And Now < giveUp

                'remove original xml file
                System.IO.File.Delete(sDocPath)

                'remove folder path for the document
                Try
                    ' This deletes recursively, so any cLog left in the folder goes too. If it
                    ' fails, the error is reported, but the fields are still cleared and the map
                    ' is still saved.
                    System.IO.Directory.Delete(Connect.sfPath & "\" & "Document History" & "\" & _ofile.Name, True)
                Catch ex As Exception
                    dealWithError(ex)
                End Try

                'clear current form fields
                Connect.frmDMtP.TextBox1.Text = ""
                Connect.frmDMtP.TextBox4.Text = ""
                Connect.frmDMtP.TextBox6.Text = ""
                Connect.frmDMtP.TextBox11.Text = ""
                Connect.frmDMtP.TextBox5.Text = ""

                ' The map is saved only on the remove path. The keep path leaves saving to the
                ' user.
                _oDoc.Save()
            End If
        Catch ex As Exception
            ' Any failure stops the remaining steps. Icons already removed and files already
            ' deleted stay that way.
            dealWithError(ex)
        End Try
    End Sub
End Module
End Namespace
