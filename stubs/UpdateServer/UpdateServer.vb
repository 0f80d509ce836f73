' Stand-in for the release server behind http://updates.example/version.txt, which can't be had
' here. It answers every GET with the version text given on its command line, on 127.0.0.1 and
' the port given on its command line:  mono UpdateServer.exe PORT VERSION
' The program reaches it when started with http_proxy=http://127.0.0.1:PORT.
Public Module Program

    Public Sub Main(ByVal args As String())
        Dim body As Byte() = Encoding.UTF8.GetBytes(args(1))
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Do
            Using client As TcpClient = listener.AcceptTcpClient()
                Dim stream As NetworkStream = client.GetStream()
                Dim reader As New StreamReader(stream, Encoding.ASCII)
                Dim request As String = reader.ReadLine()
                While reader.ReadLine() <> ""
                End While
                Dim status As String = If(request IsNot Nothing AndAlso request.StartsWith("GET "), "200 OK", "405 Method Not Allowed")
                Dim answer As Byte() = If(status = "200 OK", body, New Byte() {})
                Dim head As Byte() = Encoding.ASCII.GetBytes("HTTP/1.1 " & status & vbCrLf & "Content-Type: text/plain" & vbCrLf &
                    "Content-Length: " & answer.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                stream.Write(head, 0, head.Length)
                stream.Write(answer, 0, answer.Length)
            End Using
        Loop
    End Sub

End Module
