Imports System.Linq
Imports System.IO
Imports System.IO.Compression

Public Class Compression
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Gzips the whole input in one write. The True leaveOpen flag keeps output usable after the
    ''' GZipStream is disposed, and that disposal writes the gzip trailer, so ToArray has to run
    ''' after the inner Using block ends.
    ''' </summary>
    Public Shared Function Compress(ByVal input As Byte()) As Byte()
        Using output As New MemoryStream()
            Using zip As New GZipStream(output, CompressionMode.Compress, True)
                zip.Write(input, 0, input.Length)
            End Using
            Return output.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' The GZipStream owns the MemoryStream over input (leaveOpen is False), so disposing it closes
    ''' both; ReadAllBytes returns the whole inflated payload.
    ''' </summary>
    Public Shared Function Decompress(ByVal input As Byte()) As Byte()
        Using zip As New GZipStream(New MemoryStream(input), CompressionMode.Decompress, False)
            Return ReadAllBytes(zip)
        End Using
    End Function

    Private Shared Function ReadAllBytes(ByVal zip As GZipStream) As Byte()
        Dim bytesToRead As Integer = 100
        Dim b() As Byte = New Byte(bytesToRead - 1) {}
        Dim startPos As Integer = 0
        Dim bytesRead As Integer = 0
        Dim retVal As Byte()
        Dim totalRead As Integer = 0
        Do
            ' The buffer doubles whenever fewer than 100 free bytes remain. For example, after the
            ' first read fills 100 bytes, 100 + 100 > 100, so it grows to 200.
            If b.Length < totalRead + bytesToRead Then
                Dim arr(b.Length * 2 - 1) As Byte
                Array.Copy(b, arr, b.Length)
                b = arr
            End If
            bytesRead = zip.Read(b, startPos, bytesToRead)
            startPos += bytesRead
            totalRead += bytesRead
        Loop While bytesRead > 0
        ' The loop stops when Read returns 0, and the result is trimmed to totalRead. An empty
        ' stream gives ReDim retVal(-1), a zero-length array.
        ReDim retVal(totalRead - 1)
        Array.Copy(b, retVal, totalRead)
        Return retVal
    End Function
End Class
