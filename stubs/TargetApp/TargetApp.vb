'Stand-in for the program that VersionUpgrade keeps up to date and starts:
'it appends its file name and file version to started.log in the working folder, and ends.
Module TargetApp
    Sub Main()
        Dim self As String = Reflection.Assembly.GetExecutingAssembly().Location
        IO.File.AppendAllText("started.log", IO.Path.GetFileName(self) & " " & FileVersionInfo.GetVersionInfo(self).FileVersion & Environment.NewLine)
    End Sub
End Module
