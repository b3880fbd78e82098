' Sums the sizes of the files in a folder, optionally including all subfolders, and lets other
' code stop the sum through the shared abort flag.
Namespace OPTiDocs
Module ModuleDirectory

    ''' <summary>
    ''' Checked between files and never reset here, so once True every later call returns 0.
    ''' </summary>
    Public abort As Boolean

    Function GetFolderSize(ByVal DirPath As String, ByVal includeSubFolders As Boolean) As Long
        Try
            Dim FileSize As Long = 0
            Dim DirInfo As IO.DirectoryInfo = New IO.DirectoryInfo(DirPath)
            Dim FileInfo() As IO.FileInfo
            If includeSubFolders = True Then
                FileInfo = DirInfo.GetFiles("*", IO.SearchOption.AllDirectories) 'Include subfolders
            Else
                FileInfo = DirInfo.GetFiles("*", IO.SearchOption.TopDirectoryOnly) 'Do not include subfolders
            End If

            Dim fileEnumerator As IEnumerator = FileInfo.GetEnumerator()
            While fileEnumerator.MoveNext() And Not abort
                FileSize += CType(fileEnumerator.Current, IO.FileInfo).Length
            End While

            Return FileSize

        Catch ex As Exception
            dealWithError(ex)
            Return -1

        End Try

    End Function

End Module
End Namespace
