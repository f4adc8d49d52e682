' Stand-in for the update server, which can't be had here: serves a folder over HTTP on
' 127.0.0.1. A request line may carry the full URL, as a proxy receives it, so with http_proxy
' pointing here "GET http://updates.example/updates/vse7/versioninfo.txt" is answered with
' <folder>/updates/vse7/versioninfo.txt.
' Usage: mono UpdateServer.exe <folder> <port>
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Module UpdateServer

    Sub Main(ByVal args As String())
        Dim root As String = Path.GetFullPath(args(0))
        Dim listener As New TcpListener(IPAddress.Loopback, Integer.Parse(args(1)))
        listener.Start()
        Do
            Using client As TcpClient = listener.AcceptTcpClient()
                Serve(client.GetStream(), root)
            End Using
        Loop
    End Sub

    Sub Serve(ByVal stream As NetworkStream, ByVal root As String)
        Dim reader As New StreamReader(stream, Encoding.ASCII)
        Dim requestLine As String = reader.ReadLine()
        Do While Not String.IsNullOrEmpty(reader.ReadLine())
        Loop
        If requestLine Is Nothing Then Return
        Dim target As String = requestLine.Split(" "c)(1)
        Dim localPath As String = If(target.StartsWith("/"), target, New Uri(target).AbsolutePath)
        Dim file As String = Path.GetFullPath(Path.Combine(root, Uri.UnescapeDataString(localPath).TrimStart("/"c)))
        Dim body As Byte()
        Dim status As String
        If file.StartsWith(root) AndAlso IO.File.Exists(file) Then
            body = IO.File.ReadAllBytes(file)
            status = "200 OK"
        Else
            body = Encoding.ASCII.GetBytes("Not found")
            status = "404 Not Found"
        End If
        Console.WriteLine(requestLine & " -> " & status)
        Dim head As Byte() = Encoding.ASCII.GetBytes("HTTP/1.1 " & status & vbCrLf & "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
        stream.Write(head, 0, head.Length)
        stream.Write(body, 0, body.Length)
    End Sub

End Module
