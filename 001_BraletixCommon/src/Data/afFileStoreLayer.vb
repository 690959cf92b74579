Imports System.IO
Imports Braletix.Common.Data.Utils

Namespace Data
<Serializable()> Public Class afFileStoreLayer

#Region "Private Methods"

	''' <summary>
	''' Creates a directory and any missing ancestors by recursing on the parent first. The deepest
	''' call creates the topmost missing folder, and each return creates the next level down. A path
	''' that already exists returns at once.
	''' </summary>
	Private Sub EnsurePath(ByVal pPath As String)
		If Directory.Exists(pPath) Then Exit Sub

		Dim dir As String = Path.GetDirectoryName(pPath)
		If Not Directory.Exists(dir) Then EnsurePath(dir)

		If Not Directory.Exists(pPath) Then Directory.CreateDirectory(pPath)
	End Sub

#End Region


#Region "Shared Methods"

	''' <summary>
	''' Picks the unit with strict thresholds. 1048576 bytes gives "1024.0 KB", while 1048577 gives
	''' "1.0 MB". 1536 gives "1.5 KB". Anything of 1024 or less prints as whole bytes, such as "1024
	''' B".
	''' </summary>
	Public Shared Function GetFormattedSize(ByVal pSize As Long) As String
		If pSize > (1024 * 1024) Then
			Return (pSize / 1024.0F / 1024.0F).ToString("0.0") & " MB"
		ElseIf pSize > 1024 Then
			Return (pSize / 1024.0F).ToString("0.0") & " KB"
		Else
			Return pSize.ToString("0") & " B"
		End If
	End Function

#End Region


#Region "Remoting Inizialization"
	''' <summary>
	''' Shared by all instances in the process, so once InitializeRemoting completes, later
	''' instances skip channel and client-type registration.
	''' </summary>
	Shared gIsRemotingInitialized As Boolean

	''' <summary>
	''' Remoting is set up here only outside a web request. When HttpContext.Current is set, the
	''' constructor skips setup, and InitializeRemoting stays public so it can still be called
	''' explicitly.
	''' </summary>
	Sub New()
		If System.Web.HttpContext.Current Is Nothing Then
			InitializeRemoting()
		End If

	End Sub

	''' <summary>
	''' Registers an HTTP remoting channel with binary formatters. It then maps afFileRemotingLoader
	''' to the service host plus "afFileRemotingLoader.rem", so later New afFileRemotingLoader calls
	''' return proxies to that URL rather than local objects.
	''' </summary>
	Public Sub InitializeRemoting()
		If gIsRemotingInitialized Then Exit Sub

		' If the type is already registered as a well-known client type, all registration is
		' skipped, but the flag below is still set.
		If System.Runtime.Remoting.RemotingConfiguration.IsWellKnownClientType(GetType(RemotingLoader.afFileRemotingLoader)) Is Nothing Then

			Dim channelProperties As New Hashtable
			channelProperties("name") = "VelrevanRemoteFileAssemblyLoaderChannel"
			channelProperties("clientConnectionLimit") = 25
			channelProperties("useDefaultCredentials") = True

			' Looks up the channel by the same name placed in channelProperties. An existing
			' channel with that name is reused, because RegisterChannel rejects a duplicate
			' channel name.
			If System.Runtime.Remoting.Channels.ChannelServices.GetChannel("VelrevanRemoteFileAssemblyLoaderChannel") Is Nothing Then
				Dim serverProvider As New System.Runtime.Remoting.Channels.BinaryServerFormatterSinkProvider()
				Dim clientProvider As New System.Runtime.Remoting.Channels.BinaryClientFormatterSinkProvider()
				' Places the response-closing sink after the binary client formatter in the client
				' sink chain.
				clientProvider.Next = New Global.Braletix.Common.Remoting.afResponseClosingSinkProvider()

				Dim channel As New System.Runtime.Remoting.Channels.Http.HttpChannel(channelProperties, clientProvider, serverProvider)
				' Not secured: Mono's HTTP channel cannot be (setting IsSecured throws).
				System.Runtime.Remoting.Channels.ChannelServices.RegisterChannel(channel, False)
			End If
			System.Runtime.Remoting.RemotingConfiguration.RegisterWellKnownClientType(GetType(RemotingLoader.afFileRemotingLoader), Common.UserSession.Service.RemotingHost & "afFileRemotingLoader.rem")
		End If

		gIsRemotingInitialized = True
	End Sub

