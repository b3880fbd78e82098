' Stand-in of the mind-map host, NOT the real host: the entry point that reads the command line
' and opens the host window (HostForm), which loads the OPTiDocs add-in.
' Usage: HostStandIn.exe [--user NAME] [--email ADDRESS] [MAPFILE]
Public Module Program

    <STAThread>
    Public Sub Main(ByVal args As String())
        Dim userName As String = "", userEmail As String = "", mapFile As String = ""
        Dim i As Integer = 0
        While i < args.Length
            If (args(i) = "--user" Or args(i) = "--email") And i + 1 < args.Length Then
                If args(i) = "--user" Then userName = args(i + 1) Else userEmail = args(i + 1)
                i += 1
            ElseIf args(i).StartsWith("--") Or mapFile <> "" Then
                MessageBox.Show("Usage: HostStandIn.exe [--user NAME] [--email ADDRESS] [MAPFILE]", "Host stand-in")
                Exit Sub
            Else
                mapFile = args(i)
            End If
            i += 1
        End While

        Application.EnableVisualStyles()
        Dim host As HostForm
        Try
            host = New HostForm(userName, userEmail, mapFile)
        Catch ex As Exception
            MessageBox.Show("The map could not be opened: " & ex.Message, "Host stand-in", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        Application.Run(host)
    End Sub

End Module
