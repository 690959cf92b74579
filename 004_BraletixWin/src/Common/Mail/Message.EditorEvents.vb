' Handles user interaction in the mail editor form: resolving typed recipients, an inline
' suggestion popup for the To, Cc and Bcc boxes, rich text formatting of the HTML body, priority
' selection and resending. While the user types a recipient, the TextChanged handler normalises
' the separators and passes the last typed segment to Validate_Window. ProcessTabKey copies a
' chosen suggestion back into the box. AutoCompleteMany turns each segment into NameEmail entries
' and, through ClearType, replaces every entry of that recipient type in Recipients. The popup is
' a child control stored under the key gValidate_Window_ID; it is removed when Tab is processed
' with Leave_Ok true or when one of the editing fields is entered.
Imports Braletix.Common.Data

Namespace Common.Mail
Partial Public Class Message
    Inherits Braletix.Win.Forms.afForm

#Region " Declarations "

    ''' <summary>
    ''' Handler signature that carries the reference string of a deleted message.
    ''' </summary>
    Public Delegate Sub MessageDeletedEventHandler(ByVal pMessageRef As String)
    Public Delegate Sub FilesUploadCompletedEventHandler()

#End Region

#Region " Eventhandler routines "
    ''' <summary>
    ''' Resolves each ';'-separated entry of the box into a NameEmail of pRecipientType. An entry
    ''' that passes IsValidAddress is taken as it is. Any other entry is looked up by the stored
    ''' procedure: one row is used directly, and several rows open an AddressPicker. An entry with
    ''' no match, or a cancelled picker, is dropped without notice.
    ''' </summary>
    Private Sub AutoCompleteMany(ByVal pSourceTextBox As DevExpress.XtraEditors.TextEdit, ByVal pRecipientType As RecipientType)
        Try
            ' Empty text leaves both Recipients and the box untouched.
            If pSourceTextBox.Text.Length > 0 Then
                Me.Cursor = Cursors.WaitCursor

                Dim Recipient As NameEmail
                Dim wsourceText As String = pSourceTextBox.Text
                wsourceText = FormatForSplit(wsourceText)

                Dim wLoopNameEMail As String
                Dim wNewNameEmailCollection As New NameEmailCollection
                Dim wNewNameEmailArray() As String = Split(wsourceText, ";")

                For Each wLoopNameEMail In wNewNameEmailArray
                    wLoopNameEMail = Trim(wLoopNameEMail)

                    If IsValidAddress(wLoopNameEMail) Then
                        ' Basic check before we lookup a email address in the database !
                        Recipient = New NameEmail(wLoopNameEMail)
                        Recipient.Recipient = pRecipientType
                        wNewNameEmailCollection.Add(Recipient)
                    Else
                        Dim pParams As New afProcedureCall("sstp_afCR3Mail_GetContactsFromSearchstring")
                        pParams.Parameters.Add("SearchFor", wLoopNameEMail)
                        ' The code reads the first table of the result, so the procedure must
                        ' return at least one table.
                        Dim ds As DataSet = afAccessLayer.ExecProcedure(pParams)

                        ' Exactly one match is taken without asking; its Name and EMailAddress
                        ' columns become the recipient.
                        If ds.Tables(0).Rows.Count = 1 Then
                            ' This son-of-a-gun has found one match already, so let's just insert the records and be done with it !
                            Recipient = New NameEmail(CStr(ds.Tables(0).Rows(0)("Name")), CStr(ds.Tables(0).Rows(0)("EMailAddress")), pRecipientType)
                            wNewNameEmailCollection.Add(Recipient)
                        ElseIf ds.Tables(0).Rows.Count > 0 Then
                            ' More than one match, so let's pop up a search dialog.
                            Dim wFrm As New AddressPicker()
                            wFrm.cContactsFilterForTxt.EditValue = wLoopNameEMail
                            ' Runs the picker's search before the dialog opens, so the grid is
                            ' already filtered to the typed text.
                            wFrm.cContactsSearch_LinkClicked(Nothing, Nothing)
                            wFrm.cContactsMembersGrid.Focus()
                            wFrm.ShowDialog()
                            wFrm.Focus()
                            If wFrm.DialogResult = Windows.Forms.DialogResult.OK Then
                                Dim wSelectedContactsRow As DataRow = wFrm.stbx_Mail_Contacts.CurrentRow
                                ' The display name is built as "LastName, FirstName", for example
                                ' "Doe, John".
                                Recipient = New NameEmail(CStr(wSelectedContactsRow("LastName") + ", " + wSelectedContactsRow("FirstName")), CStr(wSelectedContactsRow("EMailAddress")), pRecipientType)
                                Recipient.Recipient = pRecipientType
                                wNewNameEmailCollection.Add(Recipient)
                            End If
                        End If
                    End If
                Next
                ' Recipients change only when at least one entry resolved; the box is then
                ' rewritten with the collection's own text form, and focus moves on.
                If wNewNameEmailCollection.Count <> 0 Then
                    Recipients = ClearType(Recipients, pRecipientType)
                    Recipients.Add(wNewNameEmailCollection, pRecipientType)
                    pSourceTextBox.EditValue = wNewNameEmailCollection.ToString
                    Go_To_Another_Control(pRecipientType)
                End If
            End If
        Catch ex As Exception
            ' Any failure, including a database error, goes to the shared handler; the Finally
            ' block always restores the cursor.
            CR3.HandleException(ex)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Builds a new collection that keeps every entry whose type differs from pRecipientType, and
    ''' leaves the input unchanged. For example, To a, Cc b with To cleared gives just Cc b.
    ''' </summary>
    Private Function ClearType(ByVal pNameEmailCollection As NameEmailCollection, ByVal pRecipientType As RecipientType) As NameEmailCollection
        Dim wThisNameEmail As NameEmail
        Dim wReturnValue As New NameEmailCollection()
        For Each wThisNameEmail In pNameEmailCollection
            If Not wThisNameEmail.Recipient = pRecipientType Then
                wReturnValue.Add(wThisNameEmail)
            End If
        Next wThisNameEmail
        Return wReturnValue
    End Function 'ClearType

    ''' <summary>
    ''' Normalises separators in place (the argument is ByRef). Every ';' first becomes ',', and
    ''' then each comma outside double quotes becomes ';'. For example, "Doe, John" &lt;j@x&gt;; a@b
    ''' goes through "Doe, John" &lt;j@x&gt;, a@b and comes back with only the second comma turned
    ''' into ';', so a quoted display name stays one entry.
    ''' </summary>
    Private Shared Function FormatFilter(ByRef vEnteredText As String) As String
        vEnteredText = vEnteredText.Replace(";", ",")

        Dim lookForInitialDoubleQuotes As Boolean = False

        For i As Integer = 0 To vEnteredText.Length - 1
            Dim vLetter As String = vEnteredText.Substring(i, 1)
            Select Case vLetter
                Case """"
                    ' Each quote toggles the inside-quotes state, so an unmatched quote protects
                    ' every later comma.
                    lookForInitialDoubleQuotes = Not lookForInitialDoubleQuotes
                Case ","
                    If Not lookForInitialDoubleQuotes Then
                        ' Mid$ overwrites one character at the 1-based position i+1, so the length
                        ' stays the same and the loop bound remains valid.
                        Mid$(vEnteredText, i + 1) = ";"
                    End If
                Case Else
                    'DO NOTHING
            End Select
        Next
        Return vEnteredText
    End Function 'FormatFilter

    Private Sub cToCcBcc_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cTo.TextChanged, cCc.TextChanged, cBcc.TextChanged
        Dim wTextEdit As DevExpress.XtraEditors.TextEdit
        wTextEdit = CType(sender, DevExpress.XtraEditors.TextEdit)
        Dim wFilter As String = wTextEdit.Text
        ' FormatFilter also rewrites wFilter, which is then written back into the box.
        Dim newFilter As String = FormatFilter(wFilter)
        wTextEdit.Text = wFilter
        Dim aMessage() As String = newFilter.Split(New Char() {";"c})
        ' Only the text after the last separator, the entry being typed, goes to the suggestion
        ' popup together with the owning box.
        Me.Validate_Window(aMessage(aMessage.Length - 1).Trim, sender)
    End Sub 'cToCcBcc_TextChanged

    Private Function Leave_Ok() As Boolean
        Dim wValidate_Window As Validate_Window = Nothing

        Leave_Ok = True
        Try
            ' If no popup exists under the key, the cast or lookup throws and the catch returns
            ' True.
            wValidate_Window = CType(Controls(gValidate_Window_ID), Validate_Window)
            ' Every branch, the catch included, returns True.
            If wValidate_Window.pChoisen Then
                Leave_Ok = True
            Else
                Leave_Ok = True
            End If
        Catch ex As Exception
            'Nei, ikke gjora...
            wValidate_Window = Nothing
            Leave_Ok = True
        End Try
    End Function

    ''' <summary>
    ''' When Tab is pressed and a suggestion was chosen in the popup, the chosen text replaces the
    ''' last ';' segment of the owning box. For example, the segments "a@x" and " jo" become "a@x;"
    ''' followed by the list text. The caret then moves to the end and the choice flag is reset, so
    ''' the next Tab does not apply it again.
    ''' </summary>
    Protected Overloads Overrides Function ProcessTabKey(ByVal forward As Boolean) As Boolean
        Dim wValidate_Window As Validate_Window

        wValidate_Window = Get_Validate_Window()
        If Not wValidate_Window Is Nothing Then
            If wValidate_Window.pChoisen Then
                Dim wTextEdit As DevExpress.XtraEditors.TextEdit = CType(wValidate_Window.pOwner, DevExpress.XtraEditors.TextEdit)
                Dim wFilter As String = wTextEdit.Text
                Dim newFilter As String = FormatForSplit(wFilter)
                wTextEdit.Text = wFilter
                Dim aMessage() As String = newFilter.Split(New Char() {";"c})
                ' With a single segment, the whole box is replaced by the chosen text.
                If aMessage.Length > 1 Then
                    Dim newFilter_ As String = ""
                    aMessage(aMessage.Length - 1) = wValidate_Window.cList.Text
                    For Each tmp As String In aMessage
                        If newFilter_ = "" Then
                            newFilter_ = tmp
                        Else
                            newFilter_ = newFilter_ & ";" & tmp
                        End If
                    Next
                    CType(wValidate_Window.pOwner, DevExpress.XtraEditors.TextEdit).Text = newFilter_
                Else
                    CType(wValidate_Window.pOwner, DevExpress.XtraEditors.TextEdit).Text = wValidate_Window.cList.Text
                End If
                CType(wValidate_Window.pOwner, DevExpress.XtraEditors.TextEdit).Select(CType(wValidate_Window.pOwner, DevExpress.XtraEditors.TextEdit).Text.Length, 0)
                wValidate_Window.pChoisen = False
            End If
        End If
        ProcessTabKey = True

        'Validate leave code
        ProcessTabKey = Me.Leave_Ok()
        If ProcessTabKey Then
            ' Removes the popup so that it does not stay open over the next field.
            Me.Controls.RemoveByKey(gValidate_Window_ID)
        End If

        'Funksjonsresultat
        Return MyBase.ProcessTabKey(forward)
    End Function

    Private Sub Enter_The_Control(ByVal sender As Object, ByVal e As System.EventArgs) Handles cTo.Enter, cCc.Enter, cBcc.Enter, cFrom.Enter, cSubject.Enter, cMessageHTML.GotFocus
        'Atterenn dei tekstboksane vi validerer
        Dim wValidate As Boolean = True

        ' Entering any field of the form closes a popup left from another box.
        wValidate = Me.Leave_Ok()
        If wValidate Then
            Controls.RemoveByKey(gValidate_Window_ID)
        End If
    End Sub

    Private Sub cButtonBold_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cButtonBold.Click
        ' Formatting commands act on the current selection in the body's HTML document; focus is
        ' then returned so that typing continues there.
        cMessageHTML.Document.ExecCommand("bold", False, Nothing)
        cMessageHTML.Focus()
    End Sub

    Private Sub cButtonItalic_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cButtonItalic.Click
        cMessageHTML.Document.ExecCommand("italic", False, Nothing)
        cMessageHTML.Focus()
    End Sub

    Private Sub cButtonUndeline_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cButtonUndeline.Click
        cMessageHTML.Document.ExecCommand("underline", False, Nothing)
        cMessageHTML.Focus()
    End Sub

    Private Sub cPriorityHight_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cPriorityHight.ItemClick
        ' The chosen priority is stored first; SetPriority then shows it.
        _MessageInfo._Priority = Priority.Hight
        SetPriority()
    End Sub

    Private Sub cPriorityNormal_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cPriorityNormal.ItemClick
        _MessageInfo._Priority = Priority.Normal
        SetPriority()
    End Sub

    Private Sub cPriorityLow_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cPriorityLow.ItemClick
        _MessageInfo._Priority = Priority.Low
        SetPriority()
    End Sub

    ''' <summary>
    ''' Copies the caption and image of the matching menu item onto the priority button; any value
    ''' other than Hight or Low is shown as Normal.
    ''' </summary>
    Private Sub SetPriority()
        Select Case _MessageInfo._Priority
            Case Priority.Hight
                cPriority.Caption = cPriorityHight.Caption
                cPriority.ImageIndex = cPriorityHight.ImageIndex
            Case Priority.Low
                cPriority.Caption = cPriorityLow.Caption
                cPriority.ImageIndex = cPriorityLow.ImageIndex
            Case Else
                cPriority.Caption = cPriorityNormal.Caption
                cPriority.ImageIndex = cPriorityNormal.ImageIndex
        End Select
    End Sub

    Private Sub cButtonColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cButtonColor.Click
        Dim cColorDialog As New ColorDialog()
        If cColorDialog.ShowDialog() = DialogResult.OK Then
            ' ToOle gives a BGR-ordered integer, so pure red (255,0,0) is sent as 255.
            cMessageHTML.Document.ExecCommand("ForeColor", False, ColorTranslator.ToOle(cColorDialog.Color))
        End If
        cMessageHTML.Focus()
    End Sub

    Private Sub cTabPanel_SelectedPageChanged(ByVal sender As Object, ByVal e As DevExpress.XtraTab.TabPageChangedEventArgs) Handles cTabPanel.SelectedPageChanged

    End Sub

    ''' <summary>
    ''' Keeps the editor on its own content: any navigation other than about:blank is cancelled.
    ''' Http, https and mailto targets are opened outside the form through Explorer.exe, and other
    ''' schemes are simply blocked.
    ''' </summary>
    Private Sub cMessageHTML_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles cMessageHTML.Navigating
        If e.Url.AbsoluteUri <> "about:blank" Then
            If e.Url.Scheme = Uri.UriSchemeHttp OrElse e.Url.Scheme = Uri.UriSchemeHttps OrElse e.Url.Scheme = Uri.UriSchemeMailto Then
                System.Diagnostics.Process.Start("Explorer.exe", e.Url.AbsoluteUri)
            End If
            e.Cancel = True
        End If
    End Sub
