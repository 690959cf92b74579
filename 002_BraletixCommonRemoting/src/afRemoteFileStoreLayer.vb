Imports System.Data.SqlClient
Imports System.IO
Imports Braletix.Common.Data.Utils

''' <summary>
''' The server side of the file store: a file goes into the FileData column of a row in chunks
''' and comes back in chunks. A new instance serves each call, so an upload collects its chunks
''' in a temporary file named in the FileStoreFileData that the client hands back each time.
''' </summary>
Public Class afRemoteFileStoreLayer
    Inherits MarshalByRefObject

    Public Function InsertFile(ByVal FileName As String, ByVal ViewName As String, ByVal PrimKey As String, ByVal ConnectionString As String) As FileStoreFileData
        Return New FileStoreFileData With {.FileName = FileName, .ViewName = ViewName, .PrimKey = PrimKey,
            .ConnectionString = ConnectionString, .TempPath = Path.GetTempFileName()}
    End Function

    ''' <summary>Appends a chunk; the last one stores the file with its name, size and CRC.</summary>
    Public Sub InsertFileData(ByVal File As FileStoreFileData, ByVal Data() As Byte, ByVal Length As Integer, ByVal Done As Boolean)
        Using lStream As New FileStream(File.TempPath, FileMode.Append)
            If Length > 0 Then lStream.Write(Data, 0, Length)
        End Using
        If Not Done Then Exit Sub
        Try
            Dim lData = IO.File.ReadAllBytes(File.TempPath)
            Using lConnection = afRemoteSqlAccessLayer.OpenConnection(File.ConnectionString), lCommand = lConnection.CreateCommand()
                lCommand.CommandText = "UPDATE " & afRemoteSqlAccessLayer.QuoteName(File.ViewName) & " SET [FileName] = @FileName, [FileSize] = @FileSize, [CRC] = @CRC, [FileData] = @FileData, [Updated] = GETDATE() WHERE [PrimKey] = @PrimKey"
                lCommand.Parameters.AddWithValue("@FileName", File.FileName)
                lCommand.Parameters.AddWithValue("@FileSize", CLng(lData.Length))
                lCommand.Parameters.AddWithValue("@CRC", New CRC32().GetCrc32(File.TempPath))
                lCommand.Parameters.Add("@FileData", SqlDbType.VarBinary, -1).Value = lData
                lCommand.Parameters.AddWithValue("@PrimKey", New Guid(File.PrimKey))
                If lCommand.ExecuteNonQuery() = 0 Then Throw New ArgumentException("No file record with PrimKey " & File.PrimKey & " in " & File.ViewName)
            End Using
        Finally
            IO.File.Delete(File.TempPath)
        End Try
    End Sub

    Public Function GetFile(ByVal ViewName As String, ByVal PrimKey As String, ByVal ConnectionString As String) As FileStoreFileData
        Using lConnection = afRemoteSqlAccessLayer.OpenConnection(ConnectionString), lCommand = lConnection.CreateCommand()
            lCommand.CommandText = "SELECT [FileName], DATALENGTH([FileData]) FROM " & afRemoteSqlAccessLayer.QuoteName(ViewName) & " WHERE [PrimKey] = @PrimKey"
            lCommand.Parameters.AddWithValue("@PrimKey", New Guid(PrimKey))
            Using lReader = lCommand.ExecuteReader()
                If Not lReader.Read() Then Throw New ArgumentException("No file record with PrimKey " & PrimKey & " in " & ViewName)
                Return New FileStoreFileData With {.FileName = lReader(0).ToString(), .ViewName = ViewName, .PrimKey = PrimKey,
                    .ConnectionString = ConnectionString, .FileSize = If(IsDBNull(lReader(1)), 0L, Convert.ToInt64(lReader(1)))}
            End Using
        End Using
    End Function

    ''' <summary>Up to MaxBufferSize bytes from Offset; fewer only at the end of the file.</summary>
    Public Function GetFileData(ByVal File As FileStoreFileData, ByVal Offset As Long, ByVal MaxBufferSize As Integer) As Byte()
        Using lConnection = afRemoteSqlAccessLayer.OpenConnection(File.ConnectionString), lCommand = lConnection.CreateCommand()
            lCommand.CommandText = "SELECT SUBSTRING([FileData], @Offset, @Length) FROM " & afRemoteSqlAccessLayer.QuoteName(File.ViewName) & " WHERE [PrimKey] = @PrimKey"
            lCommand.Parameters.AddWithValue("@Offset", Offset + 1)
            lCommand.Parameters.AddWithValue("@Length", MaxBufferSize)
            lCommand.Parameters.AddWithValue("@PrimKey", New Guid(File.PrimKey))
            Dim lData = lCommand.ExecuteScalar()
            Return If(TypeOf lData Is Byte(), DirectCast(lData, Byte()), New Byte() {})
        End Using
    End Function

End Class
