' Handles the attachment, recipient, HTML body and send steps of the mail message form. Files
' picked by the user are copied to a temp folder, and forwarded folder files are looked up by key.
' Both kinds go through AddFileToPanel, which keeps them in Attachments and shows each as a
' clickable label. InsertFiles later writes a row for each unsaved attachment of gMessageRef and
' uploads local files, either directly or through a transfer dialog. That dialog's completion
' leads to FinishSending, and its cancel leads to EnableSendButton. Recipients come from message
' rows, the address book or the text parsed by ValidateFields, and DoSendMessage checks sender and
' recipients before handing off to SaveMessageToDraft.
Imports Braletix.Common.Data
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports Braletix.Win.Forms
Imports Braletix.Win.HtmlEditor
Imports Braletix.Win.Localization
Imports onlyconnect
Imports System.IO
Imports Braletix.Common
Imports System.Drawing

Namespace Common.Mail
    Partial Public Class Message
        Inherits Braletix.Win.Forms.afForm

#Region " Fields "

#End Region

#Region " Form Controls "
#End Region

#Region " Functions and methods "

#Region " Attachments "

        ''' <summary>
        ''' Writes a row for each attachment not yet saved, then uploads local files and decides how
        ''' sending continues. A file store attachment only gets a row, whose FileRef is looked up
        ''' through GetFileRef. Any other attachment gets a row named "tmp" with its own FileRef.
        ''' When that FileRef is Nothing, the file itself is uploaded: directly through
        ''' afFileStoreLayer when pSendMailDescrete is True, otherwise queued in a transfer dialog.
        ''' Error_Found records any failed row so the message stays a draft instead of being
        ''' finished.
        ''' </summary>
        Private Sub InsertFiles(ByVal pSendMailDescrete As Boolean)
            ' Created only by the first unsaved non file store attachment outside discrete mode,
            ' so all queued uploads of one call share a single dialog. It stays Nothing when there
            ' is no such attachment.
            Dim FileDialogTransfer As afFileTransferDialog = Nothing
            Dim FStoreLayer As afFileStoreLayer
            Dim Error_Found As Boolean = False
            For Each uAttachment As Attachment In Attachments
                ' Attachments saved by an earlier pass, for example before a Retry from
                ' EnableSendButton, are skipped so their rows are not inserted twice.
                If uAttachment.FileSaved = False Then
                    Dim FilePath As String
                    ' A fresh GUID string becomes the row's PrimKey and is also the key passed
                    ' with the uploaded file, which ties the database row to the stored file.
                    FilePath = Guid.NewGuid.ToString

                    If uAttachment.FromFileStore = True Then
                        Try
                            Dim ePC As New afProcedureCall("sstp_Mail_InsertFileFromFileStore")
                            ePC.Parameters.Add("PrimKey", FilePath)
                            ePC.Parameters.Add("MessageRef", gMessageRef)
                            ePC.Parameters.Add("FileName", uAttachment.FileName)
                            ' For file store attachments FileRef holds the PrimKey of the source
                            ' row in ViewName, and GetFileRef turns it into that row's FileRef
                            ' column.
                            ePC.Parameters.Add("FileRef", GetFileRef(uAttachment.ViewName, uAttachment.FileRef))
                            afAccessLayer.ExecProcedure(ePC)
                            'File was sent successfully, now change the value in the attachment
                            uAttachment.FileSaved = True
                        Catch ex As Exception
                            CR3.HandleException(ex)
                            Error_Found = True
                        End Try
                    Else
                        '**************File transfer implement on the mail screen*************
                        If FileDialogTransfer Is Nothing And pSendMailDescrete = False Then
                            gAllFilesAdded = False 'is set to true on event when all files are added
                            FileDialogTransfer = New afFileTransferDialog(FileMode.Upload, "stbv_Mail_MessagesFiles") 'Open a file transfer dialog
                        End If
                        '********************************************************************
                        Try
                            Dim ePC As New afProcedureCall("sstp_Mail_InsertFileAttachment")
                            ePC.Parameters.Add("PrimKey", FilePath)
                            ePC.Parameters.Add("MessageRef", gMessageRef)
                            ePC.Parameters.Add("FileName", "tmp") 'File name will be change when the file is found and inserted from within the  data table
                            ePC.Parameters.Add("FileRef", uAttachment.FileRef)
                            afAccessLayer.ExecProcedure(ePC)
                            'File was sent successfully, now change the value in the attachment collection
                            uAttachment.FileSaved = True
                        Catch ex As Exception
                            CR3.HandleException(ex)
                            Error_Found = True
                        End Try
                        'If the attachement was without a file reference, store it on the file store
                        '*******************File Transfer***********************
                        If uAttachment.FileRef Is Nothing AndAlso uAttachment.FileSaved = True Then
                            If pSendMailDescrete = True Then
                                FStoreLayer = New afFileStoreLayer
                                ' In discrete mode the upload runs inline with no dialog, so
                                ' nothing waits for a completion event.
                                FStoreLayer.InsertFile(uAttachment.FileName, "stbv_Mail_MessagesFiles", FilePath)
                            Else
                                ' Queued under the row's PrimKey; the actual transfer happens when
                                ' the dialog is shown after the loop.
                                FileDialogTransfer.Files.Add(FilePath, uAttachment.FileName)
                            End If
                        End If
                        '**************************************************
                    End If
                End If
            Next
            'Opens the dialog to show the files transfer
            If Not FileDialogTransfer Is Nothing Then
                ' FinishSending runs only after all uploads complete. A cancel goes to
                ' EnableSendButton, which may call InsertFiles again.
                ' A row that could not be saved keeps the message a draft, and Send is enabled
                ' again once the other uploads are done.
                If Error_Found Then
                    ' Completion with a failed row only returns the form to draft state with Send
                    ' enabled, so FinishSending is not reached.
                    AddHandler FileDialogTransfer.AllFilesCompleted, Sub()
                                                                         gDraft = True
                                                                         cSend.Enabled = True
                                                                     End Sub
                Else
                    AddHandler FileDialogTransfer.AllFilesCompleted, AddressOf FinishSending
                End If
                ' On cancel the dialog's file list goes to EnableSendButton, which deletes the
                ' rows of files that were not processed.
                AddHandler FileDialogTransfer.CancelAppears, AddressOf EnableSendButton
                FileDialogTransfer.DeleteUploadedFiles = False
                FileDialogTransfer.ShowMessages = False
                ' Shown modally; the handlers attached above decide whether sending is finished or
                ' the form goes back to draft.
                FileDialogTransfer.ShowDialog()
            Else
                ' No dialog means nothing waits on uploads (discrete mode, or only file store
                ' attachments), so sending continues at once unless a row could not be saved.
                If Error_Found Then
                    gDraft = True
                    cSend.Enabled = True
                Else
                    FinishSending()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Looks up the folder file whose PrimKey is gForwardFileRef and adds one attachment per
        ''' returned row, pointing at stbv_Mail_FoldersFiles by that row's PrimKey so that
        ''' InsertFiles and OpenFile can resolve it through GetFileRef. No rows means nothing is
        ''' added.
        ''' </summary>
        Private Sub AddFileAsAttachment()
            'Adds the passed file as an attachment to the email (it forwards the file)
            Dim eRS As New afRecordSource
            eRS.ViewName = "stbv_Mail_FoldersFiles"
            eRS.SelectColumns.Add(New Braletix.Common.Data.Columns.afSelectColumn("FileName"))
            eRS.SelectColumns.Add(New Braletix.Common.Data.Columns.afSelectColumn("PrimKey"))
            eRS.SelectColumns.Add(New Braletix.Common.Data.Columns.afSelectColumn("FileRef"))
            ' Single quotes are doubled so a key containing one stays inside the SQL string
            ' literal, e.g. a'b becomes 'a''b'.
            eRS.WhereClause = "PrimKey = '" & Replace(gForwardFileRef, "'", "''") & "'"
            Dim FileDT As DataTable = afAccessLayer.GetData(eRS)

            For Each FilesInFolders As DataRow In FileDT.Rows
                Dim NewAttachment As Attachment
                ' The three-argument Attachment takes the view name and the row's PrimKey, which
                ' InsertFiles and OpenFile read back as ViewName and FileRef.
                NewAttachment = New Attachment(FilesInFolders("FileName").ToString, "stbv_Mail_FoldersFiles", FilesInFolders("PrimKey").ToString)
                AddFileToPanel(NewAttachment)
            Next
        End Sub


        ''' <summary>
        ''' Registers the attachment in Attachments and shows it as an underlined label in
        ''' cFileFlowPanel, with handlers that depend on the form mode. In Open mode a single click
        ''' opens the file. Otherwise a double click opens it, a click selects it and the Delete key
        ''' removes it.
        ''' </summary>
        Private Sub AddFileToPanel(ByVal pAttachment As Attachment)

            'Create a new hyper link for the added file and add it to the panel
            Dim uMyLabelControl As New MyLabelControl()
            ' The label shows the file name without its folder, so ".../Temp/x/report.pdf" shows
            ' "report.pdf". A name without a folder is shown whole.
            uMyLabelControl.Text = IO.Path.GetFileName(pAttachment.FileName)
            uMyLabelControl.Height = 15
            ' The label keeps its Attachment so the click, double click and key handlers can reach
            ' the attachment from the sender alone.
            uMyLabelControl.Attachment = pAttachment
            Attachments.Add(pAttachment)

            uMyLabelControl.Font = New Font(uMyLabelControl.Font, FontStyle.Underline)
            AddHandler uMyLabelControl.MouseEnter, AddressOf HyperLinkEnter
            AddHandler uMyLabelControl.MouseLeave, AddressOf HyperLinkLeave
            If gMailMessageModes = MailMessageModes.Open Then         'Open and click, when on the Open Mail Form
                AddHandler uMyLabelControl.Click, AddressOf OpenAddedFileLinkClicked
            Else
                AddHandler uMyLabelControl.MouseDoubleClick, AddressOf OpenAddedFileDoubleClick    'Open and remove when on the New Mail Form
                AddHandler uMyLabelControl.Click, AddressOf SelectFile
                AddHandler uMyLabelControl.KeyDown, AddressOf RemoveFile
            End If

            ' The attachment area is enlarged for the first attachment only; gFilePanelAdded stops
            ' cTopPanel from growing again for later files.
            If gFilePanelAdded = False Then
                AddFilePanel()
            End If

            cFileFlowPanel.Controls.Add(uMyLabelControl)

        End Sub

        ''' <summary>
        ''' Makes room for the attachment list by growing cTopPanel by 54 pixels, e.g. from 100 to
        ''' 154, and records that this was done.
        ''' </summary>
        Private Sub AddFilePanel()
            cTopPanel.Height = cTopPanel.Height + 54
            gFilePanelAdded = True
        End Sub

        ''' <summary>
        ''' Handles a cancelled transfer. Each attachment whose name matches a transfer file not yet
        ''' processed is marked unsaved, and that file's row is deleted by its PrimKey, so a later
        ''' InsertFiles inserts it again under a new key. If a matching file was still processing,
        ''' it is reported and the user chooses: Retry reruns InsertFiles, Ignore drops that
        ''' attachment and reruns it, and Abort does neither. Whatever the choice, the final lines
        ''' set draft state and enable Send.
        ''' </summary>
        Private Sub EnableSendButton(ByVal pFiles As FileTransferFiles)
            Dim DodgyAttachment As Attachment = Nothing
            Dim DodgyAttachmentFile As FileTransferFile = Nothing
            For Each uAttachment As Attachment In Attachments
                For Each uFile As FileTransferFile In pFiles
                    If uAttachment.FileName = uFile.FileName AndAlso uFile.Prosessed = False Then
                        uAttachment.FileSaved = False
                        If uFile.Processing = True Then
                            DodgyAttachment = uAttachment
                            DodgyAttachmentFile = uFile
                        End If
                        Try
                            Dim ePC As New afProcedureCall("sstp_Mail_DeleteFileAttachment")
                            ePC.Parameters.Add("PrimKey", uFile.PrimKey)
                            ePC.Timeout = 1200
                            ePC.UseTransaction = False
                            afAccessLayer.ExecProcedure(ePC)
                        Catch ex As Exception
                            CR3.HandleException(ex)
                        End Try
                    End If
                Next
            Next
            ' Only the last still-processing file found by the loops is reported; the others just
            ' have their rows deleted.
            If DodgyAttachment Is Nothing = False Then
                Dim res As Windows.Forms.DialogResult
                Dim MessageText As String
                Dim Caption As String
                Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_Error)

                ' The file's error text picks the hint: a locked file asks the user to close the
                ' programs using it, and any other error just names the file.
                If DodgyAttachmentFile.ErrorMessage.Contains("cannot access the file") Then
                    MessageText = "Please close the programs that use this file:" & Environment.NewLine & DodgyAttachment.FileName
                Else
                    MessageText = "This file was not uploaded:" & Environment.NewLine & DodgyAttachment.FileName
                End If
                res = XtraMessageBox.Show(MessageText, Caption, MessageBoxButtons.AbortRetryIgnore, MessageBoxIcon.Error)

                If res = Windows.Forms.DialogResult.Retry Then
                    InsertFiles(False)
                End If
                If res = Windows.Forms.DialogResult.Ignore Then
                    ' Removing it from Attachments before the rerun means InsertFiles no longer
                    ' sees it.
                    Attachments.Remove(DodgyAttachment)
                    InsertFiles(False)
                End If
            End If

            gDraft = True
            cSend.Enabled = True
        End Sub

        ''' <summary>
        ''' Reads the FileRef column of the row in pViewName whose PrimKey is pPrimKey. If the query
        ''' fails or returns no rows, the exception goes to CR3.HandleException and Nothing is
        ''' returned, which InsertFiles then passes as the FileRef parameter.
        ''' </summary>
        Private Function GetFileRef(ByVal pViewName As String, ByVal pPrimKey As String) As String
            Dim FileRef As String = Nothing
            Try
                Dim eRS As New afRecordSource(pViewName)
                eRS.SelectColumns.Add("FileRef")
                eRS.WhereClause = "PrimKey='" & Replace(pPrimKey, "'", "''") & "'"
                FileRef = afAccessLayer.GetData(eRS).Rows(0).Item(0).ToString
            Catch ex As Exception
                CR3.HandleException(ex)
            End Try
            Return FileRef
        End Function