#End Region


#Region "Private Properties"

	''' <summary>
	''' Chunk size for every upload read, every download request and the progress rate estimates:
	''' 262144 bytes.
	''' </summary>
	Private gBufferSize As Integer = 1024 * 256 '256kb

	Private ReadOnly Property BufferSize() As Integer
		Get
			Return gBufferSize
		End Get
	End Property

#End Region


#Region "Public Events"

	Public Event FileCompleted As FileCompletedEventHandler
	Public Event ProgressUpdated As ProgressUpdatedEventHandler

#End Region


#Region "InsertFile"

	''' <summary>
	''' Uses the session's connection string.
	''' </summary>
	Public Sub InsertFile(ByVal FilePath As String, ByVal Viewname As String, ByVal PrimKey As String)
		InsertFile(FilePath, Viewname, PrimKey, UserSession.ConnectionString)
	End Sub

	''' <summary>
	''' The server first creates the record through InsertFile, and the returned FileStoreFileData
	''' identifies it for each InsertFileData chunk. Reading continues until Read returns 0, and
	''' that final zero-length call is the only one sent with True as the last flag. Example: a
	''' 600000-byte file sends 262144, 262144 and 75712 bytes, then 0 bytes with True.
	''' </summary>
	Public Sub InsertFile(ByVal FilePath As String, ByVal Viewname As String, ByVal PrimKey As String, ByVal ConnectionString As String)
		Dim buffer() As Byte
		Dim fs As FileStream
		Dim i As Integer = -1
		Dim fileName As String
		Dim intTicks As Integer
		Dim DummyBool As Boolean
		Dim fsd As FileStoreFileData
		Dim fileSize As Long
		Dim totalBytes As Integer
		Dim fse As RemotingLoader.afFileRemotingLoader

		If Not File.Exists(FilePath) Then
			Throw New Exception(String.Format(Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afFileStoreLayer_FileNotFound), FilePath))
		End If

		fs = File.OpenRead(FilePath)
		ReDim buffer(BufferSize - 1)

		fileName = Path.GetFileName(FilePath)

		fileSize = New FileInfo(FilePath).Length
		totalBytes = 0

		fse = New RemotingLoader.afFileRemotingLoader
		fsd = fse.InsertFile(fileName, Viewname, PrimKey, ConnectionString)
		' Exceptions thrown by progress handlers are swallowed here, so a handler cannot stop the
		' transfer. In this overload the Cancel argument is never read afterwards, so setting it
		' has no effect.
		Try : RaiseEvent ProgressUpdated(0, String.Format(Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afFileStoreLayer_Sizeof), GetFormattedSize(0), GetFormattedSize(fileSize)), GetFormattedSize(BufferSize / ((Environment.TickCount - intTicks) / 1000)), DummyBool) : Catch : End Try
		Do
			i = fs.Read(buffer, 0, BufferSize)

			intTicks = Environment.TickCount
			fse.InsertFileData(fsd, buffer, i, (i = 0))

			totalBytes += i
			Try : RaiseEvent ProgressUpdated(totalBytes / fileSize * 100, String.Format(Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afFileStoreLayer_Sizeof), GetFormattedSize(totalBytes), GetFormattedSize(fileSize)), GetFormattedSize(BufferSize / ((Environment.TickCount - intTicks) / 1000)), DummyBool) : Catch : End Try

		Loop While (i > 0)
		' A file smaller than one buffer gets one more 100% report after the loop.
		If fileSize < BufferSize Then
			Try : RaiseEvent ProgressUpdated(100, String.Format(Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afFileStoreLayer_Sizeof), GetFormattedSize(fileSize), GetFormattedSize(fileSize)), GetFormattedSize(fileSize / 1024 / ((Environment.TickCount - intTicks) / 1000)), DummyBool) : Catch : End Try
		End If
		fs.Close()

		' Raised with the local path after the file handle has been closed.
		RaiseEvent FileCompleted(FilePath)
	End Sub

	''' <summary>
	''' Uses the session's connection string.
	''' </summary>
	Public Sub InsertFile(ByVal FileStream As Stream, ByVal FileName As String, ByVal ViewName As String, ByVal PrimKey As String)
		InsertFile(FileStream, FileName, ViewName, PrimKey, UserSession.ConnectionString)
	End Sub

	''' <summary>
	''' Reads from the stream's current position to its end. Length is read up front, so the stream
	''' must support it. A handler that sets Cancel to True ends the upload after the current chunk,
	''' without sending the True end flag and without FileCompleted. The stream is left open for the
	''' caller.
	''' </summary>
	Public Sub InsertFile(ByVal FileStream As Stream, ByVal FileName As String, ByVal ViewName As String, ByVal PrimKey As String, ByVal ConnectionString As String)
		Dim buffer(BufferSize - 1) As Byte
		Dim i As Integer = -1
		Dim intTicks As Integer
		Dim fsd As FileStoreFileData
		Dim fileSize As Long
		Dim totalBytes As Integer
		Dim cancel As Boolean
		Dim fse As RemotingLoader.afFileRemotingLoader

		fileSize = FileStream.Length
		totalBytes = 0
		cancel = False

		fse = New RemotingLoader.afFileRemotingLoader
		fsd = fse.InsertFile(FileName, ViewName, PrimKey, ConnectionString)
		Try
			RaiseEvent ProgressUpdated(0, String.Format(Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afFileStoreLayer_Sizeof), GetFormattedSize(0), GetFormattedSize(fileSize)), GetFormattedSize(BufferSize / ((Environment.TickCount - intTicks) / 1000)), cancel)
			If cancel Then Exit Sub
		Catch
		End Try
		Do
			i = FileStream.Read(buffer, 0, BufferSize)

			intTicks = Environment.TickCount
			' The last flag is True only for the zero-length call made after the data runs out.
			fse.InsertFileData(fsd, buffer, i, (i = 0))

			totalBytes += i
			Try
				RaiseEvent ProgressUpdated(totalBytes / fileSize * 100, String.Format(Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afFileStoreLayer_Sizeof), GetFormattedSize(totalBytes), GetFormattedSize(fileSize)), GetFormattedSize(BufferSize / ((Environment.TickCount - intTicks) / 1000)), cancel)
				If cancel Then Exit Sub
			Catch
			End Try
		Loop While (i > 0)
		If fileSize < BufferSize Then
			Try
				RaiseEvent ProgressUpdated(100, String.Format(Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afFileStoreLayer_Sizeof), GetFormattedSize(fileSize), GetFormattedSize(fileSize)), GetFormattedSize(fileSize / 1024 / ((Environment.TickCount - intTicks) / 1000)), cancel)
				If cancel Then Exit Sub
			Catch
			End Try
		End If

		RaiseEvent FileCompleted(FileName)
	End Sub

