Imports System.Net.Sockets
Imports System.Net
Imports System.IO

Module modMain
    Public _Socket As New System.Net.Sockets.Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
    Public Ver1 As String = "0.0"
    Sub Main(ByVal args() As String)
        Dim cr As New clsIniFile(Application.StartupPath & "\Config.ini")
        UpDirectory = cr.GetString("UPGRADE", "UpfileName", UpDirectory)
        RunfileName = cr.GetString("UPGRADE", "RunfileName", RunfileName)
        URL = cr.GetString("UPGRADE", "URL", URL)
        PORT = cr.GetString("UPGRADE", "PORT", PORT)
        Try
            _Socket.Connect(DNS2IP(URL), CInt(PORT))
            If (_Socket.Connected) Then
                Dim info(1023) As Byte
                _Socket.SendTimeout = 5000
                _Socket.ReceiveTimeout = 5000
                Dim len = 0
                Dim writeByte() As Byte = Text.Encoding.ASCII.GetBytes("1," & UpDirectory)
                _Socket.Send(writeByte)
                len = _Socket.Receive(info)
                Dim item = Text.Encoding.UTF8.GetString(info, 0, len)
                Dim ike() As String = item.Split("|")
                If (ike.Length = 3) Then
                    If (IsNumeric(ike(1))) Then
                        If (CInt(ike(1)) > 0) Then
                            Dim VN As String = ike(0)
                            Dim srt As String = ike(2)
                            If IO.File.Exists(RunfileName) Then Ver1 = FileVersionInfo.GetVersionInfo(RunfileName).FileVersion.ToString
                            Dim infx() As String = srt.Split(">")
                            If (Ver1 <> VN) Then
                                If infx.Length > 0 Then
                                    Dim fm As New frmMain()
                                    fm.inf = infx
                                    fm.len1 = CDec(ike(1))
                                    Application.Run(fm)
                                End If
                            End If
                        End If
                    End If
                End If
                _Socket.Close()
            End If
        Catch ex As Exception

        End Try
        Try
            If IO.File.Exists(RunfileName) Then Process.Start(RunfileName)
        Catch ex As Exception

        End Try

    End Sub
    Private Function DNS2IP(ByVal url As String) As IPAddress
        Try
            Dim ipaddr As IPAddress = Nothing
            If Not IPAddress.TryParse(url, ipaddr) Then
                Return System.Net.Dns.GetHostEntry(url).AddressList(0)
            Else
                Return ipaddr
            End If
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

End Module
