' Holds message options and a list of NameEmail recipients, which can be filtered by recipient
' type or joined into one address string.
Namespace Common.Mail

Public Class MessageInfo
  Public _Priority As Priority = Priority.Normal
  Public _Request_Response As Boolean = False
  Public _Request_Receive As Boolean = False
End Class

Public Class NameEmailCollection
  Inherits CollectionBase

  Public Sub Add(ByVal pNameEmail As NameEmail)
    Me.InnerList.Add(pNameEmail)
  End Sub

  Public Sub Add(ByVal pName As String, ByVal pEmail As String, ByVal pRecipientType As RecipientType)
    InnerList.Add( New NameEmail(pName, pEmail, pRecipientType) )
  End Sub

  Public Sub Remove(ByVal pObject As Object)
    If (Me.InnerList.Contains(pObject)) Then
      Me.InnerList.Remove(pObject)
    End If
  End Sub

  Public Sub Add(ByVal pNameEmailCollection As NameEmailCollection, ByVal pRecipientType As RecipientType)
    For Each c As NameEmail In pNameEmailCollection
      ' This changes the Recipient of each object in the source collection itself, because the
      ' same instances are added here rather than copies.
      c.Recipient = pRecipientType
      InnerList.Add(c)
    Next
  End Sub

  Public Overrides Function ToString() As String
    Return NameEmail.ArrayToList(Me.Addresses)
  End Function

  Public Property Addresses() As NameEmail()
    Get
      ' Copies the entries into a typed NameEmail array. Changing that array does not change the
      ' collection.
      Return DirectCast(Me.InnerList.ToArray(GetType(NameEmail)), NameEmail())
    End Get
    Set(ByVal Value As NameEmail())
      Me.InnerList.Clear()
      Me.InnerList.AddRange(Value)
    End Set
  End Property

  Public Function GetList(ByVal pRecipient As RecipientType) As Object
    Dim vNameEmailCollection As New NameEmailCollection

    For Each vNameEmail As NameEmail In Me.InnerList
      ' The result shares the same NameEmail objects with this collection. It is a
      ' NameEmailCollection returned through the Object return type.
      If vNameEmail.Recipient = pRecipient Then
        vNameEmailCollection.Add(vNameEmail)
      End If
    Next
    Return vNameEmailCollection
  End Function

End Class

End Namespace
