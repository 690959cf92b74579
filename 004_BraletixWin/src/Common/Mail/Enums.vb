' Mail enums for message mode, recipient role and priority; unnumbered members count from 0 in
' order.
Namespace Common.Mail
  Public Enum MailMessageModes As Integer
    Open
    Reply
    ReplyAll
    Forward
    NewMail
    ForwardFile
    Failed
  End Enum

  Public Enum RecipientType As Integer
    MailTo
    MailCc
    MailBcc
    MailFrom
    MailReplyTo

  End Enum

  ''' <summary>
  ''' Values run from 1 to 5, so a lower number means a higher priority.
  ''' </summary>
  Public Enum Priority As Integer
    Highest = 1
    Hight = 2
    Normal = 3
    Low = 4
    Lowest = 5
  End Enum


End Namespace
