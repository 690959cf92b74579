' Loads a stored mail message into the Message form and adapts the form to the mode it was opened
' in: new, open, reply, reply all, forward, forward file or failed. LoadData reads the message
' content and recipients. It then sets shared fields such as gToRows, gSubject, gMessageHTML,
' Subject and gSenderEmail, and may change gMailMessageModes itself. Message_Load then localizes
' captions and runs InitControls and InitToolbar, which read those same fields and mode. So
' LoadData's results only reach the editors and toolbar if it runs before the Load event.
' FormClosing offers to save an unsent message as a draft.
Imports System.IO
Imports Braletix.Common.Data
Imports DevExpress.XtraEditors
Imports Braletix.Win.Localization

Namespace Common.Mail

    Partial Public Class Message
        Inherits Braletix.Win.Forms.afForm

#Region "Private methods"
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        '''     Loads the data.
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Private Sub LoadData()
            ' IsFile is true only in ForwardFile mode, so the same procedure is asked for a file
            ' rather than a message and gMessageRef names that file. Only row 0 of the first table
            ' is used; an empty result raises an exception here, before any field is set.
            Dim aContentCall As afProcedureCall = New afProcedureCall("sstp_Mail_Messages_GetMessageContent")
            aContentCall.Parameters.Add("MessageRef", gMessageRef)
            aContentCall.Parameters.Add("IsFile", gMailMessageModes = MailMessageModes.ForwardFile)
            Dim aTable As DataTable = afAccessLayer.ExecProcedure(aContentCall).Tables(0)
            Dim aDataRow As DataRow = aTable.Rows(0)

            ' Recipients are fetched only for message modes. In ForwardFile mode the reference is
            ' kept as gForwardFileRef, and gToRows, gCcRows and gBccRows keep whatever they held
            ' before.
            If gMailMessageModes <> MailMessageModes.ForwardFile Then
                Dim aRecipientsCall As New afProcedureCall("sstp_Mail_Messages_GetMessageRecipients")
                aRecipientsCall.Parameters.Add("MessageRef", gMessageRef)
                Dim aTable1 As DataTable = afAccessLayer.ExecProcedure(aRecipientsCall).Tables(0)

                ' Splits the single recipients table by its Type column into three row arrays. A
                ' row whose Type is none of To, Cc or Bcc lands in no array.
                gToRows = aTable1.Select("Type='To'")
                gCcRows = aTable1.Select("Type='Cc'")
                gBccRows = aTable1.Select("Type='Bcc'")
            Else
                gForwardFileRef = gMessageRef
            End If

            ' A null or non-convertible Priority value raises an exception, and any such failure
            ' falls back to Normal so loading continues.
            Try
                _MessageInfo._Priority = aDataRow("Priority")
            Catch ex As Exception
                _MessageInfo._Priority = Priority.Normal
            End Try

            SetPriority()

            ' Appends to what gMessageHTML already held. Forward, Reply and ReplyAll below replace
            ' it with the quoted header followed by the original body.
            gMessageHTML += aDataRow("TextHtml").ToString()
            gCreated = aDataRow("Created").ToString()
            gSubject = aDataRow("Subject").ToString()
            gMessagContentDataRow = aDataRow

            Select Case gMailMessageModes
                Case MailMessageModes.Forward
                    Subject = PrefixSubject(gSubject, True)
                    ' Forward copies no recipients. It only sets the FW subject and places the
                    ' header from GetReplySection above the original HTML.
                    gMessageHTML = GetReplySection(gCreated, gSubject, gToRows, aDataRow, gCcRows) & aDataRow("TextHtml").ToString()
                Case MailMessageModes.Failed
                    ' A failed message gets its original To, Cc and Bcc, unchanged subject and
                    ' read-receipt flag restored so it can be sent again. The Resend button is
                    ' hidden.
                    MailTo(gToRows)
                    Cc(gCcRows, True)
                    Bcc(gBccRows)
                    Subject = gSubject
                    cResend.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    Me.cReadReceiptCbx.Checked = CType(aDataRow("ReadReceipt"), Boolean)
                Case MailMessageModes.Open
                    ' Only Open mode takes the sender from the stored row. Message_Load later puts
                    ' gSenderEmail.Email into cSenderEmail, and InitControls shows the sender in
                    ' cFrom.
                    gSenderEmail = New NameEmail(aDataRow("FromName").ToString(), aDataRow("FromEmail").ToString(), RecipientType.MailFrom)

                    MailTo(gToRows)
                    Cc(gCcRows, False)
                    Bcc(gBccRows)
                    Subject = gSubject
                    ' A draft is switched to Forward mode with gDraft set, but only after this
                    ' Select has already chosen the Open branch, so its body is not quoted.
                    ' InitControls and InitToolbar then take their Forward branches, where gDraft
                    ' loads the stored attachments as opened files and keeps the subject without
                    ' an FW prefix.
                    If aDataRow("Type").ToString() = "Draft" Then
                        gMailMessageModes = MailMessageModes.Forward
                        gDraft = True
                    ElseIf aDataRow("Type").ToString() = "Failed" Then
                        cForward.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                        cReply.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                        cReplyAll.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                        cDeleteBtn.Visibility = DevExpress.XtraBars.BarItemVisibility.Never

                        Me.cTo.Properties.ReadOnly = True
                        Me.cCc.Properties.ReadOnly = True
                        Me.cFrom.Properties.ReadOnly = True
                        Me.cSubject.Properties.ReadOnly = True
                        Me.cReadReceiptCbx.Properties.ReadOnly = True
                    Else
                        ' Any other stored type, such as a received or sent message, hides Resend
                        ' and makes the header fields read-only.
                        cResend.Visibility = DevExpress.XtraBars.BarItemVisibility.Never

                        Me.cTo.Properties.ReadOnly = True
                        Me.cCc.Properties.ReadOnly = True
                        Me.cFrom.Properties.ReadOnly = True
                        Me.cSubject.Properties.ReadOnly = True
                        Me.cReadReceiptCbx.Properties.ReadOnly = True
                    End If

                    Me.cReadReceiptCbx.Checked = CType(aDataRow("ReadReceipt"), Boolean)
                Case MailMessageModes.Reply
                    ' Reply passes the whole content row to NewMailTo and sets an RE subject. The
                    ' body is quoted the same way as in Forward.
                    NewMailTo(aDataRow)
                    Subject = PrefixSubject(gSubject, False)
                    gMessageHTML = GetReplySection(gCreated, gSubject, gToRows, aDataRow, gCcRows) & aDataRow("TextHtml").ToString()
                Case MailMessageModes.ReplyAll
                    NewMailTo(aDataRow)
                    ' Reply all turns both the original To and Cc rows into Cc recipients.
                    Cc(gToRows, True)
                    Cc(gCcRows, True)
                    Subject = PrefixSubject(gSubject, False)
                    gMessageHTML = GetReplySection(gCreated, gSubject, gToRows, aDataRow, gCcRows) & aDataRow("TextHtml").ToString()
                Case MailMessageModes.ForwardFile
                    ' A forwarded file has no stored subject, so a fixed subject is used.
                    Subject = "Forwarding file"
            End Select
            ' Runs for every mode, including ForwardFile, so the content row must always carry a
            ' FromEmail column.
            CheckIfPersonsExists(aDataRow("FromEmail").ToString())
        End Sub

        ''' <summary>
        ''' Probes for a view by selecting only PrimKey with the filter 1=2, which matches no rows.
        ''' Success means the view could be queried with that column. Any exception, whatever its
        ''' cause, returns False.
        ''' </summary>
        Private Function DBObjectExists(ByVal pDBObject As String) As Boolean
            Try
                Dim aData As DataTable
                Dim aRecSource As New afRecordSource(pDBObject)
                aRecSource.SelectColumns.Add("PrimKey")
                aRecSource.FilterString = "1=2"
                aData = afAccessLayer.GetData(aRecSource)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Shows the Open Person button only when a person whose Login equals the sender address is
        ''' found. The first match's PersonId goes to gPersonId. A missing view, no match or any
        ''' error hides the button.
        ''' </summary>
        Private Sub CheckIfPersonsExists(ByVal pFromEmail As String)
            Try
                If DBObjectExists("atbv_CRM_Persons") = True Then
                    Dim arecSourcePerson As New afRecordSource("atbv_CRM_Persons")
                    arecSourcePerson.SelectColumns.Add("PersonId")
                    ' Single quotes in the address are doubled for the SQL literal, so O'Neil
                    ' becomes O''Neil and the quote stays inside the string.
                    arecSourcePerson.WhereClause = "Login='" + pFromEmail.Replace("'", "''") + "'"
                    Dim adataTablePerson As DataTable = afAccessLayer.GetData(arecSourcePerson)
                    If adataTablePerson.Rows.Count = 0 Then
                        cOpenPerson.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    Else
                        gPersonId = adataTablePerson.Rows(0).Item("PersonId").ToString
                    End If
                Else
                    cOpenPerson.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                End If
            Catch ex As Exception
                cOpenPerson.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
            End Try
        End Sub

        ''' <summary>
        ''' Builds the HTML header block quoted above an original body. It holds From with the
        ''' creation time, To, an optional Cc row and Subject, all in an 8pt Verdana table. The
        ''' method is Shared and uses only its arguments. With no declared return type it returns
        ''' Object holding the string.
        ''' </summary>
        Public Shared Function GetReplySection(ByVal pCreated As Date,
                                               ByVal pSubject As String,
                                               ByVal pToDataRows() As DataRow,
                                               ByVal pFromDataRow As DataRow,
                                               ByVal pCcDataRows() As DataRow)

            ' The sender is formatted through NameEmail and then HTML-encoded, so any angle
            ' brackets in that text show literally instead of being read as tags.
            Dim aSenderEmail As String = New NameEmail(pFromDataRow("FromName").ToString(), pFromDataRow("FromEmail").ToString(), RecipientType.MailFrom).ToString()
            aSenderEmail = System.Net.WebUtility.HtmlEncode(aSenderEmail)

            Dim aRec As NameEmail
            Dim aSenderTo As String = String.Empty
            Dim aCtr As Integer = 0
            For Each aDataRow As DataRow In pToDataRows
                ' Writes a comma separator before every entry except the first. With To rows A and
                ' B the result is "A, B".
                If aCtr > 0 Then aSenderTo = aSenderTo & ", "
                If aDataRow("Name") <> aDataRow("Email") Then
                    aRec = New NameEmail(aDataRow("Name"), aDataRow("Email"), RecipientType.MailTo)
                    aSenderTo = aSenderTo & System.Net.WebUtility.HtmlEncode(aRec.ToString())
                Else
                    aSenderTo = aSenderTo & "&lt;" & System.Net.WebUtility.HtmlEncode(aDataRow("Email").ToString()) & "&gt;"
                End If
                aCtr = aCtr + 1
            Next

            Dim aReciver As String = String.Empty
            aCtr = 0
            For Each aDataRow As DataRow In pCcDataRows
                If aCtr > 0 Then aReciver = aReciver & ", "
                If aDataRow("Name") <> aDataRow("Email") Then
                    aRec = New NameEmail(aDataRow("Name").ToString(), aDataRow("Email"), RecipientType.MailCc)
                    aReciver = aReciver & " " & System.Net.WebUtility.HtmlEncode(aRec.ToString())
                Else
                    aReciver = aReciver & "&lt;" & System.Net.WebUtility.HtmlEncode(aDataRow("Email").ToString()) & "&gt;"
                End If
                aCtr = aCtr + 1
            Next

            ' ToLocalTime shifts the stored time to the local zone. DateTime treats an unspecified
            ' kind as UTC here. The format gives the day without a leading zero, the abbreviated
            ' month, the year and the 24-hour time.
            Dim aText As String = "<DIV style='font: 8pt Verdana'><BR><BR></DIV>" & _
                                  "<TABLE style='FONT: 8pt Verdana,Arial' cellSpacing=0 cellPadding=0 width=100% border=0><TR vAlign=top bgColor=#c0c0c0 height=15><TD><B>From:</B></TD><TD>" _
                                  + aSenderEmail _
                                  + " (" + pCreated.ToLocalTime.ToString("d. MMM. yyyy HH:mm") + ")" _
                                  + "</TD></TR><TR><TD vAlign=top width=70><B>To:</B></TD><TD width=430>" & aSenderTo & "</TD></TR>"
            ' The To row is always written, even when empty. The Cc row is added only when at
            ' least one Cc entry exists.
            If aReciver <> "" Then aText = aText & "<TR><TD vAlign=top width=70><B>Cc:</B></TD><TD width=430>" & aReciver & "</TD></TR>"
            aText = aText & "<TR><TD vAlign=top><B>Subject:</B></TD><TD>" & System.Net.WebUtility.HtmlEncode(pSubject) & "</TD></TR><TR><TD style='FONT-SIZE:2pt; HEIGHT:2px' bgColor=#c0c0c0 colSpan=2></TD></TR></TABLE><BR>"

            Return aText

        End Function

        ''' <summary>
        ''' Prompts only when Save as Draft is visible, the message was not sent and
        ''' gShowSaveToDraft is set. Open mode hides that button, so opened messages never prompt.
        ''' Yes saves, No closes without saving, and Cancel keeps the form open.
        ''' </summary>
        Private Sub Message_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
            If Me.cSaveAsDraft.Visibility = DevExpress.XtraBars.BarItemVisibility.Always And
                Not gSend And
                gShowSaveToDraft Then
                Select Case DevExpress.XtraEditors.XtraMessageBox.Show(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_MessageSaveTheMessage),
                                                            VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_SaveAsDraft),
                                                            System.Windows.Forms.MessageBoxButtons.YesNoCancel,
                                                            System.Windows.Forms.MessageBoxIcon.Question)

                    Case System.Windows.Forms.DialogResult.Yes
                        SaveMessageToDraft(False, False)
                    Case System.Windows.Forms.DialogResult.No
                        ' do nothing.
                    Case System.Windows.Forms.DialogResult.Cancel
                        e.Cancel = True
                End Select

            End If
        End Sub

        ''' <summary>
        ''' Window properties are saved after the form has actually closed, so a cancelled close
        ''' saves nothing.
        ''' </summary>
        Private Sub Message_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
            SaveMainWindowProperties()
        End Sub

        ''' <summary>
        ''' Sets every caption from the active localizer. Message_Load calls it first, so the
        ''' captions are in place before controls are filled.
        ''' </summary>
        Private Sub Localization()
            Me.cBccLabel.Text = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_Bcc)
            Me.cFromlabel.Text = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_From)
            Me.cReadReceiptCbx.Properties.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_ReadReceipt)
            Me.LabelControl1.Text = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_Cc)
            Me.cToButton.Text = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_ToBtn)
            Me.cSubjectLabel.Text = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_Subject)
            Me.cSend.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_Send)
            Me.cSaveAsDraft.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_SaveAsDraft)
            Me.cAttachFile.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_AttachFile)
            Me.cPrint.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_Print)
            Me.cInsertSignature.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_InsertSignature)
            Me.cReply.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_Reply)
            Me.cReplyAll.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_ReplyAll)
            Me.cForward.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_Forward)
            Me.BarSubItem1.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_Insert)
            Me.cInsertFile.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_File)
            Me.cEditSignature.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_EditSignature)
            Me.cSenderLabel.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_SenderEmail)
            Me.cOpenPerson.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_ViewPerson)
            Me.cDeleteBtn.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_Delete)
            Me.Name = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_Message)
            Me.Text = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_Message)
            Me.cPriorityHight.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_PriorityHigh)
            Me.cPriorityNormal.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_PriorityNormal)
            Me.cPriorityLow.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_PriorityLow)
            ' Shows the message's own priority (Normal unless LoadData read another) in the new captions.
            SetPriority()
        End Sub

        Private Sub Message_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Localization()
            ' Gives the HTML control a blank document when it has none yet.
            If Me.cMessageHTML.Document Is Nothing Then Me.cMessageHTML.Navigate("about:blank")
            ' Grows the top panel by 30 pixels before the saved window settings are loaded.
            cTopPanel.Height = cTopPanel.Height + 30
            LoadMainWindowSettings()

            ' Attachments handed to the form come first, then InitControls may add stored ones.
            ' The sender list is refreshed before the sender address is assigned.
            AddAttachments()
            InitControls()
            InitToolbar()
            Me.sviw_Mail_GetSenderEmailAddresses.RefreshDataSource()

            Me.cSenderEmail.EditValue = gSenderEmail.Email

            Me.cTo.Focus()
        End Sub

        ''' <summary>
        ''' Every mode except Open hides Forward, Reply, Reply all, Delete and Resend. Open instead
        ''' hides the composing tools and sender picker and disables the To button, keeping the
        ''' buttons LoadData left visible. A draft arrives here as Forward.
        ''' </summary>
        Private Sub InitToolbar()
            Select Case gMailMessageModes
                Case MailMessageModes.NewMail
                    cForward.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    cReply.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    cReplyAll.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    cDeleteBtn.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    cResend.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                Case MailMessageModes.Failed
                    cForward.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    cReply.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    cReplyAll.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    cDeleteBtn.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    cResend.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                Case MailMessageModes.Open
                    cSend.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    cSaveAsDraft.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    cInsertSignature.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    cEditSignature.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    cAttachFile.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    cSenderEmail.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    cSenderLabel.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    cToButton.Enabled = False
                Case MailMessageModes.ReplyAll
                    cForward.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    cReply.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    cReplyAll.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    cDeleteBtn.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    cResend.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                Case MailMessageModes.Reply
                    cForward.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    cReply.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    cReplyAll.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    cDeleteBtn.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    cResend.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                Case MailMessageModes.Forward
                    cForward.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    cReply.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    cReplyAll.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    cDeleteBtn.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    cResend.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                Case MailMessageModes.ForwardFile
                    cForward.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    cReply.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    cReplyAll.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    cDeleteBtn.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    cResend.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
            End Select
        End Sub

        ''' <summary>
        ''' Copies the sender, the To, Cc and Bcc lists and the subject into the editors. Then, per
        ''' mode, it chooses From or Bcc visibility and which attachments to load. Any exception
        ''' goes to CR3.HandleException instead of escaping from Load.
        ''' </summary>
        Private Sub InitControls()
            Try
                Me.cFrom.EditValue = gSenderEmail.ToString
                Me.cTo.EditValue = Recipients.GetList(RecipientType.MailTo).ToString
                Me.cCc.EditValue = Recipients.GetList(RecipientType.MailCc).ToString
                Me.cBcc.EditValue = Recipients.GetList(RecipientType.MailBcc).ToString
                Me.cSubject.EditValue = Subject

                Select Case gMailMessageModes
                    Case MailMessageModes.NewMail
                        SetFromVisible(False)
                    Case MailMessageModes.Failed
                        SetFromVisible(False)
                        ' A failed message reloads its stored files with pOpen False, the same
                        ' form used when forwarding.
                        AddAttchmentsFileStore(False)
                    Case MailMessageModes.Forward
                        SetFromVisible(False)
                        If gDraft Then
                            AddAttchmentsFileStore(True)
                            Me.cSubject.EditValue = Subject
                        Else
                            AddAttchmentsFileStore(False)
                            ' Subject already holds the FW prefix from LoadData, and prefixing
                            ' again leaves it unchanged. For example, "FW: Hello" splits into "FW"
                            ' and " Hello", "FW" has two letters, and the result is again "FW:
                            ' Hello".
                            Me.cSubject.EditValue = PrefixSubject(Subject, True)
                        End If

                    Case MailMessageModes.ForwardFile
                        SetFromVisible(False)
                        ' ForwardFile attaches the file itself instead of reading the message file
                        ' store.
                        AddFileAsAttachment()
                    Case MailMessageModes.Open
                        AddAttchmentsFileStore(True)
                        SetFromVisible(True)
                    Case MailMessageModes.Reply
                        SetFromVisible(False)
                        ' The reply prefix is applied again for the same reason as in Forward.
                        ' "RE: Hi" stays "RE: Hi".
                        Me.cSubject.EditValue = PrefixSubject(Subject, False)
                    Case MailMessageModes.ReplyAll
                        SetFromVisible(False)
                        Me.cSubject.EditValue = PrefixSubject(Subject, False)
                End Select

            Catch ex As Exception
                CR3.HandleException(ex)
            End Try
        End Sub

        Private Sub MoveWindow()
            ' Shifts the form 30 pixels right and down from its current position.
            Me.Top = Me.Top + 30
            Me.Left = Me.Left + 30
        End Sub

        ''' <summary>
        ''' Treats any two-character text before the first colon as an existing prefix. It drops the
        ''' first three characters and trims the start. For a reply, "Re: Hi" becomes "RE: Hi" and
        ''' "AW: Hi" becomes "RE: Hi". "Meeting: notes" has a seven-letter first part and becomes
        ''' "RE: Meeting: notes". A subject without a colon, including an empty one, just gets "RE:
        ''' " or "FW: " prepended. The return type is undeclared, so the string comes back as
        ''' Object.
        ''' </summary>
        Private Function PrefixSubject(ByVal pSubject As String, ByVal pForward As Boolean)
            Dim aSubject As String = Nothing
            Dim aMessageSplit As Array = pSubject.Split(":"c)
            Dim aMessageFromPre As String = Nothing

            If aMessageSplit.Length > 1 Then
                aMessageFromPre = aMessageSplit.GetValue(0)
                If aMessageFromPre.Length = 2 Then
                    If pForward Then
                        aSubject = "FW: " & pSubject.Substring(3).TrimStart()
                    Else
                        aSubject = "RE: " & pSubject.Substring(3).TrimStart()
                    End If
                Else
                    If pForward Then
                        aSubject = "FW: " & pSubject.TrimStart()
                    Else
                        aSubject = "RE: " & pSubject.TrimStart()
                    End If
                End If
            Else
                If pForward Then
                    aSubject = "FW: " & pSubject.TrimStart()
                Else
                    aSubject = "RE: " & pSubject.TrimStart()
                End If
            End If

            Return aSubject
        End Function

        ''' <summary>
        ''' From and Bcc are shown alternately: true shows From and hides Bcc, and false does the
        ''' reverse. Only Open mode passes true.
        ''' </summary>
        Private Sub SetFromVisible(ByVal pVisible As Boolean)
            Me.cFrom.Visible = pVisible
            Me.cFromlabel.Visible = pVisible
            Me.cBcc.Visible = Not pVisible
            Me.cBccLabel.Visible = Not pVisible
        End Sub

        Private Sub AddAttachments()
            ' A form opened without attachments has Attachments set to Nothing, and nothing is
            ' added.
            If Not Attachments Is Nothing Then
                For Each aAttachment As Attachment In Attachments
                    Me.AddFileToPanel(aAttachment)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Loads the message's stored files, oldest first by Created. pOpen True, used for opened
        ''' messages and drafts, builds each attachment from its file name and key. False, used for
        ''' forwarding and failed messages, also passes the view name so the file is read from that
        ''' view.
        ''' </summary>
        Private Sub AddAttchmentsFileStore(ByVal pOpen As Boolean)
            Dim aRecSource As New afRecordSource()
            aRecSource.ViewName = "stbv_Mail_MessagesFiles"

            aRecSource.SelectColumns.Add(New Columns.afSelectColumn("FileName"))
            aRecSource.SelectColumns.Add(New Columns.afSelectColumn("PrimKey"))
            aRecSource.SelectColumns.Add(New Columns.afSelectColumn("FileRef"))

            ' gMessageRef is placed inside quotes in the where clause, so the reference is
            ' compared as a string literal.
            aRecSource.WhereClause = "MessageRef = '" & gMessageRef & "'"
            aRecSource.OrderByColumns.Add("Created")

            Dim aData As DataTable = afAccessLayer.GetData(aRecSource)

            For Each aDataRow As DataRow In aData.Rows
                If pOpen Then
                    Me.AddFileToPanel(New Attachment(aDataRow("FileName").ToString(), aDataRow("PrimKey").ToString(), True))
                Else
                    Me.AddFileToPanel(New Attachment(aDataRow("FileName").ToString(), "stbv_Mail_MessagesFiles", aDataRow("PrimKey").ToString()))
                End If
            Next
        End Sub

#End Region

    End Class

End Namespace
