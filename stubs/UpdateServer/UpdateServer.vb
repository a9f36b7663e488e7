' Stand-in for the vendor's update server: serves the files of a folder (stubs/updates by
' default) by the URL's path on 127.0.0.1:PORT, 404 for any other path. The program reaches it
' through the setting http_proxy=http://127.0.0.1:PORT, so the addresses in its code stay as
' they are. Usage: mono UpdateServer.exe PORT [FOLDER]
Imports System.Net
Imports System.Net.Sockets

Module UpdateServer

    Sub Main(ByVal args() As String)
        Dim port As Integer = CInt(args(0))
        Dim root As String = If(args.Length > 1, args(1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "updates"))
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("Serving " & Path.GetFullPath(root) & " on 127.0.0.1:" & port)
        Do
            Using client As TcpClient = listener.AcceptTcpClient()
                Try
                    Answer(client.GetStream(), root)
                Catch ex As Exception
                    Console.WriteLine(ex.Message)
                End Try
            End Using
        Loop
    End Sub

    ''' <summary>Reads one request (a proxy request names the whole URL) and sends the file its path names.</summary>
    Private Sub Answer(ByVal stream As NetworkStream, ByVal root As String)
        Dim reader As New StreamReader(stream, Text.Encoding.ASCII)
        Dim target As String = reader.ReadLine().Split(" "c)(1)
        Do While reader.ReadLine() <> ""
        Loop
        Dim urlPath As String = If(target.StartsWith("/"), target, New Uri(target).AbsolutePath)
        Dim file As String = Path.Combine(root, Uri.UnescapeDataString(urlPath).TrimStart("/"c))
        Dim status As String = "200 OK"
        Dim body() As Byte
        If IO.File.Exists(file) Then
            body = IO.File.ReadAllBytes(file)
        Else
            status = "404 Not Found"
            body = Text.Encoding.ASCII.GetBytes("Not found")
        End If
        Console.WriteLine(status & " " & target)
        Dim head() As Byte = Text.Encoding.ASCII.GetBytes("HTTP/1.1 " & status & vbCrLf & "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
        stream.Write(head, 0, head.Length)
        stream.Write(body, 0, body.Length)
    End Sub
End Module
