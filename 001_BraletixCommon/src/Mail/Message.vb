Imports System.Net.Mail
Imports Braletix.Common.Data

Namespace Mail

    ''' <summary>Where a message stands: being written, waiting, sent or received.</summary>
    Public Enum Type
        ''' <summary>
        ''' Draft (0) is the default of a new Message. Save sets Draft again, and a successful Send
        ''' sets Sent.
        ''' </summary>
        Draft
        Outbox
        Sent
        WasDraft
        WasSent
        Inbox
        WasInbox
    End Enum

    ''' <summary>
    ''' Send folds these five levels into three MailPriority values (1–2 High, 4–5 Low, 3 Normal).
    ''' Save stores the integer 1–5 as it is.
    ''' </summary>
    Public Enum Priority
        Highest = 1
        High = 2
        Normal = 3
        Low = 4
        Lowest = 5
    End Enum

    ''' <summary>The folders a message can be saved to.</summary>
    Public Enum MessageFolderName
        Draft
    End Enum

    ''' <summary>A file sent with a message.</summary>
    Public Class Attachment
        ''' <summary>
        ''' Only the name and path are kept; the file itself is read when Size or Message.Send uses
        ''' it.
        ''' </summary>
        Private gName As String
        Private gFilePath As String

        Public Sub New(ByVal Name As String, ByVal FilePath As String)
            gName = Name
            gFilePath = FilePath
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return gName
            End Get
        End Property

        Public ReadOnly Property FilePath() As String
            Get
                Return gFilePath
            End Get
        End Property

        ''' <summary>The size of the file in kilobytes (rounded up).</summary>
        Public ReadOnly Property Size() As Long
            Get
                ' The file is looked up on every read, so the value follows changes to the file. A
                ' missing file gives 0 rather than an exception.
                Dim lInfo As New IO.FileInfo(gFilePath)
                If Not lInfo.Exists Then Return 0
                ' Adding 1023 before the integer division rounds up: 1 byte gives 1, 1024 bytes
                ' give 1, 1025 bytes give 2, and an empty file gives 0.
                Return (lInfo.Length + 1023) \ 1024
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A mail message: sent by SMTP through the service's mail server, or saved to the user's
    ''' drafts folder in the database.
    ''' </summary>
    Public Class Message
        Private gSubject As String = ""
        Private gBody As String = ""
        Private gFrom As MailAddress
        Private gReplyTo As MailAddress
        ''' <summary>
        ''' The three recipient lists are created once and never replaced. Callers fill them through
        ''' the read-only properties, which hand out these same collections.
        ''' </summary>
        Private ReadOnly gTo As New MailAddressCollection
        Private ReadOnly gCc As New MailAddressCollection
        Private ReadOnly gBcc As New MailAddressCollection
        Private ReadOnly gAttachments As New List(Of Attachment)
        Private gReadReceipt As Boolean
        Private gType As Type = Type.Draft
        Private gPriority As Priority = Priority.Normal
        ''' <summary>
        ''' Guid.Empty marks a message that has never been saved; Save assigns a new key the first
        ''' time it runs.
        ''' </summary>
        Private gMessageRef As Guid = Guid.Empty

        Public Property Subject() As String
            Get
                Return gSubject
            End Get
            Set(ByVal value As String)
                gSubject = value
            End Set
        End Property

        ''' <summary>The HTML text of the message.</summary>
        Public Property Body() As String
            Get
                Return gBody
            End Get
            Set(ByVal value As String)
                gBody = value
            End Set
        End Property

        Public Property From() As MailAddress
            Get
                Return gFrom
            End Get
            Set(ByVal value As MailAddress)
                gFrom = value
            End Set
        End Property

        Public Property Reply_To() As MailAddress
            Get
                Return gReplyTo
            End Get
            Set(ByVal value As MailAddress)
                gReplyTo = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the live collection, so adding to it changes the message directly.
        ''' </summary>
        Public ReadOnly Property ToRecipients() As MailAddressCollection
            Get
                Return gTo
            End Get
        End Property

        Public ReadOnly Property CcRecipients() As MailAddressCollection
            Get
                Return gCc
            End Get
        End Property

        Public ReadOnly Property BccRecipients() As MailAddressCollection
            Get
                Return gBcc
            End Get
        End Property

        ''' <summary>
        ''' The live list; attachments added here are opened by path only when Send runs.
        ''' </summary>
        Public ReadOnly Property Attachments() As List(Of Attachment)
            Get
                Return gAttachments
            End Get
        End Property

        Public Property ReadReceipt() As Boolean
            Get
                Return gReadReceipt
            End Get
            Set(ByVal value As Boolean)
                gReadReceipt = value
            End Set
        End Property

        Public Property Type() As Type
            Get
                Return gType
            End Get
            Set(ByVal value As Type)
                gType = value
            End Set
        End Property

        Public Property Priority() As Priority
            Get
                Return gPriority
            End Get
            Set(ByVal value As Priority)
                gPriority = value
            End Set
        End Property

        ''' <summary>The key of the message in the database (set by Save).</summary>
        Public Property MessageRef() As Guid
            Get
                Return gMessageRef
            End Get
            Set(ByVal value As Guid)
                gMessageRef = value
            End Set
        End Property

        ''' <summary>
        ''' Sends the message through UserSession.Service.SMTPServer / SMTPServerPort. Returns "Ok",
        ''' or the reason it could not be sent.
        ''' </summary>
        Public Function Send() As String
            ' The checks run before anything is built and are reported as text, not thrown. A
            ' message with only Bcc recipients still passes the recipient check.
            If gFrom Is Nothing Then Return "No sender address"
            If gTo.Count + gCc.Count + gBcc.Count = 0 Then Return "No recipients"
            If String.IsNullOrEmpty(UserSession.Service.SMTPServer) Then Return "No SMTP server is set for this service"
            Try
                Using lMail As New MailMessage
                    lMail.From = gFrom
                    ' Reply-To is set only when one was given; otherwise mail clients reply to
                    ' From.
                    If gReplyTo IsNot Nothing Then lMail.ReplyToList.Add(gReplyTo)
                    For Each lAddress As MailAddress In gTo
                        lMail.To.Add(lAddress)
                    Next
                    For Each lAddress As MailAddress In gCc
                        lMail.CC.Add(lAddress)
                    Next
                    For Each lAddress As MailAddress In gBcc
                        lMail.Bcc.Add(lAddress)
                    Next
                    lMail.Subject = gSubject
                    lMail.Body = gBody
                    ' The body is always sent as HTML, matching the Body property.
                    lMail.IsBodyHtml = True
                    ' Priority.Normal and any undefined value take the Case Else branch.
                    Select Case gPriority
                        Case Priority.Highest, Priority.High
                            lMail.Priority = MailPriority.High
                        Case Priority.Low, Priority.Lowest
                            lMail.Priority = MailPriority.Low
                        Case Else
                            lMail.Priority = MailPriority.Normal
                    End Select
                    ' A read-receipt request goes back to the sender's own address.
                    If gReadReceipt Then lMail.Headers.Add("Disposition-Notification-To", gFrom.Address)
                    For Each lAttachment As Attachment In gAttachments
                        ' Each attachment is read from FilePath at send time. A missing file
                        ' throws here, and the Catch reports the message. Disposing lMail at the
                        ' end of the Using also disposes these attachments.
                        Dim lFile As New Net.Mail.Attachment(lAttachment.FilePath)
                        ' Overrides the file name the recipient sees, so the path's own file name
                        ' does not leak into the mail.
                        lFile.Name = lAttachment.Name
                        lMail.Attachments.Add(lFile)
                    Next
                    Dim lPort As Integer = UserSession.Service.SMTPServerPort
                    ' A port of 0 or below falls back to 25, the standard SMTP port. For example,
                    ' SMTPServerPort = 0 connects to port 25.
                    Using lClient As New SmtpClient(UserSession.Service.SMTPServer, If(lPort > 0, lPort, 25))
                        lClient.Send(lMail)
                    End Using
                End Using
                ' Reached only after SmtpClient.Send returns without throwing, so a failed send
                ' leaves Type unchanged.
                gType = Type.Sent
                Return "Ok"
            Catch ex As Exception
                ' Every failure, SMTP errors and attachment errors alike, comes back as the
                ' exception text instead of propagating.
                Return ex.Message
            End Try
        End Function

        ''' <summary>
        ''' Saves the message and its recipients to the user's drafts folder
        ''' (sstp_afCR3Mail_MessageSave, sstp_Mail_MessageSaveRecipient). Returns "OK", or the
        ''' reason it could not be saved.
        ''' </summary>
        Public Function Save(ByVal Folder As MessageFolderName) As String
            Try
                ' The key is made only once, so calling Save again passes the same PrimKey to the
                ' procedure.
                If gMessageRef = Guid.Empty Then gMessageRef = Guid.NewGuid
                ' With no From set, the sender comes from the signed-in user's mail settings.
                Dim lSender As MailAddress = If(gFrom, New MailAddress(UserSession.User.Email.SenderEmail, UserSession.User.Email.SenderName))
                Dim lCall As New afProcedureCall("sstp_afCR3Mail_MessageSave")
                ' An empty or Nothing subject is sent as a single space, so the procedure never
                ' receives an empty subject.
                lCall.Parameters.Add("Subject", If(String.IsNullOrEmpty(gSubject), " ", gSubject), SqlDbType.NVarChar)
                lCall.Parameters.Add("TextHTML", If(gBody, ""), SqlDbType.NVarChar)
                lCall.Parameters.Add("ReadReceipt", gReadReceipt, SqlDbType.Bit)
                lCall.Parameters.Add("ReplyToAddress", If(gReplyTo, lSender).ToString, SqlDbType.NVarChar)
                ' The folder always comes from the user's DraftsRef. New Guid throws on a
                ' malformed string, and that error is returned as text by the Catch.
                lCall.Parameters.Add("FolderRef", New Guid(UserSession.User.Email.DraftsRef), SqlDbType.UniqueIdentifier)
                lCall.Parameters.Add("SenderEMail", lSender.Address, SqlDbType.VarChar)
                lCall.Parameters.Add("SenderName", lSender.DisplayName, SqlDbType.NVarChar)
                lCall.Parameters.Add("Priority", CInt(gPriority), SqlDbType.Int)
                lCall.Parameters.Add("PrimKey", gMessageRef, SqlDbType.UniqueIdentifier)
                afAccessLayer.ExecProcedure(lCall)

                ' One counter runs across all three lists. For example, two To addresses and one
                ' Cc get SortOrder 0 and 1 for To and 2 for Cc.
                Dim lSortOrder As Integer = 0
                ' Each pair's key is stored as the recipient Type ("To", "Cc" or "Bcc"), so saving
                ' walks To, then Cc, then Bcc in that order.
                For Each lList As KeyValuePair(Of String, MailAddressCollection) In New KeyValuePair(Of String, MailAddressCollection)() { _
                    New KeyValuePair(Of String, MailAddressCollection)("To", gTo), _
                    New KeyValuePair(Of String, MailAddressCollection)("Cc", gCc), _
                    New KeyValuePair(Of String, MailAddressCollection)("Bcc", gBcc)}
                    For Each lAddress As MailAddress In lList.Value
                        Dim lRecipient As New afProcedureCall("sstp_Mail_MessageSaveRecipient")
                        lRecipient.Parameters.Add("MessageRef", gMessageRef, SqlDbType.UniqueIdentifier)
                        lRecipient.Parameters.Add("Name", lAddress.DisplayName, SqlDbType.NVarChar)
                        lRecipient.Parameters.Add("EMail", lAddress.Address, SqlDbType.VarChar)
                        lRecipient.Parameters.Add("Type", lList.Key, SqlDbType.VarChar)
                        lRecipient.Parameters.Add("SortOrder", lSortOrder, SqlDbType.Int)
                        ' Each recipient is saved with its own call after the message row, linked
                        ' back through MessageRef.
                        afAccessLayer.ExecProcedure(lRecipient)
                        lSortOrder += 1
                    Next
                Next
                ' A successful save marks the message as a draft again, even if it was sent
                ' earlier.
                gType = Type.Draft
                Return "OK"
            Catch ex As Exception
                Return ex.Message
            End Try
        End Function
    End Class
End Namespace
