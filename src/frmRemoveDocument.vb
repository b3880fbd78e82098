Namespace OPTiDocs
''' <summary>
''' Keep (rbKeep, the default) keeps only the change log; Remove (rbRemove) deletes all history.
''' OK closes with DialogResult.OK, Cancel with DialogResult.Cancel.
''' </summary>
Public Class frmRemoveDocument

End Class
End Namespace
