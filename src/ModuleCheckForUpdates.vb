' Decides whether a newer release exists by whether web addresses answer, and keeps the user's
' start-up choice in the current user's registry. Both routines first probe a fixed site to
' confirm the network works, then probe the UpdateURL value: an UpdateURL that answers is treated
' as no update, one that fails as an update. checkUpdates always reports a result, while
' checkUpdatesOnStart runs only when ChkUpdatesOnStart is Yes and shows a dialog only for an
' update. UrlIsValid does all the probing.
Imports System
Imports System.Net
Imports Microsoft.Win32

Namespace OPTiDocs
Module ModuleCheckForUpdates
    Sub checkUpdates()

        Dim rKey As Microsoft.Win32.RegistryKey
        ' CreateSubKey opens the key or makes it and returns it writable, which the SetValue calls
        ' need. UpdateURL and ChkUpdatesOnStart must already exist: GetValue gives Nothing for a
        ' missing value and ToString on it throws out of this method.
        rKey = Registry.CurrentUser.CreateSubKey("Software\OPTi-Docs")
        Dim updateCheckURL As String
        updateCheckURL = rKey.GetValue("UpdateURL").ToString

        Dim netCheck As String = "http://www.docvendor.example"

        '----------------VALIDATE URL -----------------------
        If UrlIsValid(netCheck) = True Then
            ' A reachable UpdateURL is reported as no update; an unreachable one, with the fixed
            ' site reachable, as an update.
            If UrlIsValid(updateCheckURL) = True Then
                Dim updateForm As New frmUpdater

                If rKey.GetValue("ChkUpdatesOnStart").ToString = "Yes" Then
                    updateForm.CheckBox1.Checked = True
                Else
                    updateForm.CheckBox1.Checked = False
                End If
                updateForm.Label1.Text = "There are no updates available at this time."
                ' Button2 is shown only when an update is reported.
                updateForm.Button2.Visible = False

                ' Here the preference is saved only on OK; any other close discards a change to
                ' the box.
                If updateForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    If updateForm.CheckBox1.Checked = True Then
                        rKey.SetValue("ChkUpdatesOnStart", "Yes")
                    Else
                        rKey.SetValue("ChkUpdatesOnStart", "No")
                    End If
                    updateForm.Dispose()
                    Exit Sub
                End If

                updateForm.Dispose()
                Exit Sub
            Else

                Dim updateForm As New frmUpdater
                If rKey.GetValue("ChkUpdatesOnStart").ToString = "Yes" Then
                    updateForm.CheckBox1.Checked = True
                Else
                    updateForm.CheckBox1.Checked = False
                End If

                updateForm.Label1.Text = "There is an update available for OPTi-Docs™." & vbNewLine & vbNewLine & "Please visit our website to download the latest release."
                updateForm.Button2.Visible = True

                If updateForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    If updateForm.CheckBox1.Checked = True Then
                        rKey.SetValue("ChkUpdatesOnStart", "Yes")
                    Else
                        rKey.SetValue("ChkUpdatesOnStart", "No")
                    End If
                    updateForm.Dispose()
                    Exit Sub


                End If


                ' In the update case the preference is saved whatever result closed the dialog.
                If updateForm.CheckBox1.Checked = True Then
                    rKey.SetValue("ChkUpdatesOnStart", "Yes")
                Else
                    rKey.SetValue("ChkUpdatesOnStart", "No")
                End If
                updateForm.Dispose()
                Exit Sub
            End If
        Else
            '--------------------Page Not Loading---------------
            MsgBox("There may be a problem with your Internet connection or our server. Please try again later.", MsgBoxStyle.Information, "OPTi-Docs™ Information")
        End If
        Exit Sub

    End Sub

    Sub checkUpdatesOnStart()

        Dim rKey As Microsoft.Win32.RegistryKey
        rKey = Registry.CurrentUser.CreateSubKey("Software\OPTi-Docs")
        Dim updateCheckURL As String
        updateCheckURL = rKey.GetValue("UpdateURL").ToString

        Dim netCheck As String = "http://www.docvendor.example"

        ' Any value other than exactly Yes, including No, skips the whole check.
        If rKey.GetValue("ChkUpdatesOnStart").ToString = "Yes" Then
            '----------------VALIDATE URL -----------------------
            If UrlIsValid(netCheck) = True Then
                If UrlIsValid(updateCheckURL) = False Then
                    ' CheckBox1 is not preset from the registry here, so the box starts in the
                    ' form's own state, and that state is written back on close.
                    Dim updateForm As New frmUpdater

                    updateForm.Label1.Text = "There is an update available for OPTi-Docs™." & vbNewLine & vbNewLine & "Please visit our website to download the latest release."
                    updateForm.Button2.Visible = True

                    If updateForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                        If updateForm.CheckBox1.Checked = True Then
                            rKey.SetValue("ChkUpdatesOnStart", "Yes")
                        Else
                            rKey.SetValue("ChkUpdatesOnStart", "No")
                        End If
                        updateForm.Dispose()
                        Exit Sub
                    End If

                    If updateForm.CheckBox1.Checked = True Then
                        rKey.SetValue("ChkUpdatesOnStart", "Yes")
                    Else
                        rKey.SetValue("ChkUpdatesOnStart", "No")
                    End If
                    updateForm.Dispose()
                    Exit Sub
                Else

                    Exit Sub
                End If
            Else


            End If
        Else
            Exit Sub
        End If
    End Sub

    Public Function UrlIsValid(ByVal url As String) As Boolean
        If url.ToLower.StartsWith("www.") Then url = "http://" & url
        Dim request As HttpWebRequest, response As HttpWebResponse = Nothing
        Try
            ' Create returns a WebRequest; a non-HTTP scheme gives another type, the narrowing to
            ' HttpWebRequest throws, and the result is False.
            request = HttpWebRequest.Create(url)
            ' Any response GetResponse accepts counts as valid; an error status such as 404 throws
            ' WebException and yields False.
            response = request.GetResponse()
            Return True
        Catch
            Return False
        Finally
            ' Closes a received response on either return, releasing its connection.
            If Not response Is Nothing Then response.Close()
        End Try
    End Function

End Module
End Namespace
