' Shows a progress window for moving files between the local disk and the file store behind a
' view, with the transfer itself running on a background thread. A constructor picks the mode and
' seeds the file list. ShowDialog then shows the form, fills in missing file names from the view
' in download mode, and hands the store layer, file list, path, view name and the dialog itself to
' TransfereThread. The Friend Thread_ handlers update the labels and progress bar and record
' errors. The cCloser timer polls the thread and closes the form once it has stopped.
Imports DevExpress.XtraEditors
Imports System.Threading
Imports Braletix.Win.Localization
Imports Braletix.Common.Data

Public Class afFileTransferDialog

	Private WithEvents gFileStoreLayer As Braletix.Common.Data.afFileStoreLayer = New afFileStoreLayer()
	Private gViewName As String
	Private gMode As FileMode
	Private gSelectedDownloadPath As String
	Private gOpenAfterDownload As Boolean
	Private gCanceled As Boolean
	''' <summary>
	''' Typed Object but read and written through the Boolean ResetFocus property, and cleared after
	''' the first progress report that acts on it.
	''' </summary>
	Private gReSetFocus As Object = True
	''' <summary>
	''' Time of the last size and rate label refresh; MinValue makes the first progress report
	''' refresh it.
	''' </summary>
	Private gFormUpdatedTime As Date = Date.MinValue
	Private gFiles As New FileTransferFiles
	Private WithEvents gThread As Thread = Nothing
	''' <summary>
	''' Set as soon as the thread has been started, so the timer only tests IsAlive after launch.
	''' </summary>
	Private gIsFinished As Boolean = False
	''' <summary>
	''' Set by Thread_ErrorThrown; the timer uses it to choose between CancelAppears with upload
	''' cleanup and AllFilesCompleted.
	''' </summary>
	Private gIsError As Boolean = False
	Private gDeleteUploadedFiles As Boolean = True
	Private gShowMessages As Boolean = True

	Public Property ShowMessages() As Boolean
		Get
			Return gShowMessages
		End Get
		Set(ByVal value As Boolean)
			gShowMessages = value
		End Set
	End Property

	<Obsolete("Use 'Canceled' instead.")> _
	Public ReadOnly Property Cancelled() As Boolean
		Get
			Return gCanceled
		End Get
	End Property

	Public Property DeleteUploadedFiles() As Boolean
		Get
			Return gDeleteUploadedFiles
		End Get
		Set(ByVal value As Boolean)
			gDeleteUploadedFiles = value
		End Set
	End Property

	Public ReadOnly Property Canceled() As Boolean
		Get
			Return gCanceled
		End Get
	End Property


	Public ReadOnly Property Files() As FileTransferFiles
		Get
			Return gFiles
		End Get
	End Property

	Public Property OpenAfterDownload() As Boolean
		Get
			Return gOpenAfterDownload
		End Get
		Set(ByVal value As Boolean)
			gOpenAfterDownload = value
		End Set
	End Property

	<System.ComponentModel.Description("Forces to set focus back FileTransferDialog on the next tick of file upload/download information and is set back to false")> _
	Public Property ResetFocus() As Boolean
		Get
			Return gReSetFocus
		End Get
		Set(ByVal value As Boolean)
			gReSetFocus = value
		End Set
	End Property

#Region " Events "

	Public Event FileCompleted(ByVal Path As String)
	Public Event AllFilesCompleted()
	Public Event CancelAppears(ByVal pFiles As FileTransferFiles)
	Friend Event FileCompletedInt As EventHandler(Of FileCompletedEventArgs)

#End Region

#Region " Show "

	'For Downloading one file
	Public Sub New(ByVal pDownloadPath As String, ByVal pFileName As String, ByVal pViewName As String, ByVal pPrimKey As String)
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
		gFiles.Add(New FileTransferFile With {.PrimKey = pPrimKey, .FileName = pFileName})
		gViewName = pViewName
		gMode = FileMode.Download
		gSelectedDownloadPath = pDownloadPath

		' Visible is set here and in the other constructors so that ShowDialog calls MyBase.Show,
		' which shows the form without blocking the caller.
		Visible = True
	End Sub

	'For Downloading ONE file when specific file has to be downloaded (i.e.fileName should be changed before the File is copied)
	Public Sub New(ByVal pFileInfo As FileTransferFile, ByVal pDownloadPath As String, ByVal pViewName As String)
		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
		gFiles.Add(pFileInfo)
		gViewName = pViewName
		gMode = FileMode.Download
		gSelectedDownloadPath = pDownloadPath

		Visible = True
	End Sub

	'For downloading selected files
	Public Sub New(ByVal pDownloadPath As String, ByVal pMode As FileMode, ByVal pViewName As String)
		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
		gMode = pMode
		gViewName = pViewName
		' The file list starts empty, so callers fill Files before ShowDialog; in download mode an
		' empty list makes GetFileNames throw.
		gSelectedDownloadPath = pDownloadPath

		Visible = True
	End Sub

	'For uploading
	Public Sub New(ByVal pFilePath As String, ByVal pViewName As String, ByVal pPrimKey As String)
		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
		gFiles.Add(New FileTransferFile With {.PrimKey = pPrimKey, .FileName = pFilePath})
		gViewName = pViewName
		gMode = FileMode.Upload

		Visible = True
	End Sub

	'for uploading
	Public Sub New(ByVal Mode As FileMode, ByVal ViewName As String)
		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
		gMode = Mode
		gViewName = ViewName

		Visible = True
	End Sub

	Private Sub GetFileNames()
		Dim PrimKeys As New System.Text.StringBuilder
		Dim vRecordSource As New afRecordSource(gViewName)
		vRecordSource.SelectColumns.Add("FileName")

		' An empty list would otherwise produce the invalid clause "PrimKey IN ()", after the
		' trailing-comma removal below fails.
		If gFiles.Count = 0 Then
			Throw New Exception(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afFileTransferDialog_NoFilesSelected))
		End If

		For Each vFileInfo As FileTransferFile In gFiles
			' Single quotes are doubled so each key stays one SQL literal; for example, O'B
			' becomes 'O''B',.
			PrimKeys.Append("'" & Replace(vFileInfo.PrimKey, "'", "''") & "',")
		Next

		' Drops the trailing comma, so keys a and O'B give PrimKey IN ('a','O''B').
		vRecordSource.WhereClause = "PrimKey IN (" & PrimKeys.ToString.Remove(PrimKeys.ToString.Length - 1, 1) & ")"

		Dim vDt As DataTable = afAccessLayer.GetData(vRecordSource)
		For Each vDr As DataRow In vDt.Rows
			' Rows are matched back to files by PrimKey, and only empty names are filled, so a
			' name given by the caller is kept.
			If String.IsNullOrEmpty(gFiles.Item(vDr("PrimKey").ToString).FileName) Then
				gFiles.Item(vDr("PrimKey").ToString).FileName = vDr("FileName").ToString
			End If
		Next
	End Sub

    <Obsolete("This method is obsolete. Please use ShowDialog instead.", True)> _
    Public Function Show() As Object
        Me.ShowDialog()
        Return Nothing
    End Function


	Public Shadows Sub ShowDialog()
		If Visible Then MyBase.Show()

		' Runs outside the Try, so a failure while resolving names reaches the caller instead of
		' CR3.HandleException.
		If gMode = FileMode.Download Then GetFileNames()

		Try
			BringToFront()

			Dim vTReading As New TransfereThread(gFileStoreLayer, gMode, gFiles, gSelectedDownloadPath, gViewName, Me)
			gThread = New Threading.Thread(AddressOf vTReading.ThreadJob)
			gThread.IsBackground = True
			gThread.Start()
			gIsFinished = True
		Catch ex As Exception
			CR3.HandleException(ex)
		End Try
	End Sub

#End Region

#Region " Delegates from thread object "

	Friend Sub Thread_ErrorThrown(ByVal sender As Object, ByVal e As System.Exception)
		gIsError = True
		If e IsNot Nothing Then
			Dim vx As Exception = e
			' Walks to the innermost exception so that the message shown is the root cause.
			While vx.InnerException IsNot Nothing
				vx = vx.InnerException
			End While
			' Messages containing "aborted" are suppressed, as are all messages when ShowMessages
			' is False.
			If vx.Message.Contains("aborted") = False And gShowMessages = True Then XtraMessageBox.Show(vx.Message)
		End If
	End Sub

	Friend Sub Thread_ReportProgress(ByVal sender As Object, ByVal e As Object, ByVal pCurrentFileNo As Integer, ByVal pCurrentFileName As String)
		If TypeOf e Is FileTransferProgress Then
			' The first report after ResetFocus is set clears TopMost, then the flag resets
			' itself.
			If gReSetFocus Then
				TopMost = False
				gReSetFocus = False
			End If
			cStatus.Text = String.Format("{0} {1}", VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afFileTransferDialog_FileNamePrefix), pCurrentFileName)
			If gMode = FileMode.Download Then
				cFileNoLbl.Text = String.Format(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afFileTransferDialog_DownloadingFileOf), CStr(pCurrentFileNo), CStr(gFiles.Count))
				Text = String.Format("{0} {1}", VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afFileTransferDialog_Downloading), pCurrentFileName)
			Else
				cFileNoLbl.Text = String.Format(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afFileTransferDialog_UploadingFileOf), CStr(pCurrentFileNo), CStr(gFiles.Count))
				Text = String.Format("{0} {1}", VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afFileTransferDialog_Uploading), pCurrentFileName)
			End If
			' Closes the dialog once an abort has been requested on the transfer thread.
			If gThread.ThreadState = System.Threading.ThreadState.AbortRequested Then
				Close()
			End If
			Dim vProgress As FileTransferProgress = DirectCast(e, FileTransferProgress)
			cProgress.EditValue = vProgress.Progress
			' Compares only the seconds field, so the text refreshes about once a second; for
			' example, 10:00:05.9 to 10:00:06.1 refreshes it.
			If Date.Now.Second <> gFormUpdatedTime.Second Then
				gFormUpdatedTime = Date.Now
				cSize.Text = vProgress.ProgressText & "   (" & vProgress.TransferRate & "/s)"
			End If
		End If
	End Sub


	Friend Sub Thread_FileCompleted(ByVal pPath As String)
		' Opens the file with its associated program only when the transfer was not canceled and a
		' path was given.
		If OpenAfterDownload = True And gCanceled = False AndAlso Not String.IsNullOrEmpty(pPath) Then
			If Not IO.File.Exists(pPath) Then
				XtraMessageBox.Show(String.Format("{0} {1}", VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afFileTransferDialog_FileNotFound), pPath))
			Else
				System.Diagnostics.Process.Start(pPath)
			End If
		End If

		' GetItemByPath may return Nothing, and in that case FileCompletedInt carries a null
		' FileInfo.
		Dim vFileInfo As FileTransferFile = gFiles.GetItemByPath(pPath)

		If vFileInfo IsNot Nothing Then
			vFileInfo.Path = pPath
		End If

		RaiseEvent FileCompletedInt(Me, New FileCompletedEventArgs With {.FileInfo = vFileInfo})
		RaiseEvent FileCompleted(pPath)
	End Sub

#End Region

	Private Sub afFileTransferDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		cCancel.Text = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Cancel)
	End Sub

	Private Sub afFileTransferDialog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		' Canceled is set only while the thread is missing or still running; a close made by the
		' timer after completion leaves it False.
		If gThread Is Nothing OrElse gThread.IsAlive Then gCanceled = True
		If gThread IsNot Nothing Then gThread.Abort()
	End Sub

	Private Sub cCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cCancel.Click
		gCanceled = True
		If gThread IsNot Nothing Then gThread.Abort()
	End Sub

	Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cCloser.Tick
		Try
			' Both a started thread and a dead thread are needed, so the checks run only once the
			' transfer has ended.
			If gIsFinished AndAlso gThread.IsAlive = False Then
				cCloser.Enabled = False
				If gIsError = True Then
					' After an upload error, the records for every file in the list are deleted
					' from the view, not only those that failed.
					If gMode = FileMode.Upload And gDeleteUploadedFiles = True Then Delete_Not_Uploaded_Records()
					RaiseEvent CancelAppears(gFiles)
				Else
					RaiseEvent AllFilesCompleted()
				End If
				' DialogResult is OK on both the error path and the success path; callers tell
				' them apart through the events or Canceled.
				Me.DialogResult = DialogResult.OK
				Close()
			End If
		Catch vEx As Exception
			CR3.HandleException(vEx)
			' If the timer is still enabled, the failure came before completion was handled, so it
			' retries on the next tick instead of closing.
			If Not cCloser.Enabled Then Close()
		End Try
	End Sub

	Private Sub Delete_Not_Uploaded_Records()
		Try
			For Each vFileInfo As FileTransferFile In gFiles
				' The loop sits inside the Try, so the first failed delete stops any further
				' deletes.
				afAccessLayer.DelData(gViewName, vFileInfo.PrimKey)
			Next
		Catch ex As Exception
			XtraMessageBox.Show("Unable to delete already uploaded files." & Environment.NewLine & ex.Message.ToString, "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
			CR3.HandleException(ex, True, False)
		End Try
	End Sub
End Class

Friend Class FileTransferProgress
	''' <summary>
	''' Assigned directly to the progress bar value; ProgressText and TransferRate are combined into
	''' the size label.
	''' </summary>
	Public Progress As Integer
	Public ProgressText As String
	Public TransferRate As String
End Class

Public Class FileTransferFile
	Public PrimKey As String
	Public FileName As String
	Public Prosessed As Boolean
	Public Stream As System.IO.Stream
	Public ErrorMessage As String = ""
	Public Processing As Boolean = False
	Friend Property Watched() As Boolean
	Public Property Path() As String
End Class

Friend Class FileCompletedEventArgs
	Inherits System.EventArgs
	''' <summary>
	''' Carries the completed file, or Nothing when no entry in the list matched the path.
	''' </summary>
	Public Property FileInfo() As FileTransferFile
End Class
