Namespace OPTiDocs
Module ModuleCheckURL

    ''' <summary>
    ''' Only warns, without stopping anything, when the link is a web or FTP address rather than a
    ''' file path.
    ''' </summary>
    Private Sub checkURL(ByRef URL As String)

        If URL.StartsWith("http://") Or URL.StartsWith("ftp://") Or URL.StartsWith("https://") Then
            MsgBox("Hyperlink is not to a unc path document")
        End If

    End Sub


End Module
End Namespace
