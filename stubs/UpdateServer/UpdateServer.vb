' Stand-in for the update server: serves latest.txt over HTTP on 127.0.0.1 (reached through http_proxy).
Module UpdateServer
    Sub Main(ByVal args As String())
        Dim fileName As String = If(args.Length > 0, args(0), "latest.txt")
        Dim port As Integer = If(args.Length > 1, CInt(args(1)), 8790)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("Serving " & Path.GetFullPath(fileName) & " on 127.0.0.1:" & port)
        Do
            Using client As TcpClient = listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                Try
                    Dim reader As New StreamReader(stream, Encoding.ASCII)
                    Dim request() As String = (reader.ReadLine() & "  ").Split(" "c)
                    Do While Not String.IsNullOrEmpty(reader.ReadLine())
                    Loop
                    Dim body() As Byte = New Byte() {}
                    Dim status As String = "404 Not Found"
                    If request(0) = "GET" AndAlso request(1).EndsWith("/latest.txt") AndAlso File.Exists(fileName) Then
                        body = File.ReadAllBytes(fileName)
                        status = "200 OK"
                    End If
                    Dim head() As Byte = Encoding.ASCII.GetBytes("HTTP/1.1 " & status & vbCrLf &
                        "Content-Type: text/plain; charset=utf-8" & vbCrLf & "Content-Length: " & body.Length & vbCrLf &
                        "Connection: close" & vbCrLf & vbCrLf)
                    stream.Write(head, 0, head.Length)
                    stream.Write(body, 0, body.Length)
                Catch ex As IOException
                End Try
            End Using
        Loop
    End Sub
End Module
