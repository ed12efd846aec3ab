Imports System.IO
Imports System.IO.Compression
Imports System.Text

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Public len1 As Decimal
    Public len2 As Decimal
    Public inf() As String

    Private Sub writeFile(ByVal fileName As String, ByVal bytes As Byte())

        Try
            If (fileName <> RunfileName) Then
                Using rawFile As FileStream = IO.File.Open(Application.StartupPath & "\" & fileName, FileMode.Create, IO.FileAccess.Write)
                    Using writer As BinaryWriter = New BinaryWriter(rawFile, Encoding.Default)
                        writer.Write(bytes)
                        writer.Flush()
                        writer.Close()
                    End Using
                    rawFile.Close()
                End Using
            Else
                Dim fidex As Integer = 0
                Dim ei As String = ""
                While (fidex < 9)
                    If (fidex > 0) Then
                        ei = fileName.Split(".")(0) & CStr(fidex) & ".exe"
                    Else
                        ei = fileName.Split(".")(0) & ".exe"
                    End If

                    Dim fileStr = Application.StartupPath & "\" & ei
                    Try
                        Using rawFile As FileStream = IO.File.Open(fileStr, FileMode.Create, IO.FileAccess.Write)
                            Using writer As BinaryWriter = New BinaryWriter(rawFile, Encoding.Default)
                                writer.Write(bytes)
                                writer.Flush()
                                writer.Close()
                            End Using
                            rawFile.Close()
                        End Using
                        Exit While
                    Catch ex As Exception
                    End Try
                    fidex = fidex + 1
                End While
                If ((fidex < 9) And (fidex > 0)) Then
                    RunfileName = ei
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.vu
    End Sub

    Private Sub FrmMain_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ProgressBar1.Maximum = len1
        ProgressBar1.Value = 0
        BackgroundWorker1.WorkerReportsProgress = True
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    Private Sub BackgroundWorker1_DoWork(sender As Object, e As ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Try
            _Socket.ReceiveTimeout = 30000
            Dim writeByte() As Byte = Encoding.ASCII.GetBytes("2," & UpDirectory)
            _Socket.Send(writeByte)
            _Socket.SendBufferSize = 128
            _Socket.ReceiveBufferSize = 1024 * 64
            Dim info(_Socket.ReceiveBufferSize - 1) As Byte

            len2 = 0
            Using wrt As New IO.MemoryStream
                Do While len2 < len1
                    Dim N As Integer = _Socket.Receive(info)
                    If (N <= 0) Then
                        Exit Do
                    Else
                        wrt.Write(info, 0, N)
                    End If
                    len2 += N
                    BackgroundWorker1.ReportProgress(len2)
                Loop
                If (len2 = len1) Then
                    Dim fromDataIdex As Integer = 0
                    For Idex = 0 To inf.Length - 1
                        Dim ike() As String = inf(Idex).Split("<")
                        If (ike.Length = 2) Then
                            If (IsNumeric(ike(1))) Then
                                If CDec(ike(1)) > 0 Then
                                    Dim intSize As Decimal = CDec(ike(1))
                                    Dim bs() As Byte = clsZIP.GZipDecompress(wrt.ToArray, fromDataIdex, intSize)
                                    fromDataIdex += CInt(intSize)
                                    If IsInsideStartupPath(ike(0)) Then
                                        Dim dn() As String = ike(0).Split("\")
                                        If (dn.Length > 1) Then
                                            If Not Directory.Exists(String.Format("{0}\{1}", Application.StartupPath, dn(0))) Then Directory.CreateDirectory(String.Format("{0}\{1}", Application.StartupPath, dn(0)))
                                        End If
                                        writeFile(ike(0), bs)
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
                wrt.Close()
            End Using
            writeByte = Encoding.ASCII.GetBytes("3," & UpDirectory)
            _Socket.Send(writeByte)
        Catch ex As Exception

        Finally
            _Socket.Close()
            toClose()
        End Try
    End Sub

    Private Function IsInsideStartupPath(ByVal fileName As String) As Boolean
        Try
            Dim baseDir As String = Path.GetFullPath(Application.StartupPath).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
            Dim target As String = Path.GetFullPath(Application.StartupPath & "\" & fileName)
            Return target.StartsWith(baseDir, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub toClose()
        If Me.InvokeRequired Then
            Me.BeginInvoke(New MethodInvoker(AddressOf toClose))
        Else
            Me.Close()
        End If
    End Sub

    Private Sub BackgroundWorker1_ProgressChanged(sender As Object, e As ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        ProgressBar1.Value = e.ProgressPercentage
        If (len1 > 0) Then
            lab.Text = CInt((ProgressBar1.Value / len1) * 100) & "%"
        End If
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        Me.Close()
    End Sub
End Class
