' Carries out the commands of the mail message form: saving to drafts, sending, reply and forward,
' signatures, printing, deleting, window placement and address autocomplete in the To, Cc and Bcc
' boxes. SaveMessageToDraft stores the message row under gMessageRef, then the recipients one type
' at a time, then passes control to InsertFiles. FinishSending reads gSend and gSendMailDiscrete,
' which are set just before that hand-off, to choose between sending and showing a draft notice.
' The recipient boxes share one suggestion popup, found in the form's Controls under the key
' gValidate_Window_ID. Key_Handler moves through that popup with the arrow keys and commits the
' choice on Enter, comma or semicolon.
Imports System.Windows.Forms.HtmlDocument
Imports onlyconnect
Imports System.Net.Mail
Imports System.Text.RegularExpressions
Imports Braletix.Common
Imports Braletix.Common.Data
Imports Braletix.Win.Localization
Imports Braletix.Win.Controls
Imports DevExpress.XtraEditors

Namespace Common.Mail

    Partial Public Class Message
        Inherits Braletix.Win.Forms.afForm

#Region "Store Message"

        '**************************************************************************************
        'SaveMessageToDraft
        'Triggered by:
        '-If the user click the save as draft button
        '-At the begining of the sending procces in order to save it before it's sent
        'What happens:
        '-Creates a new guid on the messsage
        '-Delete recipients
        'When all attachments are added and the file is denne uploading, store_message
        'is triggered and the message will be restored
        '
        'X=Call by DevEpress
        '**************************************************************************************
        Public Sub SaveMessageToDraft(ByVal pSend As Boolean, Optional ByVal pSendMailDiscrete As Boolean = False) 'X

            'Maybe the HTML code needs to be assigned before the message is saved
            If pSendMailDiscrete = False Then
                ' In interactive mode the edited body lives in the browser control, so its body
                ' HTML is copied into gMessageHTML before saving. Any failure while reading it is
                ' swallowed, and the previous gMessageHTML value is kept.
                Try
                    If Me.cMessageHTML Is Nothing = False Then
                        If Me.cMessageHTML.Document Is Nothing = False Then
                            gMessageHTML = Me.cMessageHTML.Document.Body.InnerHtml
                        End If
                    End If
                Catch
                End Try
            End If

            'Fist we need the message hromg
            Dim vMessageRefGuid As Guid = Guid.NewGuid

            ' The first save gives the message a new reference. Later saves keep gMessageRef and
            ' instead delete the recipients already stored under it. Store_Recipients can then
            ' write the current To, Cc and Bcc lists without adding to the old ones.
            If gDraft = False Then
                'Create a new guid for the message
                gMessageRef = vMessageRefGuid.ToString
            Else
                'Delete all recipients for the message
                Dim vCall3 As New afProcedureCall("sstp_Mail_MessageDeleteRecipients")
                vCall3.Parameters.Add("MessageRef", gMessageRef)
                Call afAccessLayer.ExecProcedure(vCall3)

            End If

            ' Discrete mode has no user editing. The body comes from InsertHTML, with the
            ' signature appended when gIncludeSignature is set. The subject comes from the Subject
            ' property, and the sender is the first MailFrom address when there is one.
            If pSendMailDiscrete Then

                If Me.InsertHTML IsNot Nothing Then
                    Me.gMessageHTML = Me.InsertHTML
                End If

                If gIncludeSignature Then
                    Me.gMessageHTML = Me.gMessageHTML & gSignature
                End If

                Me.cSubject.Text = Me.Subject

                If CType(Recipients.GetList(RecipientType.MailFrom), NameEmailCollection).Count > 0 Then
                    gSenderEmail = CType(Recipients.GetList(RecipientType.MailFrom), NameEmailCollection).Addresses(0)
                End If

            End If

            ' Fills an empty subject box from the Subject property. This lets a caller preset the
            ' subject even outside discrete mode.
            If cSubject.Text = "" And Me.Subject IsNot Nothing Then
                Me.cSubject.Text = Me.Subject
            End If

            Dim vSenderName As String = ""

            ' In interactive mode the display name is looked up by sender address, with single
            ' quotes doubled for the filter text. If no row matches, Rows(0) throws, the error is
            ' swallowed, and the name stays "".
            If pSendMailDiscrete = False Then

                Dim vRSsender As New afRecordSource("sviw_Mail_GetSenderEmailAddresses")
                vRSsender.SelectColumns.Add("SenderName")
                vRSsender.WhereClause = "SenderEmail='" & gSenderEmail.Email.Replace("'", "''") & "'"
                Try
                    vSenderName = afAccessLayer.GetData(vRSsender).Rows(0).Item(0)
                Catch ex As Exception

                End Try
            Else
                vSenderName = gSenderEmail.Name
            End If

            'Finn RecipientTypeReply To
            Dim vReplayToAddress As String = ""

            ' The reply-to value is the first MailReplyTo entry as text. When that list is empty,
            ' or reading it throws, the sender's own address text is used instead.
            Try
                Dim vReplyToList As NameEmailCollection = CType(Recipients.GetList(RecipientType.MailReplyTo), NameEmailCollection)
                If vReplyToList.Count > 0 Then
                    Dim vReplyTo As NameEmail = vReplyToList.Addresses(0)
                    vReplayToAddress = vReplyTo.ToString
                Else
                    vReplayToAddress = gSenderEmail.ToString
                End If
            Catch ex As Exception
                vReplayToAddress = gSenderEmail.ToString
            End Try

            'Save the message to the database
            Dim vCall As New afProcedureCall("sstp_afCR3Mail_MessageSave")
            ' A missing subject is sent as a single space and a missing body as "". The row is
            ' always saved into the drafts folder with gMessageRef as its key, even when it is
            ' about to be sent.
            vCall.Parameters.Add("Subject", IIf(Me.cSubject.EditValue Is Nothing, " ", Me.cSubject.EditValue), SqlDbType.NVarChar)
            vCall.Parameters.Add("TextHTML", IIf(gMessageHTML Is Nothing, "", gMessageHTML), SqlDbType.NVarChar)
            vCall.Parameters.Add("ReadReceipt", IIf(Me.cReadReceiptCbx.Checked, True, False), SqlDbType.Bit)
            vCall.Parameters.Add("ReplyToAddress", vReplayToAddress, SqlDbType.NVarChar)
            vCall.Parameters.Add("FolderRef", gDraftsRef, SqlDbType.UniqueIdentifier)
            vCall.Parameters.Add("SenderEMail", gSenderEmail.Email, SqlDbType.VarChar)
            vCall.Parameters.Add("SenderName", vSenderName, SqlDbType.NVarChar)
            vCall.Parameters.Add("Priority", CType(_MessageInfo._Priority, Integer), SqlDbType.Int)
            vCall.Parameters.Add("PrimKey", gMessageRef, SqlDbType.UniqueIdentifier)

            ' If the save fails, the error is shown and nothing further runs: gDraft stays as it
            ' was, and no recipients or files are stored. For a first save, gMessageRef already
            ' holds the new reference, but the next attempt generates another one because gDraft
            ' is still False.
            Try
                Call afAccessLayer.ExecProcedure(vCall)
            Catch ex As Exception
                XtraMessageBox.Show(ex.Message.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
            ' The message is now stored under gMessageRef, so a save after a failed recipient
            ' keeps that reference and replaces the recipients stored so far.
            gDraft = True

            'Save recipients
            If Store_Recipients(RecipientType.MailTo) = False Then
                Exit Sub
            End If

            If Store_Recipients(RecipientType.MailCc) = False Then
                Exit Sub
            End If

            If Store_Recipients(RecipientType.MailBcc) = False Then
                Exit Sub
            End If

            ' These flags are kept on the form for FinishSending, which runs after the files step
            ' and reads them to decide whether to send and whether to ask about the shared
            ' archive.
            gSend = pSend
            gSendMailDiscrete = pSendMailDiscrete

            'Insert files
            Call InsertFiles(pSendMailDiscrete)

        End Sub

        ''' <summary>
        ''' Parses one recipient box into NameEmail entries and stores each valid one under
        ''' gMessageRef with its type text ("To", "Cc" or "Bcc"). Returns False if any address fails
        ''' IsValidAddress, and also when asked for MailFrom.
        ''' </summary>
        Private Function Store_Recipients(ByVal pRecipientsType As RecipientType) As Boolean

            Dim vStoreRecipientsOK As Boolean = True

            Dim n As Integer = 0
            Dim vNameEmailArray() As NameEmail = Nothing
            Dim vType As String
            Dim vValidationOK As Boolean = False

            vType = "To"

            ' MailFrom is never stored as a recipient. The function leaves without setting a
            ' return value, so it returns False.
            If pRecipientsType = RecipientType.MailFrom Then
                vStoreRecipientsOK = False
                Exit Function
            End If

            ' Each case follows the same pattern. If the box is empty (Nothing), it is filled from
            ' the Recipients list text and parsed again. Entries are stored only when the box ends
            ' up holding a value; otherwise nothing is written and the result stays True.
            Select Case pRecipientsType
                Case RecipientType.MailTo
                    vNameEmailArray = NameEmail.GetFromList(Me.cTo.EditValue)

                    If Me.cTo.EditValue Is Nothing Then
                        Me.cTo.EditValue = Recipients.GetList(RecipientType.MailTo).ToString


                        If Me.cTo.EditValue Is Nothing = False Then

                            vNameEmailArray = NameEmail.GetFromList(Me.cTo.EditValue)
                            vValidationOK = True
                        End If
                    Else
                        vValidationOK = True
                    End If

                    vType = "To"

                Case RecipientType.MailCc
                    vNameEmailArray = NameEmail.GetFromList(Me.cCc.EditValue)

                    If Me.cCc.EditValue Is Nothing Then
                        Me.cCc.EditValue = Recipients.GetList(RecipientType.MailCc).ToString


                        If Me.cCc.EditValue Is Nothing = False Then

                            vNameEmailArray = NameEmail.GetFromList(Me.cCc.EditValue)
                            vValidationOK = True
                        End If
                    Else
                        vValidationOK = True
                    End If


                    vType = "Cc"

                Case RecipientType.MailBcc
                    vNameEmailArray = NameEmail.GetFromList(Me.cBcc.EditValue)

                    If Me.cBcc.EditValue Is Nothing Then
                        Me.cBcc.EditValue = Recipients.GetList(RecipientType.MailBcc).ToString

                        If Me.cBcc.EditValue Is Nothing = False Then

                            vNameEmailArray = NameEmail.GetFromList(Me.cBcc.EditValue)
                            vValidationOK = True
                        End If
                    Else
                        vValidationOK = True
                    End If

                    vType = "Bcc"

            End Select

            If vValidationOK = True Then

                ' SortOrder counts only the addresses actually stored. For example, with valid,
                ' invalid, valid the stored rows get 0 and 1. An invalid address does not stop the
                ' loop: the others are still saved, and the result is False.
                For Each vNameEmail As NameEmail In vNameEmailArray

                    If IsValidAddress(vNameEmail.Email) = True Then

                        Dim vCall As New afProcedureCall("sstp_Mail_MessageSaveRecipient")
                        vCall.Parameters.Add("MessageRef", gMessageRef, SqlDbType.UniqueIdentifier)
                        vCall.Parameters.Add("Name", vNameEmail.Name, SqlDbType.VarChar, 200)
                        vCall.Parameters.Add("EMail", vNameEmail.Email, SqlDbType.VarChar)
                        vCall.Parameters.Add("Type", vType, SqlDbType.VarChar)
                        vCall.Parameters.Add("SortOrder", n, SqlDbType.Int)
                        n = n + 1
                        Call afAccessLayer.ExecProcedure(vCall)
                    Else
                        ' Each invalid address gets its own warning with the address in the text.
                        ' The Send button is enabled again so the user can correct the address and
                        ' retry.
                        Dim vTitle As String = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_Error)
                        Dim vCaption As String = String.Format(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_EmailInvalid), vNameEmail.Email)
                        Call XtraMessageBox.Show(vCaption, vTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        cSend.Enabled = True
                        vStoreRecipientsOK = False
                    End If
                Next

            End If

            Return (vStoreRecipientsOK)

        End Function


        ''' <summary>
        ''' Finishes the save that SaveMessageToDraft started, once the files step is done. When
        ''' gSend is set it sends; otherwise it reports that the draft was saved.
        ''' </summary>
        Private Sub FinishSending()

            Try

                If gSend Then

                    gAllFilesAdded = True
                    ' The send procedure is given the sent-items folder as the place to keep the
                    ' sent message. It identifies the draft only by gMessageRef.
                    Dim vCall As New afProcedureCall("sstp_afCR3Mail_MessageSend")
                    vCall.Parameters.Add("MessageRef", gMessageRef, SqlDbType.UniqueIdentifier)
                    vCall.Parameters.Add("SaveToFolder", gSentItemsRef, SqlDbType.VarChar)
                    Call afAccessLayer.ExecProcedure(vCall)

                    ' The shared-archive question is asked only when a shared archive folder is
                    ' configured and the send was interactive. Discrete sends never copy to the
                    ' shared archive here.
                    If gSharedArchivedItemsRef <> "" Then
                        If gSendMailDiscrete = False Then
                            Dim vText As String = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_SaveToShared)
                            Dim vResult As DialogResult = XtraMessageBox.Show(vText, "", MessageBoxButtons.YesNo)

                            If vResult = DialogResult.Yes Then
                                MoveToArchive(gMessageRef)
                            End If
                        End If
                    End If

                    ' The form is closed with an OK result before FilesUploadCompleted is raised.
                    ' Listeners therefore see the event after the window is already closing.
                    Me.DialogResult = DialogResult.OK
                    Me.Close()
                    RaiseEvent FilesUploadCompleted()

                Else

                    ' After a draft-only save the form stays open. gDraft is set, so a later save
                    ' reuses gMessageRef, and Send is enabled again.
                    Call XtraMessageBox.Show(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_MessageSavedToDrafts), VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_MessageSaved), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    gDraft = True
                    Me.cSend.Enabled = True
                End If

            Catch ex As Exception
                ' Any failure while sending is reported through CR3.HandleException and leaves the
                ' form open with Send enabled again, so the user can retry.
                CR3.HandleException(ex)
                Me.cSend.Enabled = True
            End Try

        End Sub

#End Region

#Region "Attach File"

        ''' <summary>
        ''' The attach command and the insert-file command both go through UploadFile with no
        ''' arguments.
        ''' </summary>
        Private Sub cAttachFile_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cAttachFile.ItemClick
            Call UploadFile(Nothing, Nothing)
        End Sub

#End Region

#Region "Reply"

        Private Sub cReply_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cReply.ItemClick

            ' The current form is closed first. A new Message form is then opened from the same
            ' reference in the matching mode, which loads the original message itself. Forward and
            ' ReplyAll follow the same pattern.
            Me.Close()
            Dim newControl As Message = New Message(gMessageRef, MailMessageModes.Reply)
            newControl.Show()

        End Sub

        Private Sub cForward_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cForward.ItemClick

            Me.Close()

            Dim newControl As Message = New Message(gMessageRef, MailMessageModes.Forward)
            newControl.Show()
        End Sub

        Private Sub cReplyAll_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cReplyAll.ItemClick

            Me.Close()

            Dim newControl As Message = New Message(gMessageRef, MailMessageModes.ReplyAll)
            newControl.Show()

        End Sub

#End Region

#Region "Insert File"

        Private Sub cInsertFile_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cInsertFile.ItemClick
            Call UploadFile(Nothing, Nothing)
        End Sub

        Private Sub cAttachControl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cAttachControl.Click
            Call UploadFile(Nothing, Nothing)
        End Sub

#End Region

#Region "Insert Signature"

        Private Sub cInsertSignature_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cInsertSignature.ItemClick
            WebBrowser_InsertSignature()
        End Sub

#End Region

#Region "Main Window Menagement"

        ''' <summary>
        ''' Restores the window's position, size and state from the current user's registry key.
        ''' Missing values fall back to 100, 100, 800 by 600 and the Normal state.
        ''' </summary>
        Private Sub LoadMainWindowSettings()

            Dim CRKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Example Vendor\" & UserSession.Service.Name & "\ObjectProperties\CR3.MailMessage")

            Try
                ' SaveMainWindowProperties stores these values as strings, and the assignments
                ' convert them back to numbers. If a conversion fails, the Catch skips the
                ' remaining settings, and any values already applied are kept.
                Me.Left = CRKey.GetValue("Left", 100)
                Me.Top = CRKey.GetValue("Top", 100)
                Me.Width = CRKey.GetValue("Width", 800)
                Me.Height = CRKey.GetValue("Height", 600)
                Me.WindowState = CRKey.GetValue("WindowState", FormWindowState.Normal)
                CRKey.Close()
            Catch
            End Try

        End Sub

        Private Sub SaveMainWindowProperties()

            Dim CRKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Example Vendor\" & UserSession.Service.Name & "\ObjectProperties\CR3.MailMessage")

            ' Position and size are saved only in the Normal state. A maximized or minimized
            ' window would otherwise overwrite the restore bounds. The window state is saved every
            ' time, as its integer value in text form.
            If Me.WindowState = FormWindowState.Normal Then
                CRKey.SetValue("Left", Me.Left.ToString)
                CRKey.SetValue("Top", Me.Top.ToString)
                CRKey.SetValue("Width", Me.Width.ToString)
                CRKey.SetValue("Height", Me.Height.ToString)
            End If
            CRKey.SetValue("WindowState", CInt(Me.WindowState).ToString)

            CRKey.Close()

        End Sub

#End Region

#Region "Sendr Email of the message on exist message"

        '**************************************************************************************
        'Dersom mailadressen som kme med i mld endres og det ikke er en ny mail.
        'Needs to compare with a variable containing the sendermail
        '**************************************************************************************
        Private Sub cSenderEmail_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cSenderEmail.EditValueChanged

            Try
                ' When the sender box changes to a different address, that address's signature is
                ' read from the sender view and becomes gSignature, and gSenderEmail is rebuilt
                ' from the box text. The body is not changed here. If no row matches, the
                ' exception goes to CR3.HandleException and gSenderEmail keeps its old value.
                If gSenderEmail.Email <> Me.cSenderEmail.EditValue.ToString Then

                    Dim vRSsender As New afRecordSource("sviw_Mail_GetSenderEmailAddresses")
                    vRSsender.SelectColumns.Add("Signature")
                    vRSsender.WhereClause = "SenderEmail='" & Me.cSenderEmail.EditValue.ToString.Replace("'", "''") & "'"
                    Dim vSignature As String = afAccessLayer.GetData(vRSsender).Rows(0).Item(0).ToString
                    Me.gSignature = vSignature

                    gSenderEmail = New NameEmail(Me.cSenderEmail.EditValue.ToString)

                End If
            Catch ex As Exception
                CR3.HandleException(ex)
            End Try

        End Sub

        ''' <summary>
        ''' This method is Shared, so gSentItemsRef and gSharedArchivedItemsRef must be Shared
        ''' fields, common to every open Message form. The procedure receives the sent-items folder
        ''' as the current folder and the shared archive as the copy target.
        ''' </summary>
        Public Shared Sub MoveToArchive(ByVal pMessageRef As Object) 'X

            Try

                Dim vCall As New afProcedureCall("sstp_Mail_MessageMove")
                vCall.Parameters.Add("MessageRef", pMessageRef)
                vCall.Parameters.Add("FolderRef", gSentItemsRef)
                vCall.Parameters.Add("CopyToFolderRef", gSharedArchivedItemsRef)
                vCall.Parameters.Add("SharedMailArchive", 1)
                Call afAccessLayer.ExecProcedure(vCall)
            Catch ex As Exception
                CR3.HandleException(ex)
            End Try

        End Sub

#End Region

#Region "Insert HTML text"

        Private Sub WebBrowser_InsertSignature()

            ' Goes through the browser's MSHTML document to the current selection and pastes the
            ' signature HTML there. A selected piece of text is replaced, and a bare caret gets
            ' the signature inserted at its position.
            Dim DOMDoc As IHTMLDocument2 = cMessageHTML.Document.DomDocument
            Dim sel As IHTMLTxtRange
            sel = DOMDoc.getSelection().createRange()
            sel.pasteHTML(gSignature)

        End Sub

#End Region

#Region "EditSignature"

        Private Sub cEditSignature_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cEditSignature.ItemClick
            ' The signature editor is opened as a modal dialog for the selected sender address.
            ' gSignature changes only when the dialog returns OK, and text already in the body is
            ' left untouched.
            Dim newEditSigneture As New EditSignature(cSenderEmail.EditValue)
            newEditSigneture.ShowDialog()
            If newEditSigneture.DialogResult = DialogResult.OK Then
                'The value of he signature has been changed
                gSignature = newEditSigneture.Signature
            End If

        End Sub

#End Region

#Region "Send"

        Private Sub cSend_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cSend.ItemClick
            Call SendMessage()
        End Sub

#End Region

#Region "Save as Draft"

        Private Sub cSaveAsDraft_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cSaveAsDraft.ItemClick
            Call SaveMessageToDraft(False)
        End Sub

#End Region

#Region "Print Mail"

        Private Sub cPrint_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cPrint.ItemClick
            ' A separate browser is loaded with a blank page first, because its Document is not
            ' usable until navigation completes. PrintDocument then fills the page from the
            ' DocumentCompleted event.
            Dim vWebBrowser As New afWebBrowser

            AddHandler vWebBrowser.DocumentCompleted, AddressOf PrintDocument

            vWebBrowser.Navigate("about:blank")
        End Sub

        Private Sub PrintDocument(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)

            Dim vWebBrowser As WebBrowser = CType(sender, WebBrowser)
            Dim vBodyText As String

            ' The printout is the header block from GetReplySection (created time, subject, To and
            ' Cc rows) followed by the stored body. For example, a message with one To row prints
            ' that header and then gMessageHTML.
            vBodyText = GetReplySection(gCreated, gSubject, gToRows, gMessagContentDataRow, gCcRows) & gMessageHTML

            vWebBrowser.Document.Body.InnerHtml = vBodyText

            vWebBrowser.ShowPrintDialog()

        End Sub

#End Region

#Region "Delete message"

        Private Sub cDeleteBtn_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cDeleteBtn.ItemClick


            Try
                Dim vCaption As String = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_DeleteConfirmation)
                Dim vText As String = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_DeleteThisMessage)

                ' Answering No leaves the form open. On Yes the form closes and MessageDeleted
                ' passes gMessageRef to whoever handles the event; no deletion is performed in
                ' this method.
                If XtraMessageBox.Show(vText, vCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    Exit Sub
                End If

                Me.Close()
                RaiseEvent MessageDeleted(gMessageRef)

            Catch ex As Exception
                CR3.HandleException(ex)
            End Try

        End Sub

#End Region

#Region "Open Person"

        Private Sub cOpenPerson_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cOpenPerson.ItemClick
            ' Opens the persons form in the MDI window, filtered on gPersonId with single quotes
            ' doubled inside the filter text.
            Call CR3.OpenForm("App.CRM.Persons", "Persons", "PersonId='" & Replace(gPersonId, "'", "''") & "'", AssemblyLoader.OpenMode.MDI)
        End Sub

#End Region

#Region "Validation"

        '******************************************************************
        'Go to the next control when the user presses Enter
        '*****************************************************************
        Private Sub Go_To_Another_Control(ByVal pRecipientType As RecipientType)

            ' Enter moves focus along To, then Cc, then Bcc, then Subject. Any other type leaves
            ' focus where it is.
            Select Case pRecipientType
                Case RecipientType.MailTo
                    Me.cCc.Focus()
                Case RecipientType.MailCc
                    Me.cBcc.Focus()
                Case RecipientType.MailBcc
                    Me.cSubject.Focus()
            End Select

        End Sub

        '******************************************************************
        'Everytime the user press a key then is kals the validation window
        '******************************************************************
        Private Sub Validate_Window(ByVal pFilter As String, ByVal pOwner As Control)

            ' The popup sits 1 pixel right of the box and 2 pixels below it, offset by the Y of
            ' the box's grandparent. For example, a box at (80,10), 20 high, with a grandparent at
            ' Y 30 gives Left 81 and Top 10+20+30+2 = 62.
            Dim vOffsetPoint As New System.Drawing.Point
            Dim vOwnerLocation As New System.Drawing.Point

            vOffsetPoint = pOwner.Location
            vOwnerLocation = pOwner.Parent.Parent.Location

            ' The Bcc box sits one container deeper, so its parent's location and its
            ' great-grandparent's Y are used instead.
            If pOwner.Name = "cBcc" Then
                vOffsetPoint = pOwner.Parent.Location
                vOwnerLocation = pOwner.Parent.Parent.Parent.Location
            End If

            Dim vValidationControl As Validate_Window = Nothing

            ' The popup is looked up by key in the form's own Controls. A wrong type or other
            ' error is treated as absent, and a new popup is created.
            Try
                vValidationControl = CType(Me.Controls.Item(gValidate_Window_ID), Validate_Window)
            Catch ex As Exception
                vValidationControl = Nothing
            End Try

            If vValidationControl Is Nothing Then
                vValidationControl = New Validate_Window
                vValidationControl.Visible = False
                vValidationControl.Name = gValidate_Window_ID
                vValidationControl.pFilter = pFilter
                vValidationControl.pSourceControlName = pOwner.Name
                vValidationControl.pOwner = pOwner
                vValidationControl.Location = vOffsetPoint
                vValidationControl.Left = vValidationControl.Left + 1
                vValidationControl.Top = vValidationControl.Top + pOwner.Size.Height + vOwnerLocation.Y + 2
                vValidationControl.Width = pOwner.Size.Width
                Me.Controls.Add(vValidationControl)
                vValidationControl.BringToFront()
            Else
                vValidationControl.pSourceControlName = pOwner.Name
                vValidationControl.pFilter = pFilter
                vValidationControl.pOwner = pOwner
                ' An existing popup is reused with the new filter and owner. It is moved and
                ' resized only when its computed Top differs, which happens when the user switches
                ' between boxes placed at different heights.
                If vValidationControl.Top <> (vOffsetPoint.Y + pOwner.Size.Height + vOwnerLocation.Y + 2) Then
                    vValidationControl.Location = vOffsetPoint
                    vValidationControl.Left = vValidationControl.Left + 1
                    vValidationControl.Top = vValidationControl.Top + pOwner.Size.Height + vOwnerLocation.Y + 2
                    vValidationControl.Width = pOwner.Size.Width
                End If
            End If
        End Sub

        '******************************************************************
        'Event is handled when a user press a key at the TO controll
        '******************************************************************
        Private Sub cTo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cTo.KeyDown

            Call Key_Handler(sender, e, RecipientType.MailTo)

        End Sub

        '******************************************************************
        'Event is handled when a user press a key at the CC controll
        '******************************************************************
        Private Sub cCc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cCc.KeyDown

            Call Key_Handler(sender, e, RecipientType.MailCc)

        End Sub

        '******************************************************************
        'Event is handled when a user press a key at the BCC controll
        '******************************************************************
        Private Sub cBcc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cBcc.KeyDown

            Call Key_Handler(sender, e, RecipientType.MailBcc)

        End Sub

        ''' <summary>
        ''' Returns the form's single suggestion popup, or Nothing when none is present or the keyed
        ''' control cannot be cast to Validate_Window.
        ''' </summary>
        Private Function Get_Validate_Window() As Validate_Window

            Dim vValidationControl As Validate_Window = Nothing

            Try
                vValidationControl = CType(Me.Controls.Item(gValidate_Window_ID), Validate_Window)
            Catch ex As Exception
                vValidationControl = Nothing
            End Try

            Return (vValidationControl)

        End Function

        Private Sub Key_Handler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs, ByVal pRecipientType As RecipientType)

            Dim vGotoAnotherControl As Boolean = False

            'Check if semi-colons is pressed
            If e.KeyCode = Keys.Return Or e.KeyCode = Keys.OemSemicolon Or e.KeyCode = Keys.Oemcomma Then

                Dim vValidationControl As Validate_Window = Get_Validate_Window()

                If vValidationControl Is Nothing = False Then

                    If vValidationControl.pChoisen = True Then

                        Dim vTextEdit As DevExpress.XtraEditors.TextEdit = CType(sender, DevExpress.XtraEditors.TextEdit)
                        Dim vText As String = vTextEdit.Text
                        Dim vFilter As String = Me.FormatFilter(vText)
                        vTextEdit.Text = vText
                        Dim vSplitt() As String = vFilter.Split(";"c)

                        If vSplitt.Length > 1 Then

                            Dim vRecList As String = ""
                            vSplitt(vSplitt.Length - 1) = vValidationControl.cList.Text

                            For Each vs As String In vSplitt

                                If vRecList = "" Then
                                    vRecList = vs
                                Else
                                    vRecList = vRecList + Chr(59) + vs
                                End If

                            Next

                            CType(sender, DevExpress.XtraEditors.TextEdit).Text = vRecList.Replace(Chr(13), "")
                        Else
                            CType(sender, DevExpress.XtraEditors.TextEdit).Text = vValidationControl.cList.Text.Replace(Chr(13), "")
                        End If

                        CType(sender, DevExpress.XtraEditors.TextEdit).Select(CType(sender, DevExpress.XtraEditors.TextEdit).Text.Length, 0)

                        ' Clearing pChoisen means the next Enter, comma or semicolon moves on
                        ' instead of committing again.
                        vValidationControl.pChoisen = False
                    Else
                        vGotoAnotherControl = True
                    End If
                Else
                    vGotoAnotherControl = True
                End If

                e.Handled = True

            End If

            'Semicolon shall remove the validation window
            If e.KeyCode = Keys.OemSemicolon Or e.KeyCode = Keys.Oemcomma Then
                ' Comma or semicolon without a pending choice removes the popup, ending the
                ' current suggestion.
                If vGotoAnotherControl = True Then
                    Try
                        Me.Controls.RemoveByKey(gValidate_Window_ID)
                    Catch ex As Exception
                    End Try
                End If
            End If

            'Enter shall go to another controll
            If e.KeyCode = Keys.Return Then

                ' On Enter the popup is checked again. If it is missing or hidden,
                ' AutoCompleteMany runs for the box that had focus.
                If vGotoAnotherControl = True Then
                    Call Go_To_Another_Control(pRecipientType)
                End If

                Dim vValidationControl As Validate_Window = Get_Validate_Window()

                If vValidationControl Is Nothing = False Then
                    If vValidationControl.Visible = False Then
                        Call AutoCompleteMany(CType(sender, DevExpress.XtraEditors.TextEdit), pRecipientType)
                    End If
                Else
                    Call AutoCompleteMany(CType(sender, DevExpress.XtraEditors.TextEdit), pRecipientType)
                End If

            End If


            'Down arrow shall change the position of the item into the listbox
            If e.KeyCode = Keys.Down Then

                Dim vValidationControl As Validate_Window = Get_Validate_Window()

                If vValidationControl Is Nothing = False Then

                    ' The arrow keys mark a choice as pending and move the list selection one
                    ' step. Down stops at the last item and Up stops at index 0.
                    vValidationControl.pChoisen = True

                    If vValidationControl.cList.Items.Count - 1 > vValidationControl.cList.SelectedIndex Then
                        vValidationControl.cList.SelectedIndex = vValidationControl.cList.SelectedIndex + 1
                    End If

                End If

                e.Handled = True
            End If

            If e.KeyCode = Keys.Up Then

                Dim vValidationControl As Validate_Window = Get_Validate_Window()

                If vValidationControl Is Nothing = False Then

                    vValidationControl.pChoisen = True

                    If vValidationControl.cList.SelectedIndex > 0 Then
                        vValidationControl.cList.SelectedIndex = vValidationControl.cList.SelectedIndex - 1
                    End If

                End If

                e.Handled = True
            End If

            If e.KeyCode = Keys.Escape Then
                ' Escape removes the popup and returns focus to the box. Nothing typed is changed.
                Me.Controls.RemoveByKey(gValidate_Window_ID)
                CType(sender, DevExpress.XtraEditors.TextEdit).Focus()
                e.Handled = True
            End If

        End Sub

        Private Shared Function FormatForSplit(ByRef vEnteredText As String) As String

            Dim vCharArray() As Char = {","c, ";"c, " "c}
            vEnteredText = vEnteredText.TrimEnd(vCharArray)
            vEnteredText = vEnteredText.Replace(";", ",")

            Dim vIsInsideQuotes As Boolean = False

            For n As Integer = 0 To vEnteredText.Length - 1

                Dim c As String = vEnteredText.Substring(n, 1)

                If c = Chr(34) Then
                    vIsInsideQuotes = Not vIsInsideQuotes
                Else

                    If c = "," Then
                        If vIsInsideQuotes = False Then
                            ' The Mid statement replaces only as many characters as the
                            ' replacement holds. So only the single comma at position n+1 is
                            ' changed, despite the length argument.
                            Mid(vEnteredText, n + 1, Integer.MaxValue) = ";"
                        End If
                    End If

                End If

            Next

            Return (vEnteredText)

        End Function

        Private Function IsValidAddress(ByVal pAddress As String) As Boolean

            Dim vAddressValid As Boolean = False

            Dim pattern As String = "[a-zA-Z0-9!#$%&'*+/=?^_`{|}~-]+(?:\.[a-zA-Z0-9!#$%&'*+/=?^_`{|}~-]+)*@(?:[a-zA-Z0-9](?:[a-zA-Z0-9-]*[a-zA-Z0-9])?\.)+[a-zA-Z0-9](?:[a-zA-Z0-9-]*[a-zA-Z0-9])?"
            Dim rgx As New Regex(pattern)

            If rgx.IsMatch(pAddress) Then
                vAddressValid = True
            End If

            Return vAddressValid

        End Function

#End Region

    End Class

End Namespace
