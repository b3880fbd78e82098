' Shows an exception's full text, including its stack trace, in a message box.
Namespace OPTiDocs
Module ModuleError

    Sub dealWithError(ByRef ex As Exception)


        MsgBox(ex.ToString)

    End Sub

End Module
End Namespace
