Imports System.IO

Public Class clsIniFile
    Private ReadOnly iniPath As String

    Public Sub New(ByVal iniPath As String)
        Me.iniPath = iniPath
    End Sub

    'Reads Key=Value from [Section] of the file, as Windows does: names match without regard to case.
    Public Function GetString(ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String
        If Not File.Exists(iniPath) Then Return defaultValue
        Dim inSection As Boolean = False
        For Each line As String In File.ReadAllLines(iniPath)
            line = line.Trim()
            If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                inSection = String.Equals(line.Substring(1, line.Length - 2).Trim(), section, StringComparison.OrdinalIgnoreCase)
            ElseIf inSection AndAlso line.Contains("=") Then
                Dim eq As Integer = line.IndexOf("=")
                If String.Equals(line.Substring(0, eq).Trim(), key, StringComparison.OrdinalIgnoreCase) Then Return line.Substring(eq + 1).Trim()
            End If
        Next
        Return defaultValue
    End Function
End Class
