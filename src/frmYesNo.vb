Namespace OPTiDocs
''' <summary>
''' Callers set GroupBox1 and Label1 text; Yes and No close the dialog with DialogResult.Yes / No.
''' </summary>
Public Class frmYesNo

End Class
End Namespace