#End Region


#Region "GetFile"

	''' <summary>
	''' Creates any missing folders, then creates or truncates the file. It runs the stream overload
	''' with FileCompleted suppressed so this method can raise it itself with the path. On any
	''' error, the file is closed and deleted before the exception is rethrown.
	''' </summary>
	Public Sub GetFile(ByVal Filepath As String, ByVal Viewname As String, ByVal PrimKey As String)
		Dim fs As FileStream
		Dim cancelled As Boolean
		' Added after the caller's handlers, so it sees the Cancel they set.
		Dim cancelWatch As ProgressUpdatedEventHandler = Sub(pProgress As Integer, pText As String, pRate As String, ByRef pCancel As Boolean) cancelled = pCancel

		EnsurePath(Path.GetDirectoryName(Path.GetFullPath(Filepath)))

		fs = File.Create(Filepath)
		AddHandler ProgressUpdated, cancelWatch
		Try
			GetFile(fs, Viewname, PrimKey, UserSession.ConnectionString, True)
			fs.Close()
		Catch ex As Exception
			fs.Dispose()
			File.Delete(Filepath)
			Throw ex
		Finally
			RemoveHandler ProgressUpdated, cancelWatch
		End Try

		' A cancelled download keeps no partial file and does not complete.
		If cancelled Then
			File.Delete(Filepath)
		Else
			RaiseEvent FileCompleted(Filepath)
		End If
	End Sub

	Public Sub GetFile(ByVal Stream As Stream, ByVal Viewname As String, ByVal PrimKey As String)
		GetFile(Stream, Viewname, PrimKey, UserSession.ConnectionString, False)
	End Sub

	Public Sub GetFile(ByVal Stream As Stream, ByVal Viewname As String, ByVal PrimKey As String, ByVal ConnectionString As String)
		GetFile(Stream, Viewname, PrimKey, ConnectionString, False)
	End Sub

	''' <summary>
	''' Requests BufferSize bytes at the running offset and writes each chunk to the stream. The
	''' loop ends once a chunk comes back shorter than BufferSize. Example: 600000 bytes are fetched
	''' at offsets 0, 262144 and 524288, and the last chunk of 75712 bytes ends the loop. A file of
	''' exactly 524288 bytes needs one extra request that returns 0 bytes.
	''' </summary>
	Public Sub GetFile(ByVal Stream As Stream, ByVal Viewname As String, ByVal PrimKey As String, ByVal ConnectionString As String, ByVal SupressFileCompletedEvent As Boolean)
		Dim data() As Byte

		' Both Nothing and an empty string compare equal to String.Empty in Visual Basic, so
		' either one falls back to the session's connection.
		If ConnectionString = String.Empty Then
			ConnectionString = UserSession.ConnectionString
		End If

		Dim i As Integer = -1
		Dim offset As Long = 0
		Dim dw As Integer = 0
		Dim intTicks As Integer
		Dim Cancel As Boolean = False
		Dim fsd As FileStoreFileData
		Dim totalBytes As Long

		Dim fse As New RemotingLoader.afFileRemotingLoader

		' The returned FileStoreFileData carries FileSize, which serves as the progress total and
		' selects the short-file report below.
		fsd = fse.GetFile(Viewname, PrimKey, ConnectionString)
		totalBytes = fsd.FileSize
		Try
			RaiseEvent ProgressUpdated(0, String.Format(Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afFileStoreLayer_Sizeof), GetFormattedSize(0), GetFormattedSize(totalBytes)), GetFormattedSize(BufferSize / ((Environment.TickCount - intTicks) / 1000)), Cancel)
			If Cancel Then Exit Sub
		Catch
		End Try

		Do
			intTicks = Environment.TickCount
			data = fse.GetFileData(fsd, offset, BufferSize)

			' The progress report comes before the chunk is written. Cancelling at this point
			' exits without writing the chunk just fetched.
			dw += BufferSize
			Try
				RaiseEvent ProgressUpdated(dw / totalBytes * 100, String.Format(Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afFileStoreLayer_Sizeof), GetFormattedSize(dw), GetFormattedSize(totalBytes)), GetFormattedSize(BufferSize / ((Environment.TickCount - intTicks) / 1000)), Cancel)
				If Cancel Then Exit Sub
			Catch
			End Try

			i = data.Length
			offset += i
			Stream.Write(data, 0, i)
		Loop While (i = BufferSize)

		If totalBytes < BufferSize Then
			Try
				RaiseEvent ProgressUpdated(100, String.Format(Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afFileStoreLayer_Sizeof), GetFormattedSize(totalBytes), GetFormattedSize(totalBytes)), GetFormattedSize(totalBytes / 1024 / ((Environment.TickCount - intTicks) / 1000)), Cancel)
				If Cancel Then Exit Sub
			Catch
			End Try
		End If

		' The path overload passes True here, so FileCompleted is raised once, with the path.
		' Stream callers receive Nothing as the path.
		If Not SupressFileCompletedEvent Then
			RaiseEvent FileCompleted(Nothing)
		End If
	End Sub

#End Region

	''' <summary>
	''' Receives the local path for path transfers, the given file name for stream uploads, and
	''' Nothing for stream downloads.
	''' </summary>
	Public Delegate Sub FileCompletedEventHandler(ByVal Path As String)
	''' <summary>
	''' Cancel is ByRef so a handler can set it. The stream-based InsertFile and GetFile check it
	''' after each report and stop if it is True.
	''' </summary>
	Public Delegate Sub ProgressUpdatedEventHandler(ByVal Progress As Integer, ByVal ProgressText As String, ByVal TransferRate As String, ByRef Cancel As Boolean)

End Class
End Namespace
