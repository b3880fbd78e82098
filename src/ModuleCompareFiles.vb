Namespace OPTiDocs
Module ModuleCompareFiles

    ''' <summary>
    ''' Returns True when the bytes are identical. Equal path strings return True without touching
    ''' the disk, and unequal lengths return False before reading.
    ''' </summary>
    Public Function CompareFiles(ByVal filePathOne As String, ByVal filePathTwo As String) As Boolean
        If filePathOne = filePathTwo Then
            Return True
        Else
            Dim fsOne, fsTwo As System.IO.FileStream
            Dim ByteOne, ByteTwo As Integer
            fsOne = New System.IO.FileStream(filePathOne, System.IO.FileMode.Open)
            fsTwo = New System.IO.FileStream(filePathTwo, System.IO.FileMode.Open)
            If fsOne.Length <> fsTwo.Length Then
                fsOne.Close()
                fsTwo.Close()
                Return False
            Else
                Dim isEqual As Boolean = True
                Do
                    ByteOne = fsOne.ReadByte()
                    ByteTwo = fsTwo.ReadByte()
                    If ByteOne <> ByteTwo Then
                        isEqual = False
                        Exit Do
                    End If
                Loop While ByteOne <> -1
                fsOne.Close()
                fsTwo.Close()
                Return isEqual
            End If
            
        End If
    End Function

End Module
End Namespace
