' Stand-in for NICT's time service (https and http, ntp-a1/ntp-b1.nict.go.jp/cgi-bin/ntp), which
' these machines can't reach. GetNictTime reaches it as its HTTP proxy (http_proxy=http://127.0.0.1:PORT).
' GET /cgi-bin/ntp (absolute URL or path) answers a page whose fourth line is the seconds since
' 1900 (UTC, with milliseconds) by this machine's clock plus an offset; other paths get 404, and a
' CONNECT (the https URLs) gets 403, as from a proxy that allows no tunnels.
' Start: NictTimeServer.exe PORT [OFFSET_SECONDS]
Public Class NictTimeServer

    Private ReadOnly listener As TcpListener
    Private ReadOnly offsetSeconds As Double
    Public ReadOnly Port As Integer

    Public Shared Sub Main(args As String())
        Dim server As New NictTimeServer(CInt(args(0)), If(args.Length > 1, Val(args(1)), 0))
        Console.WriteLine("NictTimeServer: 127.0.0.1:" & server.Port)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    Public Sub New(port As Integer, offsetSeconds As Double)
        Me.offsetSeconds = offsetSeconds
        listener = New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Me.Port = CType(listener.LocalEndpoint, IPEndPoint).Port
        Dim acceptLoop As New Threading.Thread(AddressOf Serve)
        acceptLoop.IsBackground = True
        acceptLoop.Start()
    End Sub

    Public Sub [Stop]()
        listener.Stop()
    End Sub

    Private Sub Serve()
        Try
            Do
                Using client As TcpClient = listener.AcceptTcpClient()
                    Answer(client.GetStream())
                End Using
            Loop
        Catch ex As SocketException
            ' Stop() ends the loop.
        End Try
    End Sub

    Private Sub Answer(stream As NetworkStream)
        Dim reader As New StreamReader(stream)
        Dim request As String() = Split(reader.ReadLine(), " ")
        Do While reader.ReadLine() <> ""
        Loop
        Dim target As String = request(1)
        Dim status As String = "404 Not Found"
        If request(0) = "CONNECT" Then
            status = "403 Forbidden"
        ElseIf Not target.StartsWith("/") Then
            target = New Uri(target).AbsolutePath
        End If
        Dim body As String = ""
        If target = "/cgi-bin/ntp" Then
            Dim seconds As Double = (DateTime.UtcNow - New DateTime(1900, 1, 1)).TotalSeconds + offsetSeconds
            status = "200 OK"
            body = "<HTML>" & vbLf & "<HEAD><TITLE>ntp</TITLE></HEAD>" & vbLf & "<BODY>" & vbLf &
                seconds.ToString("F3", Globalization.CultureInfo.InvariantCulture) & vbLf & "</BODY>" & vbLf & "</HTML>" & vbLf
        End If
        Dim bytes As Byte() = Text.Encoding.ASCII.GetBytes(body)
        Dim header As Byte() = Text.Encoding.ASCII.GetBytes("HTTP/1.0 " & status & vbCrLf & "Content-Type: text/html" & vbCrLf &
            "Content-Length: " & bytes.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
        stream.Write(header, 0, header.Length)
        stream.Write(bytes, 0, bytes.Length)
    End Sub

End Class
