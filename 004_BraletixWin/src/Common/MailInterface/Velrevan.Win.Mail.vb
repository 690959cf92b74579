Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraNavBar
Imports Braletix.Common
Imports Braletix.Common.Data
Imports Braletix.Win.Common
Imports Braletix.Win.Controls
Imports Braletix.Win.Forms
Imports Braletix.Win.Localization
Imports System.Data
Imports System.Drawing.Imaging
Imports System.ComponentModel
Imports System.Windows.Forms.VisualStyles
Imports System.Net.Mail
Imports System.Text.RegularExpressions

Namespace Common.MailInterface
''' <summary>
''' Mail message window that shows one Braletix.Common.Mail.Message in address, subject and HTML
''' editor controls and writes edits back to that same object. The message Type decides which
''' toolbar items are set to Always and whether the fields and body can be edited. Typing in a
''' recipient box raises events that store a filter. A timer then starts a background worker that
''' queries contacts and fills a pop-up list. Choosing an entry from that list replaces the last
''' semicolon-separated address in the box.
''' </summary>
Public Class MessageWindow : Inherits Braletix.Win.Forms.afForm
#Region " Form Variables "
    ''' <summary>
    ''' The message being shown. Controls are loaded from it in the constructor, and the handlers
    ''' below write subject, sender, reply-to, priority, read receipt, attachments and, on send or
    ''' save, the HTML body straight back into it.
    ''' </summary>
    Private WithEvents gMessageBody As Braletix.Common.Mail.Message
#End Region
#Region " Constructor "
    ''' <summary>
    ''' Localization runs before data binding so that SetPriority can build its caption from the
    ''' already localized High, Normal and Low captions. gMessageBody must be set before SetPriority
    ''' and Assing_Data_To_Controls, because both read it; passing Nothing fails here.
    ''' </summary>
    Public Sub New(ByVal pMessage As Braletix.Common.Mail.Message)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Localization()

        ' Adds the hidden suggestion list to the form before any address control can raise its
        ' show event.
        Add_Intelisience()

        Me.gMessageBody = pMessage

        ' SetPriority reads gMessageBody.Priority, so it has to follow the assignment above;
        ' Assing_Data_To_Controls calls it again after binding.
        SetPriority()

        Assing_Data_To_Controls()
    End Sub
