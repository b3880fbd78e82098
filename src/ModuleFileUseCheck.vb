Namespace OPTiDocs
Module ModuleFileUseCheck

    ''' <summary>
    ''' How long a step waits for another program to release a file. After that the step goes on,
    ''' and what then fails is reported as an error.
    ''' </summary>
    Friend Const FileWaitSeconds As Integer = 5

    ''' <summary>
    ''' A file counts as open when it cannot be opened unshared. Any IOException, including a
    ''' missing file, also returns True.
    ''' </summary>
    Function isFileOpen(ByVal filename As String) As Boolean
        Dim fs As IO.FileStream
        Try
            fs = IO.File.Open(filename, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
            Return False
        Catch ex As IO.IOException
            Return True
        Finally
            If Not IsNothing(fs) Then
                fs.Close()
                fs = Nothing
            End If
        End Try
    End Function

End Module
End Namespace
