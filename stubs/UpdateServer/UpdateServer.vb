'Stand-in for the update server, to try and test VersionUpgrade here: mono UpdateServer.exe PORT FOLDER VERSION
'It listens on 127.0.0.1:PORT, serves one client at a time and writes each request it receives to the console.
'  "1,<UpfileName>": answers VERSION|<total bytes>|<entries>, the entries name<size joined by ">", one gzip block a file
'                    under FOLDER\<UpfileName>\ and in its sub-folders (named sub\file).
'  "2,<UpfileName>": sends those blocks back to back.   "3,<UpfileName>": the acknowledgement; ends the connection.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Module UpdateServer
    Sub Main(ByVal args() As String)
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("listening on 127.0.0.1:" & args(0))
        Do
            Using client As Socket = listener.AcceptSocket()
                Try
                    Serve(client, args(1), args(2))
                Catch ex As Exception
                    Console.WriteLine(ex.Message)
                End Try
            End Using
        Loop
    End Sub

    Private Sub Serve(ByVal client As Socket, ByVal folder As String, ByVal version As String)
        Dim blocks As New List(Of Byte())
        Dim request(1023) As Byte
        Do
            Dim n As Integer = client.Receive(request)
            If n <= 0 Then Exit Sub
            Dim text As String = Encoding.UTF8.GetString(request, 0, n)
            Console.WriteLine(text)
            Select Case text.Substring(0, 2)
                Case "1,"
                    Dim dir As String = Path.Combine(folder, text.Substring(2))
                    Dim entries As New List(Of String)
                    Dim total As Integer = 0
                    If Directory.Exists(dir) Then
                        Dim files As New List(Of String)(Directory.GetFiles(dir))
                        For Each subDir As String In Directory.GetDirectories(dir)
                            files.AddRange(Directory.GetFiles(subDir))
                        Next
                        For Each file As String In files
                            Dim block() As Byte = clsZIP.GZipCompress(IO.File.ReadAllBytes(file))
                            blocks.Add(block)
                            entries.Add(file.Substring(dir.Length + 1).Replace(Path.DirectorySeparatorChar, "\"c) & "<" & block.Length)
                            total += block.Length
                        Next
                    End If
                    client.Send(Encoding.UTF8.GetBytes(version & "|" & total & "|" & String.Join(">", entries)))
                Case "2,"
                    For Each block As Byte() In blocks
                        client.Send(block)
                    Next
                Case Else
                    Exit Sub
            End Select
        Loop
    End Sub
End Module
