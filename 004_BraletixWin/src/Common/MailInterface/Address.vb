' A user control that edits one recipient list as free text in cValue, backed by a
' MailAddressCollection. Setting _CollectionType points gAddressCollection at gTo, gCc or gBcc and
' shows its contents. While typing, EditValueChanged splits the text on unquoted separators,
' colors the box by a regex check and raises Intelisience_Show for the last entry. On Leave the
' text is reparsed into the collection, and ReturningAddressCollection is raised only if no entry
' failed. Reload and Reload_from_Filter rewrite the text with gReloading set so no suggestion
' event fires.
Imports System.Net.Mail
Imports System.Text.RegularExpressions
Namespace Common.MailInterface
Public Class Address

#Region "Define"
    Dim gEnabledButtonBar As Boolean = True
    ''' <summary>
    ''' After _CollectionType is set, this refers to the same object as gTo, gCc or gBcc, so
    ''' clearing or adding here changes that list, which is also handed to AddressBook.
    ''' </summary>
    Public gAddressCollection As New MailAddressCollection
    Public gTo As New MailAddressCollection
    Public gCc As New MailAddressCollection
    Public gBcc As New MailAddressCollection
    ''' <summary>
    ''' True only while code rewrites cValue.Text, so the resulting EditValueChanged does not raise
    ''' Intelisience_Show.
    ''' </summary>
    Dim gReloading As Boolean = False

    Event ReturningAddressCollection(ByVal Text As MailAddressCollection)
    Event Refresh_Recipients()
    Event Intelisience_Show(ByVal pFilter As String, ByVal pObject As Address)
    Event Intelisience_Not_Show()
    Event Key_pressed(ByVal pKey As Keys)


    ''' <summary>
    ''' The Enter, Leave and EditValueChanged handlers all exit early when read-only, so no parsing
    ''' or coloring happens.
    ''' </summary>
    Public WriteOnly Property _SetReadOnly() As Boolean
        Set(ByVal value As Boolean)
            cValue.Properties.ReadOnly = value
            If cValue.Properties.ReadOnly Then cValue.BackColor = cText.BackColor
        End Set
    End Property
    Public Property _Caption() As String
        Get
            Return cText.Text
        End Get
        Set(ByVal Text As String)
            cText.Text = Text
        End Set
    End Property
    Public ReadOnly Property _TextBox_Width() As Integer
        Get
            Return cValue.Width
        End Get
    End Property
    Public ReadOnly Property _TextBox_Left() As Integer
        Get
            Return cText.Width + 6
        End Get
    End Property
    ''' <summary>
    ''' Nothing keeps the current collection but still refreshes the text; an unknown name such as
    ''' "Reply" gets a new collection not shared with gTo, gCc or gBcc.
    ''' </summary>
    Public WriteOnly Property _CollectionType() As String
        Set(ByVal Text As String)
            If Text IsNot Nothing Then
                Select Case Text
                    Case "To"
                        gAddressCollection = gTo
                    Case "Cc"
                        gAddressCollection = gCc
                    Case "Bcc"
                        gAddressCollection = gBcc
                    Case Else
                        gAddressCollection = New MailAddressCollection
                End Select
            End If
            ' MailAddressCollection.ToString joins entries with commas, which FormatFilter later
            ' turns back into semicolons.
            cValue.Text = gAddressCollection.ToString
        End Set
    End Property
    Public Property _EnableButtonBar() As Boolean
        Get
            Return gEnabledButtonBar
        End Get
        Set(ByVal Value As Boolean)
            gEnabledButtonBar = Value
        End Set
    End Property

#End Region


