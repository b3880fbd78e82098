Namespace OPTiDocs
Module ModuleCheckStoragePath

    ''' <summary>
    ''' Returns True when the path names an existing directory; a file at that path, or a missing
    ''' one, gives False.
    ''' </summary>
    Function storageExists(ByRef DirectoryPath As String) As Boolean
        Try


            If System.IO.Directory.Exists(DirectoryPath) Then
                Return True
            End If

            If Not System.IO.Directory.Exists(DirectoryPath) Then
                Return False
               
            End If
        Catch ex As Exception
            ' If dealWithError returns, the function ends without a Return, so Visual Basic yields
            ' False.
            dealWithError(ex)

           
        End Try

    End Function

End Module
End Namespace