#End Region


#Region " Private routines "
    ''' <summary>
    ''' Closes this form, then opens a new Message for the same message reference in Failed mode.
    ''' </summary>
    Private Sub cResend_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cResend.ItemClick

        Me.Close()
        Dim wFrm As Message
        wFrm = New Message(gMessageRef, MailMessageModes.Failed)
        wFrm.Show()

    End Sub

#End Region


    Private Sub cComboboxFontName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cComboboxFontName.SelectedIndexChanged
        'cComboboxFontName
        cMessageHTML.Document.ExecCommand("fontname", False, cComboboxFontName.Text)
        cMessageHTML.Focus()
    End Sub

    ''' <summary>
    ''' Maps the combo's names to HTML font sizes 1 to 7; Large is 5, so size 4 is never used, and
    ''' unknown text falls back to 3.
    ''' </summary>
    Private Sub cComboFontSize_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cComboFontSize.SelectedIndexChanged
        Dim size As Integer = 3  'Default Font Size
        Select Case cComboFontSize.Text
            Case "X-Small"
                size = 1
            Case "Small"
                size = 2
            Case "Normal"
                size = 3
            Case "Large"
                size = 5
            Case "X-Large"
                size = 6
            Case Else
                size = 3
        End Select
        cMessageHTML.Document.ExecCommand("fontsize", False, size)
        cMessageHTML.Focus()
    End Sub

    Private Sub cButtonAddImage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cButtonAddImage.Click
        Dim wFileDialog As New OpenFileDialog()
        Dim wResult As DialogResult
        wResult = wFileDialog.ShowDialog()
        If (wResult = DialogResult.OK) Then
            ' Inserts the chosen local file path as the image source.
            cMessageHTML.Document.ExecCommand("InsertImage", False, wFileDialog.FileName)
        End If
        cMessageHTML.Focus()
    End Sub

    Private Sub cButtonLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cButtonLink.Click
        ' Wraps the selection in a link with a fixed target; the user is not asked for an address.
        cMessageHTML.Document.ExecCommand("createlink", False, "www.vendor.example")
        cMessageHTML.Focus()
    End Sub

    Private Sub cButton_Bullets_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cButton_Bullets.Click
        ' Toggles a bulleted list at the selection; the ordered-list button below does the same
        ' with numbers.
        cMessageHTML.Document.ExecCommand("InsertUnorderedList", False, Nothing)
        cMessageHTML.Focus()
    End Sub

    Private Sub cButton_NumberedList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cButton_NumberedList.Click
        cMessageHTML.Document.ExecCommand("InsertOrderedList", False, Nothing)
        cMessageHTML.Focus()
    End Sub


End Class
End Namespace
