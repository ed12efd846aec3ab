Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Xunit

'Runs App.exe under Mono in a new folder, against the update server stand-in, and reads what it leaves behind.
Public Class AppTests
    Implements IDisposable

    Private ReadOnly built As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly root As String = Path.Combine(Path.GetTempPath(), "AppTests-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly client As String = Path.Combine(root, "client")
    Private ReadOnly release As String = Path.Combine(root, "release", "rallelix")
    Private ReadOnly target() As Byte = File.ReadAllBytes(Path.Combine(built, "TargetApp.exe"))

    Public Sub New()
        Directory.CreateDirectory(client)
        Directory.CreateDirectory(release)
        File.Copy(Path.Combine(built, "App.exe"), Path.Combine(client, "App.exe"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(root, True)
    End Sub

    Private Function Start(ByVal dir As String, ByVal args As String, Optional ByVal iomap As String = "") As Process
        Dim info As New ProcessStartInfo("mono", args) With {.WorkingDirectory = dir, .UseShellExecute = False, .RedirectStandardOutput = True}
        info.EnvironmentVariables("MONO_IOMAP") = iomap
        Return Process.Start(info)
    End Function

    'Runs the client against the server stand-in serving release\ as the given version (none when Nothing),
    'waits for the client to end, and gives back what the server received.
    Private Function Run(ByVal version As String) As String
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        File.WriteAllText(Path.Combine(client, "Config.ini"), "[UPGRADE]" & vbLf & "URL=127.0.0.1" & vbLf & "PORT=" & port & vbLf)
        Dim server As Process = Nothing
        If version IsNot Nothing Then
            server = Start(root, Path.Combine(built, "UpdateServer.exe") & " " & port & " release " & version)
            server.StandardOutput.ReadLine()
        End If
        Assert.True(Start(client, "App.exe", "all").WaitForExit(60000), "the client did not end")
        If server Is Nothing Then Return ""
        server.Kill()
        Return server.StandardOutput.ReadToEnd()
    End Function

    'The line that the program started by the client leaves in started.log.
    Private Function Started() As String
        Dim log As String = Path.Combine(client, "started.log")
        For i As Integer = 1 To 100
            If File.Exists(log) Then Return File.ReadAllText(log).Trim()
            Threading.Thread.Sleep(100)
        Next
        Return ""
    End Function

    <Fact>
    Public Sub UpToDateStartsTheProgramWithoutDownloading()
        File.WriteAllBytes(Path.Combine(client, "rallelix.exe"), target)
        File.WriteAllBytes(Path.Combine(release, "rallelix.exe"), target)
        Dim received As String = Run("1.0.0.0")
        Assert.Contains("1,rallelix", received)
        Assert.DoesNotContain("2,", received)
        Assert.Equal("rallelix.exe 1.0.0.0", Started())
    End Sub

    <Fact>
    Public Sub UpdateWritesEveryFileAcknowledgesAndStartsTheNewProgram()
        File.WriteAllBytes(Path.Combine(release, "rallelix.exe"), target)
        Directory.CreateDirectory(Path.Combine(release, "data"))
        File.WriteAllText(Path.Combine(release, "data", "notes.txt"), "in a sub-folder")
        Assert.Contains("3,rallelix", Run("2.0.0.0"))
        Assert.Equal(target, File.ReadAllBytes(Path.Combine(client, "rallelix.exe")))
        Assert.Equal("in a sub-folder", File.ReadAllText(Path.Combine(client, "data", "notes.txt")))
        Assert.Equal("rallelix.exe 1.0.0.0", Started())
    End Sub

    <Fact>
    Public Sub EntryLeadingOutOfTheFolderIsNotWritten()
        File.WriteAllText(Path.Combine(release, "..\outside.txt"), "out")
        File.WriteAllText(Path.Combine(release, "inside.txt"), "in")
        Run("2.0.0.0")
        Assert.Equal("in", File.ReadAllText(Path.Combine(client, "inside.txt")))
        Assert.False(File.Exists(Path.Combine(root, "outside.txt")))
        Assert.Empty(Directory.GetFiles(client, "*outside*"))
    End Sub

    <Fact>
    Public Sub RunFileThatCannotBeReplacedIsWrittenUnderTheNextFreeName()
        Directory.CreateDirectory(Path.Combine(client, "rallelix.exe"))
        File.WriteAllBytes(Path.Combine(release, "rallelix.exe"), target)
        Run("2.0.0.0")
        Assert.Equal(target, File.ReadAllBytes(Path.Combine(client, "rallelix1.exe")))
        Assert.Equal("rallelix1.exe 1.0.0.0", Started())
    End Sub

    <Fact>
    Public Sub UnreachableServerStillStartsTheProgram()
        File.WriteAllBytes(Path.Combine(client, "rallelix.exe"), target)
        Run(Nothing)
        Assert.Equal("rallelix.exe 1.0.0.0", Started())
    End Sub

    <Fact>
    Public Sub IniFileGivesTheSectionsValueElseTheDefault()
        Dim ini As String = Path.Combine(root, "Config.ini")
        File.WriteAllText(ini, "[OTHER]" & vbLf & "URL=elsewhere" & vbLf & "[Upgrade]" & vbLf & " url = 127.0.0.1 " & vbLf)
        Dim cr As New clsIniFile(ini)
        Assert.Equal("127.0.0.1", cr.GetString("UPGRADE", "URL", "default"))
        Assert.Equal("default", cr.GetString("UPGRADE", "PORT", "default"))
        Assert.Equal("default", cr.GetString("MISSING", "URL", "default"))
        Assert.Equal("default", New clsIniFile(Path.Combine(root, "none.ini")).GetString("UPGRADE", "URL", "default"))
    End Sub

    <Fact>
    Public Sub GZipBlockLargerThanTheFirstBufferComesBackWholeFromTheMiddleOfAnArray()
        Dim data(20000) As Byte
        Dim rnd As New Random(1)
        rnd.NextBytes(data)
        Dim block() As Byte = clsZIP.GZipCompress(data)
        Dim buffer(block.Length + 99) As Byte
        block.CopyTo(buffer, 50)
        Assert.Equal(data, clsZIP.GZipDecompress(buffer, 50, block.Length))
    End Sub
End Class
