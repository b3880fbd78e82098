' Empty notice form; checkUserName sizes and fills it itself.
Namespace OPTiDocs
Public Class frmProcessHalted

End Class
End Namespace