#Region "Me"
    Private Sub Address_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If cValue.Properties.ReadOnly Then cValue.BackColor = cText.BackColor
        cPanelButtons.Visible = False
    End Sub

    Private Sub cValue_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cValue.Enter
        If cValue.Properties.ReadOnly Then cValue.BackColor = cText.BackColor : Exit Sub
        If gEnabledButtonBar Then cPanelButtons.Visible = True
    End Sub
    Private Sub cValue_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cValue.Leave
        If cValue.Properties.ReadOnly Then cValue.BackColor = cText.BackColor : Exit Sub
        cPanelButtons.Visible = False
        ' The parentheses pass a copy of the text, so the ByRef FormatFilter does not alter
        ' cValue.Text.
        Dim AddressCols As String() = FormatFilter((cValue.Text)).Split(";")
        Dim Ok_AddressCollection As Boolean = True
        ' The collection is cleared first, so after a failed entry it holds only the entries that
        ' did parse.
        gAddressCollection.Clear()
        For Each Value As String In AddressCols
            Dim Personal As String = GetNameFromAddress(Value)
            Dim Address As String = GetEmailFromAddress(Value)
            Try
                gAddressCollection.Add(New MailAddress(Address, Personal))
            Catch ex As Exception
                ' A nonblank entry that MailAddress rejects warns and marks the box; a blank
                ' entry, such as after a trailing ";", is skipped unless the whole text is empty.
                If Not Personal Is Nothing And Not Address Is Nothing And Not Personal = "" And Not Address = "" Then
                    Dim cCaption As String = Braletix.Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_Error)
                    Dim cMsg As String = String.Format(Braletix.Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_EmailInvalid), Address)
                    cValue.BackColor = Color.LightSalmon
                    MessageBox.Show(cMsg, cCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Ok_AddressCollection = False
                Else
                    If cValue.Text Is Nothing Or cValue.Text = "" Then
                        Ok_AddressCollection = False
                    End If
                End If
            End Try
        Next
        ' Empty text also ends here with the flag False: the collection is left cleared but no
        ' event is raised.
        If Ok_AddressCollection Then
            RaiseEvent ReturningAddressCollection(gAddressCollection)
        End If
    End Sub
    Private Sub cValue_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cValue.EditValueChanged
        If cValue.Properties.ReadOnly Then cValue.BackColor = cText.BackColor : Exit Sub
        Dim EMailAddressCollection As String()
        Dim IsCorrect As Boolean
        Dim AddressCell As String = Nothing

        ' Split always yields at least one element, so AddressCell is never Nothing after the loop
        ' and ends as the last entry.
        EMailAddressCollection = FormatFilter((cValue.Text)).Split(";")
        IsCorrect = True
        For Each AddressCell In EMailAddressCollection
            If IsValidAddress(AddressCell) = False And cValue.Text <> "" Then IsCorrect = False
        Next
        If AddressCell.Length > 2 And gReloading = False Then
            RaiseEvent Intelisience_Show(AddressCell, Me)
        Else
            RaiseEvent Intelisience_Not_Show()
        End If

        If IsCorrect = True Then
            cValue.BackColor = Color.White
        Else
            cValue.BackColor = Color.LightSalmon
        End If
    End Sub
    Public Sub Reload()
        gReloading = True
        cValue.Text = gAddressCollection.ToString
        gReloading = False
    End Sub

    Public Sub Reload_from_Filter(ByVal pFilter As String)


        gReloading = True
        Try
            ' A pFilter that MailAddress cannot parse throws here and nothing is removed, but the
            ' text is still rewritten below.
            Dim removeAddress As New MailAddress(pFilter, "")
            For Each existing As MailAddress In gAddressCollection
                If String.Equals(existing.Address, removeAddress.Address, StringComparison.OrdinalIgnoreCase) Then
                    gAddressCollection.Remove(existing)
                    ' Only the first case-insensitive match is removed, and leaving the loop at
                    ' once avoids enumerating a collection just modified.
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
        cValue.Text = gAddressCollection.ToString
        cValue.Focus()
        ' Puts the caret after the rewritten text.
        cValue.Select(cValue.Text.Length, 0)
        gReloading = False
    End Sub

    Public Shared Function FormatFilter(ByRef vEnteredText As String) As String
        vEnteredText = vEnteredText.Replace(";", ",")
        Dim Quoted As Boolean = False
        For i As Integer = 0 To vEnteredText.Length - 1
            Select Case vEnteredText.Substring(i, 1)
                Case """"
                    Quoted = Not Quoted
                Case ","
                    ' The Mid statement replaces only as many characters as ";" has, so just the
                    ' one comma changes.
                    If Not Quoted Then Mid(vEnteredText, i + 1, Integer.MaxValue) = ";"
            End Select
        Next
        Return vEnteredText
    End Function
    Private Function IsValidAddress(ByVal pAddress As String) As Boolean
        Dim Matcher As New Regex("[a-zA-Z0-9!#$%&'*+/=?^_`{|}~-]+(?:\.[a-zA-Z0-9!#$%&'*+/=?^_`{|}~-]+)*@(?:[a-zA-Z0-9](?:[a-zA-Z0-9-]*[a-zA-Z0-9])?\.)+[a-zA-Z0-9](?:[a-zA-Z0-9-]*[a-zA-Z0-9])?")
        IsValidAddress = False
        If Matcher.IsMatch(pAddress) Then IsValidAddress = True
    End Function
    Private Function GetNameFromAddress(ByVal pAddress As String) As String
        Try
            ' Escaped quotes are swapped for a placeholder so they are not taken as name
            ' delimiters, then restored as plain quotes below.
            Dim Spaced As String = pAddress.Replace("\""", "\¤")
            Dim Result As String = Spaced
            If Spaced.IndexOf("""") < Spaced.LastIndexOf("""") Then
                Result = Spaced.Substring(Spaced.IndexOf("""") + 1, Spaced.LastIndexOf("""") - Spaced.IndexOf("""") - 1).Trim.Replace("\""", """")
            ElseIf Spaced.IndexOf("<") > 0 AndAlso Spaced.IndexOf("<") < Spaced.LastIndexOf(">") Then
                Result = Spaced.Substring(0, Spaced.IndexOf("<")).Trim
            End If
            Result = Result.Replace("\¤", """")
            Result = Result.Replace("\(", "(")
            Result = Result.Replace("\)", ")")
            GetNameFromAddress = Result
        Catch
            GetNameFromAddress = pAddress
        End Try
    End Function
    Private Function GetEmailFromAddress(ByVal pAddress As String) As String
        Try
            ' Takes the trimmed text between the first "<" and the last ">"; otherwise the entry
            ' is returned untrimmed.
            If pAddress.IndexOf("<") >= 0 AndAlso pAddress.IndexOf("<") < pAddress.LastIndexOf(">") Then
                Return pAddress.Substring(pAddress.IndexOf("<") + 1, pAddress.LastIndexOf(">") - pAddress.IndexOf("<") - 1).Trim
            Else
                Return pAddress
            End If
        Catch ex As Exception
            Return pAddress
        End Try
    End Function
#End Region

#Region "Button AddressList"
    Private Sub cButtonAdresses_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cButtonAdresses.Click
        ' The dialog gets the same three collections, so on OK the control only signals
        ' Refresh_Recipients rather than copying data back.
        Dim cAddressBook As New AddressBook(gTo, gCc, gBcc)
        cAddressBook.ShowDialog()
        If cAddressBook.DialogResult = Windows.Forms.DialogResult.OK Then
            RaiseEvent Refresh_Recipients()
        End If
        cAddressBook.Dispose()
        cValue.Focus()
    End Sub
#End Region

#Region "Key Links"
    Private Sub cValue_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cValue.KeyDown
        ' Only these four keys are forwarded, and the key is not marked handled, so the editor
        ' still processes it.
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Escape Or e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Then
            RaiseEvent Key_pressed(e.KeyCode)
        End If
    End Sub
#End Region

End Class
End Namespace
