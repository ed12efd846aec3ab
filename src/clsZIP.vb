Imports System.IO
Imports System.IO.Compression

Public Class clsZIP
    Public msg As String

    Public Shared Function ReadAllBytesFromStream(ByVal stream As Stream, ByRef buffer() As Byte) As Integer
        Dim offset As Integer = 0
        Dim totalCount As Integer = 0
        While True
            Dim bytesRead As Integer = stream.Read(buffer, offset, 1024)
            If bytesRead = 0 Then
                Exit While
            End If
            offset += bytesRead
            totalCount += bytesRead
            If buffer.Length < offset + 1024 Then
                Array.Resize(buffer, buffer.Length + 8192)
            End If
        End While
        Return totalCount
    End Function

    Public Shared Function GZipCompress(ByVal Buffer() As Byte) As Byte()
        Dim result() As Byte
        Using ms As New MemoryStream()
            Using zip As New GZipStream(ms, CompressionMode.Compress, True)
                zip.Write(Buffer, 0, Buffer.Length)
                zip.Close()
                result = ms.ToArray()
            End Using
            ms.Close()
        End Using
        Return result
    End Function

    Public Shared Function GZipDecompress(ByVal Buffer() As Byte, ByVal start As Integer, ByVal len As Integer) As Byte()
        Dim result() As Byte
        Using ms As New MemoryStream(Buffer, start, len)
            Using zip As New GZipStream(ms, CompressionMode.Decompress)
                Dim data(8191) As Byte
                Dim count As Integer = ReadAllBytesFromStream(zip, data)
                Array.Resize(data, count)
                zip.Close()
                ms.Flush()
                result = data
            End Using
            ms.Close()
        End Using
        Return result
    End Function

End Class
