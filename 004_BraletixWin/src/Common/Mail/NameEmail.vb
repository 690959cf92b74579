' Splits and joins mail address lists of the form "Name" <email>, keeping a display name, an email
' address and a recipient type for each entry. GetFromList cuts a list string into parts and
' passes each part to the string constructor, which extracts the name and address. ToString and
' ArrayToList do the reverse, quoting names and joining entries with commas.
Namespace Common.Mail

Public Class NameEmail
  Dim m_Name As String
  Dim m_Email As String
  Dim m_Recipient As RecipientType

  Public Sub New(ByVal pNameEmail As String)
    m_Name = GetNameFromAddress(pNameEmail)
    m_Email = GetEmailFromAddress(pNameEmail)
  End Sub
  Private Sub New(ByVal pName As String, ByVal pEmail As String)
    m_Name = pName
    m_Email = pEmail
  End Sub
  Public Sub New(ByVal pName As String, ByVal pEmail As String, ByVal pRecipient As RecipientType)
    m_Name = pName
    m_Email = pEmail
    m_Recipient = pRecipient
  End Sub

  Public Shared Function GetFromList(ByVal pNameEmailList As String) As NameEmail()
    Try
      Dim vQuoted As Boolean = False
      pNameEmailList = pNameEmailList.Replace("¤", "_")    'strip out bogus character - used as internal separator
      For i As Integer = 0 To pNameEmailList.Length - 1
        If pNameEmailList.Chars(i) = """"c Then
          ' A quote toggles quoted mode, except when it is inside quotes and preceded by a
          ' backslash. This way \" does not end a quoted name.
          If Not vQuoted OrElse i <= 0 OrElse pNameEmailList.Chars(i - 1) <> "\"c Then
            vQuoted = Not vQuoted
            Continue For
          End If
        End If
        If Not vQuoted AndAlso (pNameEmailList.Chars(i) = ","c) Then
          ' all ok
        ElseIf Not vQuoted AndAlso (pNameEmailList.Chars(i) = ";"c) Then
          ' also ok
        Else
          Continue For
        End If
        ' A comma or semicolon outside quotes becomes the ¤ separator. The string keeps its
        ' length, so i stays valid. For example, "Doe, J" <j@x>, a@b keeps the first comma and
        ' splits at the second, into "Doe, J" <j@x> and " a@b".
        pNameEmailList = pNameEmailList.Substring(0, i) + "¤" + pNameEmailList.Substring(i + 1)
      Next
      If pNameEmailList.Trim = "" Then
        'there is nothing,
        Return New NameEmail() {}
      ElseIf pNameEmailList.IndexOf("¤") < 0 Then
        'there's no seperate nameemail.
        Return New NameEmail(0) {New NameEmail(pNameEmailList)}
      Else
        ' Parts are not trimmed, and a trailing separator yields an extra empty part.
        Dim sNameEmailArray() As String = pNameEmailList.Split("¤"c)
        Dim vNameEmailArray(sNameEmailArray.Length - 1) As NameEmail
        For i As Integer = 0 To (sNameEmailArray.Length - 1)
          vNameEmailArray(i) = New NameEmail(sNameEmailArray(i))
        Next
        Return vNameEmailArray
      End If
    Catch ex As Exception
      ' Any exception comes back as a single entry built from the error text.
      Return New NameEmail(0) {New NameEmail("ERROR: " + ex.Message)}
    End Try
  End Function


  Public Shared Function ArrayToList(ByVal pArray As NameEmail()) As String
    Dim vList As String = ""
    For Each vNameEmail As NameEmail In pArray
      vList = vList & vNameEmail.ToString & ", "
    Next
    ' Drops the final separator. An empty array gives an empty string.
    Return vList.Trim.TrimEnd(","c).Trim
  End Function

  Private Function GetNameFromAddress(ByVal pAddress As String) As String
    Dim vName As String
    Try
      ' Hides escaped quotes as \¤ so the quote search sees only real delimiters; they become
      ' plain quotes at the end. For example, "Smith \"Jo\"" <s@x> gives Smith "Jo".
      Dim pAddress2 As String = pAddress.Replace("\""", "\¤")
      vName = pAddress2
      If pAddress2.IndexOf("""") < pAddress2.LastIndexOf("""") Then
        vName = pAddress2.Substring(pAddress2.IndexOf("""") + 1, pAddress2.LastIndexOf("""") - pAddress2.IndexOf("""") - 1).Trim.Replace("\""", """")
      ElseIf pAddress2.IndexOf("<") > 0 AndAlso pAddress2.IndexOf("<") < pAddress2.LastIndexOf(">") Then
        vName = pAddress2.Substring(0, pAddress2.IndexOf("<")).Trim
      End If
      vName = vName.Replace("\¤", """")
      vName = vName.Replace("\(", "(")
      vName = vName.Replace("\)", ")")
      Return vName

    Catch
      Return pAddress
    End Try
  End Function

  Private Function GetEmailFromAddress(ByVal pAddress As String) As String
    Try
      ' Takes the trimmed text between the first < and the last >. Without such a pair, the whole
      ' input is the email.
      If pAddress.IndexOf("<") >= 0 AndAlso pAddress.IndexOf("<") < pAddress.LastIndexOf(">") Then
        Return pAddress.Substring(pAddress.IndexOf("<") + 1, pAddress.LastIndexOf(">") - pAddress.IndexOf("<") - 1).Trim
      Else
        Return pAddress
      End If
    Catch
      Return pAddress
    End Try
  End Function

  Public ReadOnly Property Name() As String
    Get
      Return Me.m_Name
    End Get
  End Property

  Public ReadOnly Property Email() As String
    Get
      Return Me.m_Email
    End Get
  End Property

  Public Property Recipient() As RecipientType
    Get
      Return Me.m_Recipient
    End Get
    Set(ByVal Value As RecipientType)
      Me.m_Recipient = Value
    End Set
  End Property

  Public Overrides Function ToString() As String
    If Me.m_Email Is Nothing Then
      Return ""
    End If
    If Me.m_Name Is Nothing Then
      Return Me.m_Email
    End If
    Return """" & Me.m_Name.Replace("""", "\""") & """ <" & Me.m_Email & ">"
  End Function
End Class
End Namespace
