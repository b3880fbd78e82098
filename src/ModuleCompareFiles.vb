' Compares two files byte by byte and returns True when their contents match.
Namespace OPTiDocs
Module ModuleCompareFiles

    Public Function CompareFiles(ByVal filePathOne As String, ByVal filePathTwo As String) As Boolean
        ' Identical path strings return True without opening either file; different spellings of
        ' one path are opened and compared.
        If filePathOne = filePathTwo Then
            Return True
        Else
            Dim ByteOne, ByteTwo As Integer
            ' Opened for reading only, and closed by Using even when an open or a read throws.
            Using fsOne As New System.IO.FileStream(filePathOne, System.IO.FileMode.Open, System.IO.FileAccess.Read), _
                  fsTwo As New System.IO.FileStream(filePathTwo, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                ' Unequal lengths return False without reading a byte.
                If fsOne.Length <> fsTwo.Length Then
                    Return False
                Else
                    Dim isEqual As Boolean = True
                    ' Equal lengths mean both streams return -1 on the same read, ending the loop;
                    ' two empty files give -1 at once and True.
                    Do
                        ByteOne = fsOne.ReadByte()
                        ByteTwo = fsTwo.ReadByte()
                        If ByteOne <> ByteTwo Then
                            isEqual = False
                            Exit Do
                        End If
                    Loop While ByteOne <> -1
                    Return isEqual
                End If
            End Using

        End If
    End Function

End Module
End Namespace
