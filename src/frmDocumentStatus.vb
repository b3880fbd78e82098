' Form whose Button1 click handler has an empty body.
Namespace OPTiDocs
Public Class frmDocumentStatus

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

    End Sub
End Class
End Namespace