#End Region
#Region "Data to window"

    ''' <summary>
    ''' Pushes every part of the message into the controls, then configures the toolbar from the
    ''' message Type. The body is not loaded here; it arrives later through the about:blank
    ''' navigation and its DocumentCompleted handler.
    ''' </summary>
    Private Sub Assing_Data_To_Controls()
        Me.cSubject._Value = Me.gMessageBody.Subject

        Me.cFrom._Address = Me.gMessageBody.From
        Me.cReplyTo._Address = Me.gMessageBody.Reply_To

        ' Each address control gets references to all three recipient lists, with _CollectionType
        ' naming the list it edits; Refresh_Recipients then reloads all three whenever any one of
        ' them raises its event.
        Me.cTo.gTo = Me.gMessageBody.ToRecipients
        Me.cTo.gCc = Me.gMessageBody.CcRecipients
        Me.cTo.gBcc = Me.gMessageBody.BccRecipients
        Me.cTo._CollectionType = "To"

        Me.cCc.gTo = Me.gMessageBody.ToRecipients
        Me.cCc.gCc = Me.gMessageBody.CcRecipients
        Me.cCc.gBcc = Me.gMessageBody.BccRecipients
        Me.cCc._CollectionType = "Cc"

        Me.cBcc.gTo = Me.gMessageBody.ToRecipients
        Me.cBcc.gCc = Me.gMessageBody.CcRecipients
        Me.cBcc.gBcc = Me.gMessageBody.BccRecipients
        Me.cBcc._CollectionType = "Bcc"

        ' The check state is copied from the message; later toggles write back through
        ' cButton_ReadReceipt_CheckedChanged.
        Me.cButton_ReadReceipt.Checked = gMessageBody.ReadReceipt

        ' Navigating to about:blank raises cMessageHTML_DocumentCompleted, which only for this URL
        ' injects the stylesheet, sets editability and loads gMessageBody.Body; the body is
        ' therefore filled asynchronously, after this method returns.
        Me.cMessageHTML.Navigate("about:blank")

        ' Rebuilds the attachment panel and shows it only when the message has attachments.
        Attachment_List_Formed()

        ' IsReadOnly returns False only for Draft, Outbox, Sent, WasDraft and WasSent, the same
        ' types as the first Case below, so editable fields always come with the composing
        ' buttons.
        Me.cSubject._SetReadOnly = IsReadOnly()
        Me.cFrom._SetReadOnly = IsReadOnly()
        Me.cReplyTo._SetReadOnly = IsReadOnly()
        Me.cTo._SetReadOnly = IsReadOnly()
        Me.cCc._SetReadOnly = IsReadOnly()
        Me.cBcc._SetReadOnly = IsReadOnly()

        ' Reply-To and Bcc rows start unchecked, and the CheckedChanged handlers hide their
        ' controls; the editable branch below turns Bcc back on.
        Me.cVisibleReplyTo.Checked = False
        Me.cVisibleBcc.Checked = False

        SetPriority()

        ' Editable types get Send, Save, Attach, Insert Signature, Priority and Read Receipt set
        ' to Always. Inbox and WasInbox get Reply, Reply All, Forward, Print and Delete. Every
        ' other type gets no item set to Always.
        Select Case gMessageBody.Type
            Case Braletix.Common.Mail.Type.Draft, Braletix.Common.Mail.Type.Outbox, Braletix.Common.Mail.Type.Sent, Braletix.Common.Mail.Type.WasDraft, Braletix.Common.Mail.Type.WasSent
                cButton_Send.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                cButton_Save.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                cButton_Attachment.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                cButton_InsertSignature.Visibility = DevExpress.XtraBars.BarItemVisibility.Always

                cButton_Reply.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInRuntime
                cButton_ReplyAll.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInRuntime
                cButton_Forward.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInRuntime
                cButton_Print.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInRuntime
                ' Within the editable types, Delete is set to Always only for Sent messages.
                If gMessageBody.Type = Braletix.Common.Mail.Type.Sent Then
                    cButton_Delete.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                Else
                    cButton_Delete.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInRuntime
                End If
                cButton_Priority.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                cBarItem_EditSignature.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInRuntime
                cButton_ReadReceipt.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                cButton_Resend.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInRuntime
                ' For composed messages the From row is hidden and the Bcc row shown; the Inbox
                ' branch leaves both checks as they were set above or by the designer.
                cVisibleFrom.Checked = False
                cVisibleBcc.Checked = True
            Case Braletix.Common.Mail.Type.Inbox, Braletix.Common.Mail.Type.WasInbox
                cButton_Send.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInRuntime
                cButton_Save.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInRuntime
                cButton_Attachment.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInRuntime
                cButton_InsertSignature.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInRuntime

                cButton_Reply.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                cButton_ReplyAll.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                cButton_Forward.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                cButton_Print.Visibility = DevExpress.XtraBars.BarItemVisibility.Always

                cButton_Delete.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                cButton_Priority.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInRuntime
                cBarItem_EditSignature.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInRuntime
                cButton_ReadReceipt.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInRuntime
            ' Any other type also counts as read-only in IsReadOnly, so these messages can only be
            ' viewed.
            Case Else
                cButton_Send.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInRuntime
                cButton_Save.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInRuntime
                cButton_Attachment.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInRuntime
                cButton_InsertSignature.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInRuntime

                cButton_Reply.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInRuntime
                cButton_ReplyAll.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInRuntime
                cButton_Forward.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInRuntime
                cButton_Print.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInRuntime

                cButton_Delete.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInRuntime
                cButton_Priority.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInRuntime
                cBarItem_EditSignature.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInRuntime
                cButton_ReadReceipt.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInRuntime
        End Select

    End Sub

    ''' <summary>
    ''' Every caption comes from the active localizer. The three priority captions set here are
    ''' reused by SetPriority, which is why this runs first in the constructor.
    ''' </summary>
    Private Sub Localization()
        Me.cBcc._Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_Bcc)
        Me.cFrom._Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_From)
        Me.cButton_ReadReceipt.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_ReadReceipt)
        Me.cCc._Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_Cc)
        Me.cTo._Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_To)
        Me.cReplyTo._Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_ReplyTo)
        Me.cSubject._Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_Subject)
        Me.cButton_Send.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_Send)
        Me.cButton_Save.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_SaveAsDraft)
        Me.cButton_Attachment.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_AttachFile)
        Me.cButton_Print.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_Print)
        Me.cButton_InsertSignature.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_InsertSignature)
        Me.cButton_Reply.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_Reply)
        Me.cButton_ReplyAll.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_ReplyAll)
        Me.cButton_Forward.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_Forward)
        Me.cBarItem_EditSignature.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_EditSignature)
        Me.cButton_Delete.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_Delete)
        Me.cButton_PriorityHigh.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_PriorityHigh)
        Me.cButton_PriorityNormal.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_PriorityNormal)
        Me.cButton_PriorityLow.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_PriorityLow)
    End Sub

#End Region
#Region "Text format editing"
    '------------------------------------- SET BOLD STYLE --------------------------------
    Private Sub cButtonBold_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
                    Handles cButtonBold.Click
        ' ExecCommand applies to the current selection in the editable document. Focus then
        ' returns the caret to the browser, and cMessageHTML_GotFocus passes it on to the body, so
        ' typing continues where it left off after a toolbar click.
        cMessageHTML.Document.ExecCommand("bold", False, Nothing)
        cMessageHTML.Focus()
    End Sub

    '------------------------- SET ITALIC STYLE --------------------------
    Private Sub cButtonItalic_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
                    Handles cButtonItalic.Click
        ' Same pattern as bold: apply to the selection, then return focus to the editor.
        cMessageHTML.Document.ExecCommand("italic", False, Nothing)
        cMessageHTML.Focus()
    End Sub

    '-------------------------- SET UNDERLINE STYLE ---------------------------
    Private Sub cButtonUndeline_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
                    Handles cButtonUndeline.Click
        ' Same pattern as bold: apply to the selection, then return focus to the editor.
        cMessageHTML.Document.ExecCommand("underline", False, Nothing)
        cMessageHTML.Focus()
    End Sub

#End Region
#Region "Insert and set Image"
    '----------------------- INSERT IMAGE -------------------------------
    Private Sub cButtonAddImage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cButtonAddImage.Click
        ' The chosen file path is passed as the image source to InsertImage at the caret; when the
        ' dialog is cancelled nothing is inserted, but focus still returns to the editor.
        Dim fd As New System.Windows.Forms.OpenFileDialog
        Dim dr As DialogResult

        dr = fd.ShowDialog

        If (dr = DialogResult.OK) Then
            Me.cMessageHTML.Document.ExecCommand("InsertImage", False, fd.FileName)
        End If
        cMessageHTML.Focus()
    End Sub


    '------------------------ SET TEXT COLOR--------------------------------
    Private Sub cButtonColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cButtonColor.Click
        ' ColorTranslator.ToOle turns the chosen color into the OLE integer that the ForeColor
        ' command takes, with red in the low byte; for example pure red (255, 0, 0) becomes 255
        ' and pure blue becomes 16711680.
        Dim fd As ColorDialog = New ColorDialog()
        Dim dr As DialogResult
        dr = fd.ShowDialog
        If (dr = DialogResult.OK) Then
            Me.cMessageHTML.Document.ExecCommand("ForeColor", False, ColorTranslator.ToOle(fd.Color))
        End If
        cMessageHTML.Focus()
    End Sub
#End Region
#Region "cMessageHTML events - navigate"

    ''' <summary>
    ''' DocumentCompleted fires after each finished navigation, but only the about:blank page
    ''' started in Assing_Data_To_Controls is set up. The Navigating handler cancels every other
    ''' URL, so this setup normally runs once per window.
    ''' </summary>
    Private Sub cMessageHTML_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles cMessageHTML.DocumentCompleted
        Dim myWebBrowser As System.Windows.Forms.WebBrowser = CType(sender, System.Windows.Forms.WebBrowser)
        Dim dom As onlyconnect.IHTMLDocument2

        'Get the HTML Document from the webbrowser control
        dom = myWebBrowser.Document.DomDocument

        'Only the blank start page gets the style sheet and the message body


        If dom.GetURL = "about:blank" Then


            'THIS CODE WILL APPEND A STYLESHEET AS A DOM OBJECT USING VB.NET CODE


            'Create a stylesheet
            Dim stylesheet As onlyconnect.IHTMLStyleSheet = dom.CreateStyleSheet("", 0)


            'Add new style rules 
            stylesheet.AddRule("BODY", "FONT: 10pt Verdana;", 0)
            ' Heading styles set bold Tahoma at 14, 12 and 10 points with a small bottom margin,
            ' so headings in the message body look the same on every message.
            stylesheet.AddRule("H2", "FONT-WEIGHT: bold; FONT-SIZE: 14pt; MARGIN-BOTTOM: 2px; FONT-FAMILY: Tahoma", 0)
            stylesheet.AddRule("H3", "FONT-WEIGHT: bold; FONT-SIZE: 12pt; MARGIN-BOTTOM: 2px; FONT-FAMILY: Tahoma", 0)
            stylesheet.AddRule("H4", "FONT-WEIGHT: bold; FONT-SIZE: 10pt; MARGIN-BOTTOM: 2px; FONT-FAMILY: Tahoma", 0)
            ' Tables fill the full editor width and use a slightly smaller font than the body
            ' text.
            stylesheet.AddRule("TABLE", "FONT: 9pt Verdana; WIDTH:100%", 0)
            ' Zero paragraph margins keep lines created with Enter from getting extra vertical
            ' space between them.
            stylesheet.AddRule("P", "MARGIN-TOP: 0px; MARGIN-BOTTOM: 0px", 0)


            'THIS CODE WILL MAKE AN ELEMENT'S CONTENT EDITABLE


            Dim vBody As onlyconnect.IHTMLElement3 = CType(myWebBrowser.Document.Body.DomElement, onlyconnect.IHTMLElement3)

            ' Editability is set on the body element before the message HTML is written into it.
            ' Read-only messages also hide the cActions formatting panel, so formatting commands
            ' cannot be reached.
            If Me.IsReadOnly Then


                vBody.contentEditable = "false" 'Added Read Only style


                Me.cActions.Visible = False
            Else


                vBody.contentEditable = "true" 'Remove Read only


                Me.cActions.Visible = True
            End If
            'Set the body of the webbrowser control to this
            myWebBrowser.Document.Body.InnerHtml = Me.gMessageBody.Body

        End If
    End Sub

    ''' <summary>
    ''' Moves focus from the browser control to its document body so the caret lands in the content.
    ''' The check skips this before a document has loaded, when Body is Nothing. destroyListBox
    ''' handles this same event to close the suggestion list.
    ''' </summary>
    Private Sub cMessageHTML_GotFocus() Handles cMessageHTML.GotFocus
        If Not (cMessageHTML.Document.Body Is Nothing) Then
            cMessageHTML.Document.Body.Focus()
        End If
    End Sub

#End Region
#Region " Messagebar events "
    ''' <summary>
    ''' The edited HTML is copied into the message first so Send uses it. The window closes only
    ''' when Send returns the string "Ok"; any other result leaves it open with the edits still in
    ''' place.
    ''' </summary>
    Private Sub cButton_Send_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cButton_Send.ItemClick
        Prepare_Information()
        If Me.gMessageBody.Send() = "Ok" Then
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Copies the browser body's InnerHtml into gMessageBody.Body. If the browser, document or body
    ''' is unavailable, or any exception is raised, the message keeps its previous body.
    ''' </summary>
    Private Sub Prepare_Information()
        Try
            If (Not Me.cMessageHTML Is Nothing) Then
                If (Not Me.cMessageHTML.Document Is Nothing) Then

                    Me.gMessageBody.Body = Me.cMessageHTML.Document.Body.InnerHtml
                End If
            End If
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Saves the synced message into the Draft folder; the window stays open whatever Save returns.
    ''' </summary>
    Private Sub cButton_Save_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cButton_Save.ItemClick
        Prepare_Information()
        If Me.gMessageBody.Save(Braletix.Common.Mail.MessageFolderName.Draft) = "OK" Then
        End If
    End Sub

    ''' <summary>
    ''' The three address controls share the same recipient lists, so a change made through any one
    ''' of them reloads all three to keep them consistent.
    ''' </summary>
    Private Sub Refresh_Recipients() Handles cCc.Refresh_Recipients, cBcc.Refresh_Recipients, cTo.Refresh_Recipients
        Me.cTo.Reload()
        Me.cCc.Reload()
        Me.cBcc.Reload()

    End Sub

    ''' <summary>
    ''' Subject, From and Reply-To controls return edited values through events, and these handlers
    ''' write them straight into the message, so no separate read-back happens at send time.
    ''' </summary>
    Private Sub Subject_returns(ByVal Text As String) Handles cSubject.ReturningValue
        Me.gMessageBody.Subject = Text
    End Sub
    Private Sub From_returns(ByVal pAddress As System.Net.Mail.MailAddress) Handles cFrom.ReturningAddress
        Me.gMessageBody.From = pAddress

    End Sub
    Private Sub ReplyTo_returns(ByVal pAddress As System.Net.Mail.MailAddress) Handles cReplyTo.ReturningAddress
        Me.gMessageBody.Reply_To = pAddress
    End Sub
#End Region
#Region " Visibility Bars "
    ''' <summary>
    ''' The Reply-To address row's Visible follows the check item; any exception here is caught and
    ''' the row keeps its state.
    ''' </summary>
    Private Sub cVisibleReplyTo_CheckedChanged(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cVisibleReplyTo.CheckedChanged
        Dim mBar As BarCheckItem
        mBar = CType(sender, BarCheckItem)
        Try
            Dim vVisibility As Boolean = mBar.Checked
            mBar.Checked = vVisibility
            Me.cReplyTo.Visible = vVisibility
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' The From row's visibility follows its check item; the constructor and the editable branch
    ''' above set this check to hide it for composed messages.
    ''' </summary>
    Private Sub cVisibleFrom_CheckedChanged(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cVisibleFrom.CheckedChanged
        Dim mBar As BarCheckItem
        mBar = CType(sender, BarCheckItem)
        Try
            Dim vVisibility As Boolean = mBar.Checked
            mBar.Checked = vVisibility
            Me.cFrom.Visible = vVisibility
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' The To row's visibility follows its check item.
    ''' </summary>
    Private Sub cVisibleTo_CheckedChanged(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cVisibleTo.CheckedChanged
        Dim mBar As BarCheckItem
        mBar = CType(sender, BarCheckItem)
        Try
            Dim vVisibility As Boolean = mBar.Checked
            mBar.Checked = vVisibility
            Me.cTo.Visible = vVisibility
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' The Cc row's visibility follows its check item.
    ''' </summary>
    Private Sub cVisibleCc_CheckedChanged(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cVisibleCc.CheckedChanged
        Dim mBar As BarCheckItem
        mBar = CType(sender, BarCheckItem)
        Try
            Dim vVisibility As Boolean = mBar.Checked
            mBar.Checked = vVisibility
            Me.cCc.Visible = vVisibility
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' The Bcc row's visibility follows its check item; it starts unchecked and is turned on for
    ''' composed messages.
    ''' </summary>
    Private Sub cVisibleBcc_CheckedChanged(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cVisibleBcc.CheckedChanged
        Dim mBar As BarCheckItem
        mBar = CType(sender, BarCheckItem)
        Try
            Dim vVisibility As Boolean = mBar.Checked
            mBar.Checked = vVisibility
            Me.cBcc.Visible = vVisibility
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' The Subject row's visibility follows its check item.
    ''' </summary>
    Private Sub cVisibleSubject_CheckedChanged(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cVisibleSubject.CheckedChanged
        Dim mBar As BarCheckItem
        mBar = CType(sender, BarCheckItem)
        Try
            Dim vVisibility As Boolean = mBar.Checked
            mBar.Checked = vVisibility
            Me.cSubject.Visible = vVisibility
        Catch ex As System.Exception
        End Try
    End Sub

#End Region
#Region " Attachments Manipulation "
    ''' <summary>
    ''' Rebuilds the attachment panel from scratch by clearing links and items, then adding one item
    ''' and link per attachment. Each item's Tag holds its Attachment object, and the delete and
    ''' open handlers read it back from there. If anything throws, the whole panel is hidden.
    ''' </summary>
    Private Sub Attachment_List_Formed()
        Try
            Me.cAttachmentsGroup1.ItemLinks.Clear()
            Me.cAttachmentsHolder.Items.Clear()
            For Each vAttachment As Braletix.Common.Mail.Attachment In gMessageBody.Attachments
                Dim vAtt1 As New DevExpress.XtraNavBar.NavBarItem
                vAtt1.Appearance.GradientMode = Drawing2D.LinearGradientMode.Vertical
                vAtt1.Appearance.Options.UseImage = True
                ' Size is printed as stored with "Kb" appended, without conversion; for example
                ' "report.pdf" with Size 120 gives "report.pdf (120Kb)".
                vAtt1.Caption = vAttachment.Name & " (" & vAttachment.Size.ToString & "Kb)"
                ' Dots become underscores in the control name, so "report.pdf" gives the name
                ' "vAtt1_report_pdf".
                vAtt1.Name = "vAtt1_" + vAttachment.Name.ToString().Replace(".", "_")
                vAtt1.LargeImageIndex = 0
                vAtt1.Tag = vAttachment
                AddHandler vAtt1.LinkClicked, AddressOf cAttachments_LinkClicked
                Me.cAttachmentsHolder.Items.Add(vAtt1)
                Me.cAttachmentsGroup1.ItemLinks.AddRange(New DevExpress.XtraNavBar.NavBarItemLink() {New DevExpress.XtraNavBar.NavBarItemLink(vAtt1)})
            Next
            Show_Attachments()
        Catch ex As System.Exception
            Me.cAttachmentsHolder.Visible = False
        End Try
    End Sub

    ''' <summary>
    ''' The dialog allows several files at once. Each full path is paired with its short name by
    ''' comparing Path.GetFileName ordinally, and becomes a new Attachment(shortName, fullPath).
    ''' When no file was picked the guards add nothing, but the panel is still rebuilt.
    ''' </summary>
    Private Sub cButton_Attachment_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cButton_Attachment.ItemClick
        Dim vDialog As New OpenFileDialog
        vDialog.Multiselect = True
        vDialog.ShowDialog()
        Dim vFiles As String() = vDialog.FileNames
        If Not vFiles Is Nothing Then
            If vFiles.Length > 0 Then
                Dim vFullName As String
                Dim vShortName As String
                For Each vFullName In vFiles
                    For Each vShortName In vDialog.SafeFileNames
                        If String.Equals(System.IO.Path.GetFileName(vFullName), vShortName, StringComparison.Ordinal) Then
                            'Found Match - Add New Attachment 
                            gMessageBody.Attachments.Add(New Braletix.Common.Mail.Attachment(vShortName, vFullName))
                        End If
                    Next
                Next
            End If
        End If
        'Now show the files.
        Attachment_List_Formed()
        Show_Attachments()
    End Sub
    ''' <summary>
    ''' The Delete key removes the selected attachment from the message and rebuilds the panel;
    ''' read-only messages exit first. With no selection, reading SelectedLink throws and the catch
    ''' leaves the list unchanged.
    ''' </summary>
    Private Sub cAttachmentsHolder_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cAttachmentsHolder.KeyDown
        If e.KeyCode = Keys.Delete Then
            '----If Action is readonly then LEave sub
            If Me.IsReadOnly Then Exit Sub

            Dim vAtt As Braletix.Common.Mail.Attachment = Nothing
            Try
                ' The attachment is found through the Tag that Attachment_List_Formed stored on
                ' the item, not by its name.
                vAtt = CType(CType(Me.cAttachmentsHolder.SelectedLink.Item, DevExpress.XtraNavBar.NavElement).Tag, Braletix.Common.Mail.Attachment)
                gMessageBody.Attachments.Remove(vAtt)
                Attachment_List_Formed()
            Catch ex As System.Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The panel is visible only when the message holds at least one attachment.
    ''' </summary>
    Private Sub Show_Attachments()
        If Me.gMessageBody.Attachments.Count = 0 Then
            Me.cAttachmentsHolder.Visible = False
        Else
            Me.cAttachmentsHolder.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking opens the selected attachment, found through the item Tag; with no selection
    ''' the exception is caught and nothing opens.
    ''' </summary>
    Private Sub cAttachmentsHolder_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cAttachmentsHolder.DoubleClick
        Dim vAtt As Braletix.Common.Mail.Attachment = Nothing
        Try
            vAtt = CType(CType(Me.cAttachmentsHolder.SelectedLink.Item, DevExpress.XtraNavBar.NavElement).Tag, Braletix.Common.Mail.Attachment)
            Open_File(vAtt)
        Catch ex As System.Exception
        End Try
    End Sub

    Private Sub cAttachments_LinkClicked(ByVal sender As Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs)

    End Sub

    ''' <summary>
    ''' Process.Start hands the stored path to the shell, which opens it with the program associated
    ''' with the file type.
    ''' </summary>
    Private Sub Open_File(ByVal pAtt As Braletix.Common.Mail.Attachment)
        Try

            Process.Start(pAtt.FilePath)

        Catch ex As System.Exception
            If TypeOf ex Is System.ComponentModel.Win32Exception AndAlso CType(ex, System.ComponentModel.Win32Exception).ErrorCode = -2147467259 Then
            End If
            ' Any failure, such as a missing file or no associated program, is shown to the user
            ' with the exception message.
            XtraMessageBox.Show(ex.Message)
        End Try
    End Sub

#End Region
#Region "Intelisince"

    ''' <summary>
    ''' Suggestion state: pList is the pop-up, pListObject is the address control it serves, and
    ''' pListFilter is the latest typed text read by the worker. gWorker_Finished means no query is
    ''' running, and gWorker_Changed means the filter changed since the last query. With the timer,
    ''' these flags keep at most one query running and make sure the newest filter is queried after
    ''' the current one ends.
    ''' </summary>
    Private WithEvents pList As New ListBox
    Private pListObject As Address = Nothing
    Private pListFilter As String = "[]"
    ''' <summary>
    ''' Starting True lets the first timer tick launch a query without waiting for a previous
    ''' worker.
    ''' </summary>
    Private gWorker_Finished As Boolean = True ' Set To true just very first time when program is loading - so locking is realised first time 
    Private gWorker_Changed As Boolean = False
    ''' <summary>
    ''' Holds the latest query result set by RunWorkerCompleted.
    ''' </summary>
    Private gDataTable As DataTable = Nothing

#Region " ListBox Show "
    ''' <summary>
    ''' The position is set only while the list is hidden, so an open list stays under the control
    ''' it was opened for. Top is that control's Top plus its Height, which places the list directly
    ''' below it. The filter is recorded every time.
    ''' </summary>
    Private Sub ShowListBox(ByVal pFilter As String, ByVal pObject As Address) Handles cCc.Intelisience_Show, cTo.Intelisience_Show, cBcc.Intelisience_Show
        If pList.Visible = False Then
            pListObject = pObject
            pList.Left = pObject._TextBox_Left
            pList.Width = pObject._TextBox_Width
            pList.Top = pObject.Top + pObject.Height

        End If
        Show_Data(pFilter)
    End Sub

    ''' <summary>
    ''' Hides the list when an address control reports there is nothing to suggest.
    ''' </summary>
    Private Sub HideListBox() Handles cCc.Intelisience_Not_Show, cBcc.Intelisience_Not_Show, cTo.Intelisience_Not_Show
        pList.Visible = False
    End Sub

    ''' <summary>
    ''' Keys are forwarded from the address text boxes, so the list can be driven without taking
    ''' focus. After each query SelectedIndex is -1, so the first Down selects index 0. With 3 items
    ''' at index 2, Down stays at 2.
    ''' </summary>
    Private Sub ListBox_KeyPressed(ByVal pKey As System.Windows.Forms.Keys) Handles cCc.Key_pressed, cBcc.Key_pressed, cTo.Key_pressed
        If pList.Visible = True Then
            'If key down was pressed
            If pKey = Keys.Down Then
                If (pList.Items.Count - 1) > pList.SelectedIndex Then
                    pList.SelectedIndex = pList.SelectedIndex + 1
                End If
            End If

            'If key up was pressed
            If pKey = Keys.Up Then
                ' Up at index 0, or with nothing selected (-1), leaves the selection unchanged.
                If 0 < pList.SelectedIndex Then
                    pList.SelectedIndex = pList.SelectedIndex - 1
                End If
            End If

            'If key ESC was pressed
            If pKey = Keys.Escape Then
                pList.Visible = False
            End If

            'If Enter or Tab key pressed then
            If pKey = Keys.Enter Or pKey = Keys.Tab Then
                ' Enter and Tab accept the current item exactly as a double-click would.
                Item_Clicked(Nothing, Nothing)
            End If

        End If
    End Sub
#End Region
#Region " ListBox Show Data "
    ''' <summary>
    ''' Only stores the filter and raises the change flag; the timer tick starts the query, so
    ''' keystrokes made while a query runs are merged into one later query.
    ''' </summary>
    Private Sub Show_Data(ByVal pFilter As String)
        pListFilter = pFilter
        gWorker_Changed = True
    End Sub
#End Region
#Region " ListBox Click "
    Private Sub Item_Clicked(ByVal sender As Object, ByVal e As EventArgs) Handles pList.DoubleClick
        Try
            Dim vValueTextBox As TextEdit = Me.pListObject.cValue
            Dim vArr() As String = (Address.FormatFilter(vValueTextBox.Text)).Split(";"c)
            Dim vText As New System.Text.StringBuilder
            ' With nothing selected, SelectedItem is Nothing and appends no text, so the box ends
            ' with a bare semicolon after the earlier entries.
            vArr(vArr.Length - 1) = CType(pList.SelectedItem, String)
            Dim vPart As String
            For Each vPart In vArr
                If vText.Length > 0 Then vText.Append(";")
                vText.Append(vPart)
            Next
            Me.pListObject.cValue.Text = vText.ToString() 'SELECT_EMAIL_ADDRESS....<XXX@XX.XXX>..
        Catch ex As System.Exception

        End Try
        ' The list is hidden whether the replacement worked or threw.
        Me.pList.Visible = False

    End Sub
#End Region
#Region " ListBox Hide "
    ''' <summary>
    ''' Entering any field, or focusing the browser, closes the suggestion list.
    ''' </summary>
    Private Sub destroyListBox() Handles cMessageHTML.GotFocus, cTo.Enter, cCc.Enter, cBcc.Enter, cFrom.Enter, cReplyTo.Enter, cSubject.Enter
        pList.Visible = False
    End Sub
#End Region
#Region " ListBox Initialisation "
    ''' <summary>
    ''' The list is added to the form itself and brought to the front, so it can overlay the
    ''' controls below the address row; it starts hidden and empty.
    ''' </summary>
    Private Sub Add_Intelisience()
        Me.Controls.Add(pList)
        pList.Visible = False
        pList.BringToFront()
        pList.Items.Clear()
    End Sub
#End Region
#End Region
#Region " ListData Formalization "
    ''' <summary>
    ''' Starts a query only when none is running and the filter has changed. Both flags are cleared
    ''' before the start, so typing during the run sets gWorker_Changed again and triggers one more
    ''' query after completion.
    ''' </summary>
    Private Sub cKey_Press_Wacher_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cKey_Press_Wacher.Tick
        If gWorker_Finished And gWorker_Changed Then
            gWorker_Finished = False
            gWorker_Changed = False
            Me.cFilter_Rezult_Worker.RunWorkerAsync()
        End If
    End Sub
    ''' <summary>
    ''' Runs on a worker thread. The filter is split on spaces and each word must match email, first
    ''' or last name as a substring. For example, "jo sm" produces two bracketed OR groups joined by
    ''' AND, both words must match, and single quotes are doubled. Up to 10 rows come back, ordered
    ''' by Internal descending. Empty words from double spaces become '%%' and match every row.
    ''' </summary>
    Private Sub cFilter_Rezult_Worker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles cFilter_Rezult_Worker.DoWork
        Dim vRecordSource As New Braletix.Common.Data.afRecordSource("sviw_Mail_MessageCR3_Contacts")
        Dim vFilter As String = ""
        vRecordSource.SelectColumns.Add("emailaddress")
        vRecordSource.SelectColumns.Add("FirstName")
        vRecordSource.SelectColumns.Add("LastName")
        Dim vPart As String
        For Each vPart In Me.pListFilter.Split(" "c)
            vPart = vPart.Replace("'", "''")
            If vFilter = "" Then
                vFilter = "( emailaddress like '%" + vPart + "%' or firstname like '%" + vPart + "%' or lastname like '%" + vPart + "%') "
            Else
                vFilter = vFilter + " and (emailaddress like '%" + vPart + "%' or firstname like '%" + vPart + "%' or lastname like '%" + vPart + "%')"
            End If
        Next
        vRecordSource.OrderByColumns.Add("Internal", Braletix.Common.Data.Utils.eDescAsc.Desc)
        vRecordSource.MaxRecords = 10
        vRecordSource.WhereClause = vFilter
        Dim vData As DataTable = Nothing
        Try

            vData = Braletix.Common.Data.afAccessLayer.GetData(vRecordSource)
            e.Result = vData
        Catch ex As System.Exception
            ' A failed query returns an empty table, so the completion handler still runs and
            ' marks the worker finished.
            e.Result = New DataTable
        End Try

    End Sub

    ''' <summary>
    ''' Runs on the UI thread. Each row becomes an address string built by MailAddress.ToString with
    ''' "LastName, FirstName" as display name; rows whose address MailAddress rejects are skipped.
    ''' An empty result hides the list. gWorker_Finished is set last, so the next tick can start a
    ''' query only after the list is refreshed.
    ''' </summary>
    Private Sub cFilter_Rezult_Worker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles cFilter_Rezult_Worker.RunWorkerCompleted
        Dim vData As DataTable
        vData = e.Result
        Me.gDataTable = vData
        Me.pList.Items.Clear()
        If Not vData Is Nothing Then
            If vData.Rows.Count > 0 Then
                Me.pList.Visible = True
            End If
            Dim vRow As Object
            For Each vRow In vData.Rows
                Try
                    Me.pList.Items.Add((New System.Net.Mail.MailAddress(vRow("emailaddress").ToString(), vRow("LastName").ToString & ", " & vRow("firstname").ToString)).ToString)
                Catch ex As System.Exception
                End Try
            Next
            If vData.Rows.Count = 0 Then
                Me.destroyListBox()
            End If
        End If
        Me.pList.SelectedIndex = -1
        Me.gWorker_Finished = True
    End Sub

#End Region
#Region " Menu & ToolBar Item Click "
    Private Sub cInsertSignature_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cButton_InsertSignature.ItemClick
    End Sub
    Private Sub cDelete_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cButton_Delete.ItemClick
    End Sub

    ''' <summary>
    ''' Loads about:blank into a new afWebBrowser; PrintDocument runs when that navigation
    ''' completes.
    ''' </summary>
    Private Sub cPrint_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cButton_Print.ItemClick
        Dim vWB As New Braletix.Win.Controls.afWebBrowser
        AddHandler vWB.DocumentCompleted, AddressOf Me.PrintDocument
        vWB.Navigate("about:blank")

    End Sub
    ''' <summary>
    ''' Detaches itself so it runs only once for this browser. Disposal is posted with BeginInvoke
    ''' so it happens after the browser's own event handler has returned, not inside it.
    ''' </summary>
    Private Sub PrintDocument(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)
        Dim vWB As System.Windows.Forms.WebBrowser = CType(sender, System.Windows.Forms.WebBrowser)
        RemoveHandler vWB.DocumentCompleted, AddressOf Me.PrintDocument
        Me.BeginInvoke(New MethodInvoker(AddressOf vWB.Dispose))
    End Sub

    Private Sub cReply_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cButton_Reply.ItemClick

    End Sub

    Private Sub cForward_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cButton_Forward.ItemClick

    End Sub

    Private Sub cButton_Resend_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cButton_Resend.ItemClick
    End Sub


    Private Sub cEditSignature_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cBarItem_EditSignature.ItemClick

    End Sub

#Region " Priority Bars & Menus "
    ''' <summary>
    ''' Each priority item sets the message priority and refreshes the priority button caption and
    ''' image.
    ''' </summary>
    Private Sub cPriorityHigh_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cButton_PriorityHigh.ItemClick
        gMessageBody.Priority = Braletix.Common.Mail.Priority.High
        SetPriority()
    End Sub

    Private Sub cPriorityNormal_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cButton_PriorityNormal.ItemClick
        gMessageBody.Priority = Braletix.Common.Mail.Priority.Normal
        SetPriority()

    End Sub

    Private Sub cPriorityLow_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cButton_PriorityLow.ItemClick
        gMessageBody.Priority = Braletix.Common.Mail.Priority.Low
        SetPriority()

    End Sub
    ''' <summary>
    ''' Maps five levels onto three displays. Highest and High show the High caption and image, Low
    ''' and Lowest show the Low ones, and anything else shows Normal; for example, Highest displays
    ''' "Priority: " followed by the localized High caption.
    ''' </summary>
    Private Sub SetPriority()
        Select Case gMessageBody.Priority
            Case Braletix.Common.Mail.Priority.Highest, Braletix.Common.Mail.Priority.High
                Me.cButton_Priority.Caption = "Priority: " & Me.cButton_PriorityHigh.Caption
                Me.cButton_Priority.ImageIndex = Me.cButton_PriorityHigh.ImageIndex
            Case Braletix.Common.Mail.Priority.Low, Braletix.Common.Mail.Priority.Lowest
                Me.cButton_Priority.Caption = "Priority: " & Me.cButton_PriorityLow.Caption
                Me.cButton_Priority.ImageIndex = Me.cButton_PriorityLow.ImageIndex
            Case Else
                Me.cButton_Priority.Caption = "Priority: " & Me.cButton_PriorityNormal.Caption
                Me.cButton_Priority.ImageIndex = Me.cButton_PriorityNormal.ImageIndex
        End Select
    End Sub

#End Region
    ''' <summary>
    ''' The read-receipt check writes straight into the message, so Send and Save use the current
    ''' state.
    ''' </summary>
    Private Sub cButton_ReadReceipt_CheckedChanged(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cButton_ReadReceipt.CheckedChanged
        gMessageBody.ReadReceipt = cButton_ReadReceipt.Checked
    End Sub

    ''' <summary>
    ''' Keeps the editor on its own document. Any navigation other than about:blank is cancelled, so
    ''' clicking a link in the message cannot replace the editor content. http, https and mailto
    ''' links are handed to Explorer.exe to open outside, and other schemes are simply blocked.
    ''' </summary>
    Private Sub cMessageHTML_Navigating(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles cMessageHTML.Navigating
        If e.Url.AbsoluteUri <> "about:blank" Then
            If e.Url.Scheme = Uri.UriSchemeHttp Or e.Url.Scheme = Uri.UriSchemeHttps Or e.Url.Scheme = Uri.UriSchemeMailto Then
                System.Diagnostics.Process.Start("Explorer.exe", e.Url.AbsoluteUri)
            End If
            e.Cancel = True
        End If
    End Sub

    Private Sub cActions_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles cActions.Paint

    End Sub

    ''' <summary>
    ''' Maps the combo text to the HTML font-size scale of 1 to 7; for example "Large" gives 5, and
    ''' any text not listed falls back to 3, the same as "Normal".
    ''' </summary>
    Private Sub cComboFontSize_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cComboFontSize.SelectedIndexChanged

        Dim vFS As Integer = 3
        Select Case cComboFontSize.Text
            Case "X-Small"
                vFS = 1
            Case "Small"
                vFS = 2
            Case "Normal"
                vFS = 3
            Case "Large"
                vFS = 5
            Case "X-Large"
                vFS = 6
            Case Else
                vFS = 3
        End Select

        cMessageHTML.Document.ExecCommand("fontsize", False, vFS)
        cMessageHTML.Focus()
    End Sub


    ''' <summary>
    ''' Applies the font name typed or chosen in the combo to the selection.
    ''' </summary>
    Private Sub cComboboxFontName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cComboboxFontName.SelectedIndexChanged
        cMessageHTML.Document.ExecCommand("fontname", False, cComboboxFontName.Text)
        cMessageHTML.Focus()
    End Sub
    ''' <summary>
    ''' Turns the selection into a link whose target is the fixed value passed to createlink.
    ''' </summary>
    Private Sub cButtonLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cButtonLink.Click
        cMessageHTML.Document.ExecCommand("createlink", False, "www.vendor.example")
        cMessageHTML.Focus()
    End Sub

 
    ''' <summary>
    ''' Returns False only for the five editable types, matching the first Case in
    ''' Assing_Data_To_Controls; Inbox, WasInbox and every other type return True.
    ''' </summary>
    Private Function IsReadOnly() As Boolean
        If gMessageBody.Type = Braletix.Common.Mail.Type.Draft Or _
           gMessageBody.Type = Braletix.Common.Mail.Type.Outbox Or _
           gMessageBody.Type = Braletix.Common.Mail.Type.Sent Or _
           gMessageBody.Type = Braletix.Common.Mail.Type.WasDraft Or _
           gMessageBody.Type = Braletix.Common.Mail.Type.WasSent Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Applies bullet formatting to the selected paragraphs, then returns focus to the editor.
    ''' </summary>
    Private Sub cButton_Bullets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cButton_Bullets.Click
        cMessageHTML.Document.ExecCommand("InsertUnorderedList", False, Nothing)
        cMessageHTML.Focus()
    End Sub

    ''' <summary>
    ''' Applies numbered-list formatting to the selected paragraphs, then returns focus to the
    ''' editor.
    ''' </summary>
    Private Sub cButton_NumberedList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cButton_NumberedList.Click
        cMessageHTML.Document.ExecCommand("InsertOrderedList", False, Nothing)
        cMessageHTML.Focus()
    End Sub

#End Region
End Class
End Namespace
