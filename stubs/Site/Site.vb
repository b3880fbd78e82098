' Stand-in of the vendor's web site for the update check (ModuleCheckForUpdates.UrlIsValid), for
' machines without internet. It is NOT the real site: a small HTTP server on 127.0.0.1 that answers
' 200 for the vendor's home page http://www.docvendor.example/ and for the addresses it is given,
' and 404 for everything else. It also works as an HTTP proxy (a request line with a full address
' is judged on that address), so a run with http_proxy=http://127.0.0.1:PORT reaches it for any
' host. Usage: SiteStandIn.exe PORT [ADDRESS ...]   (PORT 0 = pick a free port)
Imports System
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Namespace SiteStandIn

    Public Class VendorSite
        Public Const HomePage As String = "http://www.docvendor.example/"

        Private ReadOnly _pages As New HashSet(Of String)
        Private _listener As TcpListener
        Private _stopped As Boolean

        ''' <summary>Serves the vendor's home page plus <paramref name="pages"/> (absolute http addresses).</summary>
        Public Sub New(pages As IEnumerable(Of String))
            _pages.Add(Normalise(HomePage))
            For Each page In pages
                Dim key = Normalise(page)
                If key Is Nothing Then Throw New ArgumentException("Not an absolute http address: " & page)
                _pages.Add(key)
            Next
        End Sub

        ''' <summary>The port listened on (the chosen one when started with port 0).</summary>
        Public ReadOnly Property Port As Integer
            Get
                Return CType(_listener.LocalEndpoint, IPEndPoint).Port
            End Get
        End Property

        ''' <summary>Listens on 127.0.0.1:port (0 = a free port) and accepts on a background thread.</summary>
        Public Sub Start(port As Integer)
            _listener = New TcpListener(IPAddress.Loopback, port)
            _listener.Start()
            Dim acceptThread As New Thread(AddressOf AcceptLoop) With {.IsBackground = True}
            acceptThread.Start()
        End Sub

        Public Sub [Stop]()
            _stopped = True
            _listener.Stop()
        End Sub

        ''' <summary>Scheme and host lower-cased, default port dropped, empty path = "/"; Nothing if not http.</summary>
        Public Shared Function Normalise(address As String) As String
            Dim uri As Uri = Nothing
            If Not Uri.TryCreate(address, UriKind.Absolute, uri) OrElse uri.Scheme <> Uri.UriSchemeHttp Then Return Nothing
            Return uri.Scheme & "://" & uri.Host & If(uri.IsDefaultPort, "", ":" & uri.Port) & uri.PathAndQuery
        End Function

        Private Sub AcceptLoop()
            While Not _stopped
                Dim client As TcpClient
                Try
                    client = _listener.AcceptTcpClient()
                Catch ex As Exception When _stopped OrElse TypeOf ex Is SocketException OrElse TypeOf ex Is ObjectDisposedException
                    Return
                End Try
                ThreadPool.QueueUserWorkItem(Sub() Handle(client))
            End While
        End Sub

        ' One request per connection, then "Connection: close".
        Private Sub Handle(client As TcpClient)
            Using client
                Try
                    client.ReceiveTimeout = 5000
                    Dim stream = client.GetStream()
                    Dim reader As New StreamReader(stream, Encoding.ASCII)
                    Dim parts = If(reader.ReadLine(), "").Split(" "c)
                    Dim host As String = Nothing
                    Dim line = reader.ReadLine()
                    While Not String.IsNullOrEmpty(line)
                        If line.StartsWith("Host:", StringComparison.OrdinalIgnoreCase) Then host = line.Substring(5).Trim()
                        line = reader.ReadLine()
                    End While
                    Dim method = parts(0), target = If(parts.Length > 1, parts(1), "")
                    ' Proxy form ("GET http://host/path") is judged as is; origin form on Host + path.
                    Dim address = If(target.StartsWith("/"), "http://" & If(host, "127.0.0.1:" & Port) & target, target)
                    Dim found = (method = "GET" OrElse method = "HEAD") AndAlso _pages.Contains(If(Normalise(address), ""))
                    Dim status = If(found, "200 OK", "404 Not Found")
                    Dim body = Encoding.ASCII.GetBytes("<html><body>" & status & "</body></html>" & vbCrLf)
                    Dim head = Encoding.ASCII.GetBytes("HTTP/1.1 " & status & vbCrLf &
                        "Content-Type: text/html" & vbCrLf &
                        "Content-Length: " & body.Length & vbCrLf &
                        "Connection: close" & vbCrLf & vbCrLf)
                    stream.Write(head, 0, head.Length)
                    If method <> "HEAD" Then stream.Write(body, 0, body.Length)
                Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is SocketException OrElse TypeOf ex Is ObjectDisposedException
                    ' The client went away or timed out: nothing to answer.
                End Try
            End Using
        End Sub
    End Class

    Module Program
        Function Main(args As String()) As Integer
            Dim port As Integer
            If args.Length < 1 OrElse Not Integer.TryParse(args(0), port) Then
                Console.Error.WriteLine("usage: SiteStandIn.exe PORT [ADDRESS ...]")
                Return 2
            End If
            Dim site As VendorSite
            Try
                site = New VendorSite(args.Skip(1))
            Catch ex As ArgumentException
                Console.Error.WriteLine(ex.Message)
                Return 2
            End Try
            site.Start(port)
            Console.WriteLine("listening on 127.0.0.1:" & site.Port)
            Thread.Sleep(Timeout.Infinite)
            Return 0
        End Function
    End Module

End Namespace
