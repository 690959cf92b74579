' Pairs a recipient type string with an email address in public fields.
Namespace Common.Mail

Public Class Recipient
  Public Type As String
  Public Email As String
  Public Sub New(ByVal pType As String, ByVal pEmail As String)
    Me.Type = pType
    Me.Email = pEmail
  End Sub
End Class

End Namespace
