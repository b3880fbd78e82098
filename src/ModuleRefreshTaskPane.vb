Imports System.IO

Namespace OPTiDocs
Module ModuleRefreshTaskPane

    ''' <summary>
    ''' Shows the selected topic's catalogue in the pane's Document Details, the storage settings,
    ''' and the Document History folder's share of the storage limit. The details stay empty for a
    ''' topic that is not controlled.
    ''' </summary>
    Sub Main()
        Dim pane As frmDMtPane = Connect.frmDMtP

        Try
            pane.txbDocumentHistoryFolder.Text = Connect.sfPath
            pane.txbStorageLimit.Text = Connect.storageLimit
            pane.TextBox1.Text = ""
            pane.TextBox4.Text = ""
            pane.TextBox6.Text = ""
            pane.TextBox11.Text = ""
            pane.TextBox5.Text = ""
            pane.llEmailUser.Visible = False

            Dim tpc As Mindjet.MindManager.Interop.Topic = Connect.applicationObject.ActiveDocument.Selection.PrimaryTopic
            If tpc IsNot Nothing AndAlso tpc.HasHyperlink Then
                Dim fileName As String = New FileInfo(tpc.Hyperlink.Address.ToString).Name
                Dim xmlPath As String = Connect.sfPath & "\Document History\" & fileName & "\" & fileName & ".xml"

                If File.Exists(xmlPath) Then
                    Dim xmlDoc As New Xml.XmlDocument
                    xmlDoc.XmlResolver = Nothing
                    xmlDoc.Load(xmlPath)
                    Dim settings As Xml.XmlNode = xmlDoc.SelectSingleNode("/Document/Settings")

                    pane.TextBox1.Text = settings.Attributes("Name").Value
                    pane.TextBox4.Text = settings.Attributes("LastAccess").Value
                    pane.TextBox6.Text = settings.Attributes("CurrentRevision").Value
                    pane.TextBox5.Text = settings.Attributes("Log").Value
                    ' Status codes: "0" = Checked Out, "1" = Draft, "2" = Approved.
                    Select Case settings.Attributes("Status").Value
                        Case "0"
                            pane.TextBox11.Text = "Checked Out"
                            pane.llEmailUser.Text = settings.Attributes("checkedOutBy").Value
                            pane.llEmailUser.Visible = True
                        Case "1"
                            pane.TextBox11.Text = "Draft"
                        Case "2"
                            pane.TextBox11.Text = "Approved"
                    End Select
                End If
            End If

            ' The bar shows the history folder's size in megabytes as a percentage of the limit.
            Dim limit As Double
            Dim historyFolder As String = Connect.sfPath & "\Document History"
            If Double.TryParse(Connect.storageLimit, limit) AndAlso limit > 0 AndAlso Directory.Exists(historyFolder) Then
                Dim usedMB As Double = ModuleDirectory.GetFolderSize(historyFolder, True) / 1048576
                pane.ProgressBar1.Value = CInt(Math.Min(100, Math.Max(0, usedMB / limit * 100)))
            Else
                pane.ProgressBar1.Value = 0
            End If

        Catch ex As Exception
            dealWithError(ex)
        End Try
    End Sub

End Module
End Namespace
