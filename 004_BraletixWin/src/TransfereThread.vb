' Runs one batch transfer on a worker thread. ThreadJob walks the shared file list and either
' downloads each entry by key into the chosen folder or uploads it from a stream or a disk path.
' The store layer's progress and completion events are passed to the dialog through delegates
' bound in the constructor. The file counter and current name are set before each transfer so that
' progress reports carry them. Any exception ends the batch, tags the entry being processed with
' its message and is forwarded to the dialog.
Imports System.Threading
Imports Braletix.Common.Data

Public Class TransfereThread

    Public Sub ThreadJob()
        ' The events are wired before any transfer starts, so progress and completion raised
        ' during GetFile or InsertFile reach the dialog.
        AddHandler gFileStoreLayer.ProgressUpdated, AddressOf Me.vLocalCall_ProgressUpdated
        AddHandler gFileStoreLayer.FileCompleted, AddressOf Me.vLocalCall_FileCompleted
        Try
            If gMode = FileMode.Download Then
                For Each lFile As FileTransferFile In gFiles
                    ' The counter is 1-based while a file transfers: the third file reports 3. It
                    ' is never reset, so a second run continues from where the first stopped.
                    gCurrentFileNo += 1
                    gCurrentFileName = System.IO.Path.GetFileName(lFile.FileName)
                    ' An existing target file is deleted first. If the delete fails, the exception
                    ' is handled and Return leaves ThreadJob, so later files are not tried.
                    If System.IO.File.Exists(System.IO.Path.Combine(gSelectedDownloadPath, lFile.FileName)) Then
                        Try
                            System.IO.File.Delete(System.IO.Path.Combine(gSelectedDownloadPath, lFile.FileName))
                        Catch ex As Exception
                            CR3.HandleException(ex)
                            Return
                        End Try
                    End If
                    ' This is checked for each file, so a pending abort skips the remaining
                    ' transfers while the loop and counter still advance.
                    If Thread.CurrentThread.ThreadState <> Threading.ThreadState.AbortRequested Then
                        gFileStoreLayer.GetFile(System.IO.Path.Combine(gSelectedDownloadPath, lFile.FileName), gViewName, lFile.PrimKey)
                    End If
                Next
            Else
                For Each lFile As FileTransferFile In gFiles
                    gCurrentFileNo += 1
                    gCurrentFileName = System.IO.Path.GetFileName(lFile.FileName)
                    ' Processing marks the entry that the outer Catch will attach an error to. It
                    ' is cleared only after a successful insert.
                    lFile.Processing = True
                    If Thread.CurrentThread.ThreadState <> Threading.ThreadState.AbortRequested Then
                        ' An entry with a stream is uploaded from memory, using FileName as the
                        ' stored name. Otherwise FileName is a path on disk.
                        If Not (lFile.Stream Is Nothing) Then
                            gFileStoreLayer.InsertFile(lFile.Stream, lFile.FileName, gViewName, lFile.PrimKey)
                        Else
                            Dim lCopyFolder As String = Nothing
                            Try
                                ' Opening the file and reading one line only tests whether it can
                                ' be opened. The line itself is discarded.
                                Using lSR As New IO.StreamReader(lFile.FileName)
                                    Dim t As String = lSR.ReadLine
                                End Using
                            Catch ex As Exception
                                vLocalCall_ProgressUpdated(0, "File is in used. Making a copy for upload.", "", False)
                                ' Builds a unique folder under the temp path, e.g. <temp>\<guid>\,
                                ' so the copy keeps its original name: <temp>\<guid>\report.xlsx.
                                Dim lNewTempPath As String = System.IO.Path.GetTempPath & Guid.NewGuid.ToString & System.IO.Path.DirectorySeparatorChar
                                Dim lOriginalFI As New System.IO.FileInfo(lFile.FileName)
                                IO.Directory.CreateDirectory(lNewTempPath)
                                lCopyFolder = lNewTempPath
                                System.IO.File.Copy(lFile.FileName, lNewTempPath & lOriginalFI.Name, True)
                                ' FileName now points at the copy, so the insert below reads the
                                ' copy and not the locked original.
                                lFile.FileName = lNewTempPath & lOriginalFI.Name

                            End Try
                            Try
                                gFileStoreLayer.InsertFile(lFile.FileName, gViewName, lFile.PrimKey)
                            Finally
                                ' The temp folder is removed whether or not the insert throws.
                                ' Cleanup errors are swallowed so they don't replace the insert's
                                ' exception.
                                If lCopyFolder IsNot Nothing Then
                                    Try
                                        IO.Directory.Delete(lCopyFolder, True)
                                    Catch
                                    End Try
                                End If
                            End Try
                        End If
                        lFile.Processing = False
                        lFile.Prosessed = True
                    End If
                Next

            End If
        Catch ex As Exception
            ' Only entries still flagged Processing get the message. Download mode never sets the
            ' flag, so there only the dialog is told.
            For Each lFile As FileTransferFile In gFiles
                If lFile.Processing = True Then
                    lFile.ErrorMessage = ex.Message.ToString
                End If
            Next
            vLocalCall_ErrorThrown(Me, ex)
            Thread.Sleep(100)
        End Try
    End Sub

    Private mThread_ReportProgress As Thread_ReportProgress
    Private mThread_FileCompleted As Thread_FileCompleted
    Private mThread_ErrorThrown As Thread_ErrorThrown

    ''' <summary>
    ''' Called on the worker thread. It packs the values into a FileTransferProgress and invokes the
    ''' dialog synchronously. If no invoke is required, nothing is reported. Locking on the form
    ''' keeps the three callbacks from interleaving.
    ''' </summary>
    Private Sub vLocalCall_ProgressUpdated(ByVal Progress As Integer, ByVal ProgressText As String, ByVal TransferRate As String, ByRef pCancel As Boolean)
        SyncLock gForm

            If (gForm.InvokeRequired) Then
                ' The order must match Thread_ReportProgress: the raw percent as sender, then the
                ' progress object, the file number and the name.
                Dim args() As Object = {Progress, New FileTransferProgress With {.Progress = Progress, .ProgressText = ProgressText, .TransferRate = TransferRate}, gCurrentFileNo, gCurrentFileName}
                gForm.Invoke(mThread_ReportProgress, args)
            End If
        End SyncLock
    End Sub
    Private Sub vLocalCall_FileCompleted(ByVal pPath As String)
        SyncLock gForm

            If (gForm.InvokeRequired) Then
                Dim args() As Object = {pPath}
                gForm.Invoke(mThread_FileCompleted, args)
            End If
        End SyncLock
    End Sub
    Private Sub vLocalCall_ErrorThrown(ByVal sender As Object, ByVal e As Exception)
        SyncLock gForm

            If (gForm.InvokeRequired) Then
                Dim args() As Object = {sender, e}
                gForm.Invoke(mThread_ErrorThrown, args)
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' These are set once by the constructor and then read and updated by ThreadJob. gCurrentFileNo
    ''' and gCurrentFileName are also read by the progress callback.
    ''' </summary>
    Private WithEvents gFileStoreLayer As afFileStoreLayer
    Private gMode As FileMode
    Private gFiles As FileTransferFiles
    Private gSelectedDownloadPath As String
    Private gCurrentFileNo As Integer
    Private gCurrentFileName As String
    Private gViewName As String
    Private gForm As afFileTransferDialog

    ''' <summary>
    ''' A job for Form: moves Files in Mode through FileStoreLayer (downloads into
    ''' SelectedDownloadPath) and reports progress, completed files and errors to the form.
    ''' </summary>
    Public Sub New(ByVal pFileStoreLayer As afFileStoreLayer, ByVal pMode As FileMode, ByVal pFiles As FileTransferFiles, ByVal pSelectedDownloadPath As String, ByVal pViewName As String, ByVal pForm As afFileTransferDialog)
        gFileStoreLayer = pFileStoreLayer
        gMode = pMode
        gFiles = pFiles
        gSelectedDownloadPath = pSelectedDownloadPath
        gViewName = pViewName
        gForm = pForm
        mThread_ReportProgress = AddressOf pForm.Thread_ReportProgress
        mThread_FileCompleted = AddressOf pForm.Thread_FileCompleted
        mThread_ErrorThrown = AddressOf pForm.Thread_ErrorThrown
    End Sub

    ''' <summary>
    ''' Invoke passes the args arrays to these delegates by position, so each signature must match
    ''' the dialog method bound to it in the constructor.
    ''' </summary>
    Private Delegate Sub Thread_ReportProgress(ByVal sender As Object, ByVal e As Object, ByVal pCurrentFileNo As Integer, ByVal pCurrentFileName As String)
    Private Delegate Sub Thread_FileCompleted(ByVal pPath As String)
    Private Delegate Sub Thread_ErrorThrown(ByVal sender As Object, ByVal e As Exception)
End Class
