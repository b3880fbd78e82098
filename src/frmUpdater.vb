Namespace OPTiDocs
''' <summary>
''' Callers set Label1 and CheckBox1 (check for updates on start) and show Button2 when there is an
''' update. OK closes with DialogResult.OK; Button2 opens the web site.
''' </summary>
Public Class frmUpdater

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Try
            System.Diagnostics.Process.Start("http://www.docvendor.example")
        Catch ex As Exception
            ModuleError.dealWithError(ex)
        End Try
    End Sub

End Class
End Namespace
