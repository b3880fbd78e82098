' Writes the selected topic's change log out to a text file beside its catalogue. update reads the
' Log attribute from the catalogue XML in the Document History folder, saves the catalogue back
' once the wait for it ends, and replaces Name-cLog.txt with that text. ModuleAddDocument.Main and
' check-in both call it after writing a log entry.
Imports System.IO

Namespace OPTiDocs
Module ModuleChangeLog
    Sub update()
        Dim doc As Mindjet.MindManager.Interop.Document = Connect.applicationObject.ActiveDocument
        Dim t As Mindjet.MindManager.Interop.Topic = doc.Selection.PrimaryTopic

        Try
            Dim link As Mindjet.MindManager.Interop.Hyperlink
            link = t.Hyperlink
            link.Absolute = True

            Dim fileInfo As IO.FileInfo
            fileInfo = New IO.FileInfo(link.Address.ToString)

            Dim xmlPath As String = Connect.sfPath & "\Document History\" & fileInfo.Name & "\" & fileInfo.Name & ".xml"

            File.SetAttributes(xmlPath, FileAttributes.Normal)

            Dim xmlDoc As New Xml.XmlDocument
            xmlDoc.XmlResolver = Nothing

            xmlDoc.Load(xmlPath)

            Dim settings As Xml.XmlNode
            settings = xmlDoc.SelectSingleNode("/Document/Settings")

            ' Read before the wait and reload, so the text file gets the Log as it stood at this
            ' first load.
            Dim changeLog As String = settings.Attributes("Log").Value

            Dim giveUp As DateTime = Now.AddSeconds(FileWaitSeconds)
            Do
                Threading.Thread.Sleep(500)
            Loop While (File.Exists(xmlPath) And isFileOpen(xmlPath)) And Now < giveUp

            ' Reloaded, so that what another program wrote while this waited is kept.
            If File.Exists(xmlPath) Then xmlDoc.Load(xmlPath)
            xmlDoc.Save(xmlPath)

            File.SetAttributes(xmlPath, FileAttributes.Hidden)

            '-----------------------------------------------------------
            Dim changeLogDoc As String = Connect.sfPath & "\Document History\" & fileInfo.Name & "\" & fileInfo.Name & "-cLog.txt"

            ' Deleting first means AppendAllText, which creates a missing file, writes only the
            ' current log instead of adding to an old one: a log of two entries yields a file of
            ' exactly those two.
            If File.Exists(changeLogDoc) = True Then
                File.Delete(changeLogDoc)
                File.AppendAllText(changeLogDoc, changeLog)
            Else
                File.AppendAllText(changeLogDoc, changeLog)
            End If

        Catch ex As Exception
            dealWithError(ex)
        End Try

    End Sub
End Module
End Namespace
