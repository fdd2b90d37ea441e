' Stands in for the product's update web server, which can't be had. Serves the files of a folder
' on 127.0.0.1 so that the update check runs here through http_proxy; the update host name in src
' stays as written. Usage: UpdateServer.exe PORT [FOLDER] (default: the folder of the exe).
Imports System
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' A tiny HTTP server: answers "GET http://host/name HTTP/1.1" and "GET /name HTTP/1.1" with the
''' file named by the last path segment, 404 when there is none; runs until killed.
''' </summary>
Module UpdateServer
    ''' <summary>
    ''' Arguments: the port, then optionally the folder to serve.
    ''' </summary>
    Sub Main(ByVal args As String())
        Dim port As Integer = Integer.Parse(args(0))
        Dim folder As String = If(args.Length > 1, args(1), AppDomain.CurrentDomain.BaseDirectory)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("Serving " & folder & " on 127.0.0.1:" & port)
        Do
            Try
                Using client = listener.AcceptTcpClient(), stream = client.GetStream()
                    Dim reader As New StreamReader(stream, Encoding.ASCII)
                    Dim parts As String() = If(reader.ReadLine(), "").Split(" "c)
                    Do While reader.ReadLine() <> ""
                    Loop
                    Dim name As String = If(parts.Length > 1, Path.GetFileName(parts(1).Split("?"c)(0)), "")
                    Dim file As String = Path.Combine(folder, name)
                    Dim status As String = "200 OK"
                    Dim body As Byte()
                    If name <> "" AndAlso IO.File.Exists(file) Then
                        body = IO.File.ReadAllBytes(file)
                    Else
                        status = "404 Not Found"
                        body = Encoding.ASCII.GetBytes("Not found")
                    End If
                    Dim head As Byte() = Encoding.ASCII.GetBytes("HTTP/1.1 " & status & vbCrLf & "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                    stream.Write(head, 0, head.Length)
                    stream.Write(body, 0, body.Length)
                End Using
            Catch ex As Exception
            End Try
        Loop
    End Sub
End Module
