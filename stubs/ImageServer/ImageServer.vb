' Stand-in for the image download server download.atvlinux.example: serves the files under a
' folder over HTTP on 127.0.0.1. The installer reaches it as its proxy (http_proxy), so a request
' line may carry the whole address: GET http://download.atvlinux.example/atv-images/... HTTP/1.1
' Usage: ImageServer.exe FOLDER PORT
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Serves files from the folder named by the first argument on loopback at the second argument's
''' port, with one background thread per connection; each request's path, with any full address
''' reduced to its path, gets the file or a 404.
''' </summary>
Module ImageServer
    Sub Main(ByVal args As String())
        Dim folder = Path.GetFullPath(args(0))
        Dim listener As New TcpListener(IPAddress.Loopback, Integer.Parse(args(1)))
        listener.Start()
        Console.WriteLine("Serving " & folder & " on 127.0.0.1:" & args(1))
        Do
            Dim client = listener.AcceptTcpClient()
            Dim worker As New Threading.Thread(Sub() Serve(client, folder))
            worker.IsBackground = True
            worker.Start()
        Loop
    End Sub

    Sub Serve(ByVal client As TcpClient, ByVal folder As String)
        Using stream = client.GetStream(), reader As New StreamReader(stream)
            Dim requestLine = reader.ReadLine()
            If requestLine Is Nothing Then Return
            Do While Not String.IsNullOrEmpty(reader.ReadLine())
            Loop
            Dim target = requestLine.Split(" "c)(1)
            If target.Contains("://") Then target = New Uri(target).AbsolutePath
            Dim file = Path.Combine(folder, Uri.UnescapeDataString(target).TrimStart("/"c))
            Console.WriteLine(requestLine)
            If Not IO.File.Exists(file) Then
                Dim notFound = Text.Encoding.ASCII.GetBytes("HTTP/1.1 404 Not Found" & vbCrLf & "Content-Length: 0" & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                stream.Write(notFound, 0, notFound.Length)
                Return
            End If
            Using content = IO.File.OpenRead(file)
                Dim header = Text.Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Content-Type: application/octet-stream" & vbCrLf &
                                                          "Content-Length: " & content.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                stream.Write(header, 0, header.Length)
                content.CopyTo(stream)
            End Using
        End Using
    End Sub
End Module