#Region " Hyper Link Manipulations "
        ''' <summary>
        ''' Lets the user pick several files, copies each into the form's temp folder and attaches
        ''' the copy rather than the original path. Cancelling the dialog leaves FileNames empty, so
        ''' nothing is added.
        ''' </summary>
        Private Sub UploadFile(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)

            Dim MyDialog As New System.Windows.Forms.OpenFileDialog()
            MyDialog.Multiselect = True
            MyDialog.ShowDialog()

            Dim FilesWithPath() As String = MyDialog.FileNames
            ' SafeFileNames lists the same files without folders in the same order, so
            ' FilesNoPath(i) is the name of FilesWithPath(i).
            Dim FilesNoPath() As String = MyDialog.SafeFileNames

            If FilesWithPath IsNot Nothing AndAlso FilesWithPath.Length > 0 Then
                ' One temp folder per form, created on the first upload. Every copy goes there,
                ' and a later file whose name is already there is copied into its own subfolder.
                If gTempFolder Is Nothing Then
                    ' The temp path plus a GUID folder, ending in a separator so file names can be
                    ' appended directly.
                    gTempFolder = IO.Path.GetTempPath & Guid.NewGuid.ToString & IO.Path.DirectorySeparatorChar
                End If
                If Directory.Exists(gTempFolder) = False Then
                    Directory.CreateDirectory(gTempFolder)
                End If
                For i = 0 To FilesWithPath.Length - 1
                    Dim CopyFolder As String = gTempFolder
                    ' Picking report.pdf twice puts the first copy at the temp folder's report.pdf
                    ' and the second in a new GUID subfolder, so each attachment keeps its own
                    ' file while both labels show report.pdf.
                    If File.Exists(CopyFolder & FilesNoPath(i)) Then
                        CopyFolder = gTempFolder & Guid.NewGuid.ToString & IO.Path.DirectorySeparatorChar
                        Directory.CreateDirectory(CopyFolder)
                    End If
                    File.Copy(FilesWithPath(i), CopyFolder & FilesNoPath(i), True)
                    AddFileToPanel(New Attachment(CopyFolder & FilesNoPath(i)))
                Next
            End If

        End Sub

        Private Sub OpenAddedFileLinkClicked(ByVal sender As Object, ByVal e As System.EventArgs)
            OpenFile(CType(sender, MyLabelControl))
        End Sub

        Private Sub OpenAddedFileDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            Dim MyLabel As MyLabelControl = CType(sender, MyLabelControl)
            OpenFile(MyLabel)
        End Sub

        ''' <summary>
        ''' Opens an attachment according to where it lives, and does nothing in ForwardFile mode. A
        ''' file store attachment opens an OpenSaveFileDialog with the FileRef looked up from its
        ''' view and PrimKey. Any other attachment with a FileRef opens the dialog in "Attachment"
        ''' mode. A local file with no FileRef is started with its default application through
        ''' Process.Start.
        ''' </summary>
        Private Sub OpenFile(ByVal pMyLabel As MyLabelControl)

            Dim MyAttachment As Attachment
            'Gets the file name path and tries to open the file with the default application of that file
            If gMailMessageModes = MailMessageModes.ForwardFile Then
                Exit Sub
            End If
            MyAttachment = pMyLabel.Attachment
            If MyAttachment.FromFileStore = False Then
                'Found in the file system
                If Not MyAttachment.FileRef Is Nothing Then
                    Dim Dlg As New OpenSaveFileDialog(pMyLabel.Text, MyAttachment.FileRef, "Attachment")
                    Dlg.Show()
                    Exit Sub
                Else
                    Try
                        Process.Start(MyAttachment.FileName)
                    Catch ex As Exception
                        ' A failure with this Win32 error code is shown to the user in a message
                        ' box; any other goes to CR3.HandleException.
                        If CType(ex, ComponentModel.Win32Exception).ErrorCode = -2147467259 Then
                            XtraMessageBox.Show(ex.Message, VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_Error), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Else
                            CR3.HandleException(ex)
                        End If
                    End Try
                    Exit Sub
                End If
            Else
                Dim Dlg As New OpenSaveFileDialog(pMyLabel.Text, GetFileRef(MyAttachment.ViewName, MyAttachment.FileRef), "FileStore")
                Dlg.ViewName = MyAttachment.ViewName
                Dlg.PrimKey = MyAttachment.FileRef
                Dlg.Show()
            End If

        End Sub

        ''' <summary>
        ''' Highlights the clicked label and restores the colours of the label stored in
        ''' gPrevControl, so the last clicked label is the highlighted one. Focusing it lets
        ''' RemoveFile receive the Delete key.
        ''' </summary>
        Private Sub SelectFile(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim uMyLabelControl As MyLabelControl = CType(sender, MyLabelControl)

            If gPrevControl IsNot Nothing Then
                gPrevControl.Appearance.BackColor = Color.White
                gPrevControl.Appearance.ForeColor = Color.Black
            End If

            uMyLabelControl.Appearance.BackColor = Color.Blue
            uMyLabelControl.Appearance.ForeColor = Color.White
            uMyLabelControl.Focus()

            gPrevControl = uMyLabelControl
        End Sub

        Private Sub HyperLinkEnter(ByVal sender As Object, ByVal e As System.EventArgs)
            CType(sender, MyLabelControl).Cursor = Cursors.Hand
        End Sub

        Private Sub HyperLinkLeave(ByVal sender As Object, ByVal e As System.EventArgs)
            CType(sender, MyLabelControl).Cursor = Cursors.Default
        End Sub

        ''' <summary>
        ''' Delete removes both the label and its attachment, so a later InsertFiles does not insert
        ''' the file. This handler is attached only outside Open mode.
        ''' </summary>
        Private Sub RemoveFile(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
            If (e.KeyCode = Keys.Delete) Then
                cFileFlowPanel.Controls.Remove(CType(sender, Control))
                Dim MyAttachement As Attachment = CType(sender, MyLabelControl).Attachment
                Attachments.Remove(MyAttachement)
            End If
        End Sub

#End Region

#End Region

#Region " Recepient Manipulations "

        ''' <summary>
        ''' Adds the reply recipient from a message row, skipping it when it equals the sender's own
        ''' address. A ReplyToAddress of the form "Name" &lt;address&gt; is split at "&lt;": the
        ''' part before it, with quotes removed and trailing spaces trimmed, becomes the name, and
        ''' the part after it, without "&gt;" and null characters, becomes the address. A bare
        ''' ReplyToAddress takes its name from FromName, and with no ReplyToAddress, FromName and
        ''' FromEmail are used.
        ''' </summary>
        Private Sub NewMailTo(ByVal vDataRow As DataRow)
            If vDataRow("ReplyToAddress").ToString <> "" Then
                If vDataRow("ReplyToAddress").ToString.Contains("<") Then
                    If gSenderEmail.Email.Equals(vDataRow("ReplyToAddress").ToString.Split("<"c)(1).Replace(">", "")) = False Then
                        Recipients.Add(New NameEmail(vDataRow("ReplyToAddress").ToString.Split("<"c)(0).Replace("""", "").TrimEnd, vDataRow("ReplyToAddress").ToString.Split("<"c)(1).Replace(">", "").Replace(ControlChars.NullChar.ToString, ""), RecipientType.MailTo))
                    End If
                Else
                    If Not gSenderEmail.Email.Equals(vDataRow("ReplyToAddress").ToString) Then
                        Recipients.Add(New NameEmail(vDataRow("FromName").ToString, vDataRow("ReplyToAddress").ToString, RecipientType.MailTo))
                    End If
                End If
            Else
                If Not gSenderEmail.Email.Equals(vDataRow("FromEmail").ToString) Then
                    Recipients.Add(New NameEmail(vDataRow("FromName").ToString, vDataRow("FromEmail").ToString, RecipientType.MailTo))
                End If
            End If
        End Sub
        ''' <summary>
        ''' Adds every row as a To recipient from its Name and Email columns; Nothing adds none.
        ''' </summary>
        Private Sub MailTo(ByVal pDataRows() As DataRow)
            If pDataRows Is Nothing = False Then
                For Each vDataRow As DataRow In pDataRows
                    Recipients.Add(New NameEmail(vDataRow("Name").ToString, vDataRow("Email").ToString, RecipientType.MailTo))
                Next
            End If
        End Sub
        Private Sub Bcc(ByVal pDataRows() As DataRow)
            If pDataRows Is Nothing = False Then
                For Each vDataRow As DataRow In pDataRows
                    Recipients.Add(New NameEmail(vDataRow("Name").ToString, vDataRow("Email").ToString, RecipientType.MailBcc))
                Next
            End If
        End Sub

        ''' <summary>
        ''' Adds each row as a Cc recipient unless its email equals the sender's, so the sender is
        ''' not copied on their own message.
        ''' </summary>
        Private Sub Cc(ByVal pDataRows() As DataRow, ByVal pAppend As Boolean)
            If pDataRows Is Nothing = False Then
                Dim Added As Boolean = False
                For Each vDataRow As DataRow In pDataRows
                    Dim ne As New NameEmail(vDataRow("Name").ToString, vDataRow("Email").ToString, RecipientType.MailCc)
                    If ne.Email <> gSenderEmail.Email Then
                        Recipients.Add(ne)
                    End If
                    Added = True
                Next
            End If
        End Sub
        ''' <summary>
        ''' Joins the entries with ";" and no spaces, so two entries A and B give "A;B" and an empty
        ''' collection gives "".
        ''' </summary>
        Private Function GetNameEmailFromCollection(ByVal vCollection As NameEmailCollection)
            Dim RetVal As String = ""
            For Each uNameEmail As NameEmail In vCollection
                RetVal = RetVal & IIf(RetVal = "", "", ";") & uNameEmail.ToString
            Next
            Return RetVal
        End Function

        ''' <summary>
        ''' Opens the address book seeded with the recipients parsed from the current To, Cc and Bcc
        ''' text; OK replaces all recipients with its selection.
        ''' </summary>
        Private Sub cToButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cToButton.Click
            Dim uAddressBook As New AddressBook(CType(ValidateFields(RecipientType.MailTo), NameEmailCollection), CType(ValidateFields(RecipientType.MailCc), NameEmailCollection), CType(ValidateFields(RecipientType.MailBcc), NameEmailCollection))
            uAddressBook.ShowDialog()
            If uAddressBook.DialogResult = Windows.Forms.DialogResult.OK Then
                SetRecepients(uAddressBook)
            End If
        End Sub

        ''' <summary>
        ''' Clears Recipients, refills it from the three address book lists, and writes their text
        ''' back into cTo, cCc and cBcc, so the fields and the collection agree after OK.
        ''' </summary>
        Private Sub SetRecepients(ByVal vAddressBook As AddressBook)
            Recipients.Clear()
            Recipients.Add(vAddressBook.ToCollection, RecipientType.MailTo)
            Recipients.Add(vAddressBook.CcCollection, RecipientType.MailCc)
            Recipients.Add(vAddressBook.BccCollection, RecipientType.MailBcc)
            cTo.EditValue = vAddressBook.ToCollection.ToString
            cCc.EditValue = vAddressBook.CcCollection.ToString
            cBcc.EditValue = vAddressBook.BccCollection.ToString
        End Sub

        ''' <summary>
        ''' Parses the To, Cc or Bcc field into a new NameEmailCollection. A field that is Nothing
        ''' yields the stored recipients of that type, and an empty field yields an empty
        ''' collection. Otherwise the text is passed through FormatForSplit and split on ";". A part
        ''' containing "&lt;" gives a name and an address, and a part without one becomes an address
        ''' with no name. On an exception the whole Recipients collection is returned.
        ''' </summary>
        Private Function ValidateFields(ByVal pRecipientType As RecipientType) As Object
            Dim NewCollection As New NameEmailCollection
            Dim FormattedText As String
            Dim Addresses() As String
            Dim EmailPart, NamePart, Address As String
            Try
                Addresses = Nothing
                Select Case pRecipientType
                    Case RecipientType.MailTo
                        If cTo.EditValue Is Nothing Then
                            Return Recipients.GetList(pRecipientType)
                        ElseIf cTo.EditValue.ToString <> "" Then
                            FormattedText = FormatForSplit(cTo.EditValue.ToString)
                            Addresses = FormattedText.Split(";"c)
                        End If
                    Case RecipientType.MailCc
                        If cCc.EditValue Is Nothing Then
                            Return Recipients.GetList(pRecipientType)
                        ElseIf cCc.EditValue.ToString <> "" Then
                            FormattedText = FormatForSplit(cCc.EditValue.ToString)
                            Addresses = FormattedText.Split(";"c)
                        End If
                    Case RecipientType.MailBcc
                        If cBcc.EditValue Is Nothing Then
                            Return Recipients.GetList(pRecipientType)
                        ElseIf cBcc.EditValue.ToString <> "" Then
                            FormattedText = FormatForSplit(cBcc.EditValue.ToString)
                            Addresses = FormattedText.Split(";"c)
                        End If
                End Select
                If Addresses IsNot Nothing Then
                    For Each Address In Addresses
                        NamePart = Nothing
                        EmailPart = ""
                        If Address.Contains("<") Then
                            NamePart = Address.Split("<"c)(0).Replace("""", "").TrimEnd.TrimStart
                            EmailPart = Address.Split("<"c)(1).Replace(">", "")
                        Else
                            EmailPart = Address
                        End If
                        NewCollection.Add(NamePart, EmailPart, pRecipientType)
                    Next
                End If
                Return NewCollection
            Catch ex As Exception
                CR3.HandleException(ex)
                Return Recipients
            End Try
        End Function
#End Region

#Region " MessageHTML methods and events "
        ''' <summary>
        ''' Prepares the editor when the blank page loads: adds a stylesheet, makes the body
        ''' editable except in Open mode, appends the signature once, and fills the body with
        ''' gInsertHTML followed by gMessageHTML. Focus then goes to the body for replies and to the
        ''' To field otherwise. Documents with any other URL are left alone.
        ''' </summary>
        Private Sub cMessageHTML_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles cMessageHTML.DocumentCompleted
            Dim WebBrowser As WebBrowser
            Dim HTMLDoc As IHTMLDocument2
            WebBrowser = CType(sender, WebBrowser)
            HTMLDoc = CType(WebBrowser.Document.DomDocument, IHTMLDocument2)

            If HTMLDoc.GetURL = "about:blank" Then

                Dim CSS As IHTMLStyleSheet = HTMLDoc.CreateStyleSheet("", 0)
                CSS.AddRule("BODY", "FONT: 10pt Verdana;", 0)
                CSS.AddRule("H2", "FONT-WEIGHT: bold; FONT-SIZE: 14pt; MARGIN-BOTTOM: 2px; FONT-FAMILY: Tahoma", 0)
                CSS.AddRule("H3", "FONT-WEIGHT: bold; FONT-SIZE: 12pt; MARGIN-BOTTOM: 2px; FONT-FAMILY: Tahoma", 0)
                CSS.AddRule("H4", "FONT-WEIGHT: bold; FONT-SIZE: 10pt; MARGIN-BOTTOM: 2px; FONT-FAMILY: Tahoma", 0)
                CSS.AddRule("TABLE", "FONT: 9pt Verdana; WIDTH:100%", 0)
                CSS.AddRule("P", "MARGIN-TOP: 0px; MARGIN-BOTTOM: 0px", 0)

                Dim Body As IHTMLElement3 = CType(WebBrowser.Document.Body.DomElement, IHTMLElement3)
                If gMailMessageModes = MailMessageModes.Open Then
                    Body.contentEditable = "false"
                Else
                    Body.contentEditable = "true"
                End If

                ' Clearing the flag after appending keeps a later load of about:blank from adding
                ' the signature a second time.
                If gIncludeSignature = True Then
                    gMessageHTML = gMessageHTML & gSignature
                    gIncludeSignature = False
                End If

                If Not gInsertHTML Is Nothing Then
                    WebBrowser.Document.Body.InnerHtml = gInsertHTML & gMessageHTML
                Else
                    WebBrowser.Document.Body.InnerHtml = gMessageHTML
                End If

                Select Case gMailMessageModes
                    Case MailMessageModes.Reply, MailMessageModes.ReplyAll
                        WebBrowser.Document.Body.Focus()
                    Case Else
                        cTo.Focus()
                End Select
            End If
        End Sub
        ''' <summary>
        ''' In Open mode focus moves to the read receipt box; otherwise it goes into the body when
        ''' one exists.
        ''' </summary>
        Private Sub cMessageHTML_GotFocus()
            Select Case gMailMessageModes
                Case MailMessageModes.Open
                    cReadReceiptCbx.Focus()
                Case Else
                    If Not cMessageHTML.Document.Body Is Nothing Then
                        cMessageHTML.Document.Body.Focus()
                    End If
            End Select
        End Sub
#End Region

#Region " Send Message to the Database "

        ''' <summary>
        ''' Send entry point, the same as DoSendMessage with pSend True and discrete mode off.
        ''' </summary>
        Public Sub SendMessage()
            DoSendMessage(True)
        End Sub

        ''' <summary>
        ''' Checks sender and recipients before saving. Each of the To, Cc and Bcc texts comes from
        ''' its field or, when the field is Nothing, from the stored recipients of that type. An
        ''' empty sender is taken from the first MailFrom recipient if there is one. With a sender
        ''' and at least one recipient the message goes to SaveMessageToDraft. With no recipients
        ''' the user is warned, and with recipients but no sender the user is asked to pick one.
        ''' Send is disabled first and re-enabled on every path that does not save.
        ''' </summary>
        Public Sub DoSendMessage(ByVal pSend As Boolean, Optional ByVal pSendMailDiscrete As Boolean = False)

            Dim ToText, CcText, BccText As String

            Try
                ' Ensures that multiple clicks of the send button
                ' when a message has attachments that can take several seconds to
                ' upload are not treated as separate requests to send the message.
                cSend.Enabled = False

                'TO group
                ToText = cTo.EditValue 'this is the a text box, it is hidden from the user, therefore if 2 addresses are entered in the address book it will only return one until the To filed has changed.
                If ToText Is Nothing Then
                    ToText = Recipients.GetList(RecipientType.MailTo).ToString
                    If ToText Is Nothing Then
                        ToText = ""
                    End If

                End If
                'CC group
                CcText = cCc.EditValue 'this is the a text box, it is hidden from the user, therefore if 2 addresses are entered in the address book it will only return one until the cc filed has changed.
                If CcText Is Nothing Then
                    CcText = Recipients.GetList(RecipientType.MailCc).ToString
                    If CcText Is Nothing Then
                        CcText = ""
                    End If

                End If
                'BCC group
                BccText = cBcc.EditValue 'this is the a text box, it is hidden from the user, therefore if 2 addresses are entered in the address book it will only return one until the Bcc filed has changed.
                If BccText Is Nothing Then
                    BccText = Recipients.GetList(RecipientType.MailBcc).ToString
                    If BccText Is Nothing Then
                        BccText = ""
                    End If
                End If

                ' The sender is filled in only when empty, so a sender chosen earlier is kept.
                If gSenderEmail.Email = "" Then
                    If CType(Recipients.GetList(RecipientType.MailFrom), NameEmailCollection).Count > 0 Then
                        gSenderEmail = CType(Recipients.GetList(RecipientType.MailFrom), NameEmailCollection).Addresses(0)
                    End If
                End If

                ' Both branches make the same call; pSend and pSendMailDiscrete carry the
                ' difference into SaveMessageToDraft.
                If pSendMailDiscrete = True AndAlso gSenderEmail.Email <> "" AndAlso (ToText <> "" Or CcText <> "" Or BccText <> "") Then
                    'Save the draft but do not send it
                    SaveMessageToDraft(pSend, pSendMailDiscrete)
                ElseIf gSenderEmail.Email <> "" AndAlso (ToText <> "" Or CcText <> "" Or BccText <> "") Then
                    'Save the draft and send it
                    SaveMessageToDraft(pSend, pSendMailDiscrete)
                ElseIf ToText = "" And CcText = "" And BccText = "" Then
                    Dim MessageText As String
                    Dim Caption As String

                    Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_Warning)
                    MessageText = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_AddRecepientsTo)
                    XtraMessageBox.Show(MessageText, Caption, MessageBoxButtons.OK, MessageBoxIcon.Information)

                    cSend.Enabled = True
                Else
                    Dim MessageText As String
                    MessageText = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_SelectSenderAdr)
                    XtraMessageBox.Show(MessageText)

                    cSend.Enabled = True

                End If

            Catch ex As Exception
                CR3.HandleException(ex)
                cSend.Enabled = True
            End Try
        End Sub

#End Region

#End Region

    End Class
End Namespace
