' Empty form class; any behaviour comes from its designer part.
Namespace OPTiDocs
Public Class frmCheckIn


End Class
End Namespace
