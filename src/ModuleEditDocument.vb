' Opens the working copy of the selected topic's document from Checked Out Documents, matched by
' file name alone; when none exists it shows the halt dialog, and exceptions go to dealWithError.
Namespace OPTiDocs
Module ModuleEditDocument

    Sub Main()
        Dim tpc As Mindjet.MindManager.Interop.Topic

        tpc = Connect.applicationObject.ActiveDocument.Selection.PrimaryTopic
        Try
            Dim hlk As Mindjet.MindManager.Interop.Hyperlink = tpc.Hyperlink

            Dim hlkAddressPath As New System.IO.FileInfo(hlk.Address.ToString)

            If System.IO.File.Exists(Connect.sfPath + "\Checked Out Documents\" + hlkAddressPath.Name) Then


                ' Process.Start gets the working copy's path, not the hyperlink target, so edits
                ' go to the checked-out copy.
                System.Diagnostics.Process.Start(Connect.sfPath + "\Checked Out Documents\" + hlkAddressPath.Name)
            Else
                'Does not exist
                Dim frmHalt As New frmProcessHalted
                frmHalt.GroupBox1.Text = "Process Stopped"
                frmHalt.Label1.Text = "The selected document does not appear to be checked out." + vbNewLine + vbNewLine + _
                    "Please check that the document is under OPTi-Docs™ control and is listed in the Checked Out Documents folder."

                frmHalt.ShowDialog()
                Exit Sub

            End If
        Catch ex As Exception
            dealWithError(ex)
        End Try
    End Sub

End Module
End Namespace
