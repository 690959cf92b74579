' A user control for choosing a sender mail address, plus a small display/value pair class. The
' constructor loads sender rows from the sviw_Mail_GetSenderEmailAddresses record source into
' gListValue and prefills cValue with the first row. The V button toggles a list box built from
' those same rows, and picking an entry copies it into cValue. When cValue or the list loses focus
' and the control is not read-only, the text is split into name and address, turned into a
' MailAddress kept in gAddress, and announced through ReturningAddress.
Imports System.Text.RegularExpressions
Imports DevExpress.XtraEditors

Namespace Common.MailInterface
''' <summary>
''' Pairs display text with an arbitrary value; ToString returns the display text, so list controls
''' show it while the value rides along.
''' </summary>
Public Class ListItem

    Private gDisplay As String
    Private gValue As Object

    Public ReadOnly Property Display() As String
        Get
            Return gDisplay
        End Get
    End Property

    Public ReadOnly Property Value() As Object
        Get
            Return gValue
        End Get
    End Property

    Public Sub New(ByVal Display As String, ByVal Value As Object)
        gDisplay = Display
        gValue = Value
    End Sub

    Public Overrides Function ToString() As String
        Return gDisplay
    End Function
    Public Function GetValue() As Object
        Return gValue
    End Function

End Class

Public Class FromAddress

    Public gAddress As System.Net.Mail.MailAddress

    ''' <summary>
    ''' Tracks whether the list box is shown, so each click on cButtonList flips between tripling
    ''' and restoring the height.
    ''' </summary>
    Private gExpanded As Boolean = False

    ''' <summary>
    ''' Key under which the list box is added to cPanelValue, so Create_Remove_List can find and
    ''' remove it again.
    ''' </summary>
    Private gListName As String = "cList"
    Private gListValue As DataTable = Nothing

    ''' <summary>
    ''' Starts True, so parsing on leave and the list button stay off until _SetReadOnly(False) is
    ''' called.
    ''' </summary>
    Private gReadOnly As Boolean = True

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim vAtbSource As New Braletix.Common.Data.afRecordSource("sviw_Mail_GetSenderEmailAddresses")
        vAtbSource.SelectColumns.Add("SenderEmail")
        vAtbSource.SelectColumns.Add("SenderName")

        Try
            gListValue = Braletix.Common.Data.afAccessLayer.GetData(vAtbSource)
            ' With no rows, Rows(0) throws, and the exception goes to CR3.HandleException with
            ' cValue left empty.
            If cValue.Text = "" Then
                cValue.Text = New System.Net.Mail.MailAddress(gListValue.Rows(0).Item("SenderEmail"), gListValue.Rows(0).Item("SenderName")).ToString
            End If
        Catch ex As System.Exception
            CR3.HandleException(ex)
        End Try

        cValue.Properties.ReadOnly = True
    End Sub

    ''' <summary>
    ''' Raised only from cValue_Leave, and only when the text parsed into a MailAddress.
    ''' </summary>
    Public Event ReturningAddress(ByVal Text As System.Net.Mail.MailAddress)

    Public WriteOnly Property _SetReadOnly() As Boolean
        Set(ByVal value As Boolean)
            cButtonList.Visible = Not (value)
            gReadOnly = value
            cValue.BackColor = cText.BackColor
        End Set
    End Property
    Public Property _Caption() As String
        Get
            Return cText.Text
        End Get
        Set(ByVal value As String)
            cText.Text = value
        End Set
    End Property

    Public WriteOnly Property _Address() As System.Net.Mail.MailAddress
        Set(ByVal value As System.Net.Mail.MailAddress)
            If value Is Nothing Then
                Exit Property
            End If
            ' A Nothing value is ignored above, so an address that was already set is kept.
            gAddress = value
            cValue.Text = gAddress.ToString
        End Set
    End Property

    ' events
    Private Sub cValue_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cValue.Leave

        '
        ' if the value is not a single Email address, mark the area to show error
        '
        If gReadOnly Then
            cValue.BackColor = cText.BackColor
            Exit Sub
        End If

        Dim vName As String = GetNameFromAddress(cValue.Text)
        Dim vAddress As String = GetEmailFromAddress(cValue.Text)
        Try
            gAddress = New System.Net.Mail.MailAddress(vAddress, vName)
            RaiseEvent ReturningAddress(gAddress)
        Catch ex As Exception
            ' When both parts are non-empty but MailAddress rejects them, the bad text stays and
            ' is shaded. Otherwise the text falls back to the last good gAddress, or is cleared if
            ' there is none.
            If vName IsNot Nothing And vAddress IsNot Nothing And vName <> "" And vAddress <> "" Then
                Dim vTitle As String = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.af_Mail_Error)
                Dim vMsg As String = String.Format(Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.af_Mail_EmailInvalid), vAddress)
                cValue.BackColor = System.Drawing.Color.LightSalmon
            ElseIf gAddress Is Nothing Then
                cValue.Text = ""
            Else
                cValue.Text = gAddress.ToString
            End If
        End Try
        cPanelButtons.Visible = False       'hide the expansion panel, to make the proper listbox resizing - docking top happen with sure
    End Sub

    Private Shared Function FormatFilter(ByRef vEnteredText As String) As String
        ' we return a valid string value from user entered filter
        vEnteredText = vEnteredText.Replace(";", ",")
        Dim vQuoted As Boolean = False
        For vCntr As Integer = 0 To vEnteredText.Length - 1
            Select Case vEnteredText.Substring(vCntr, 1)
                Case """"
                    vQuoted = Not vQuoted
                Case ","
                    If Not vQuoted Then
                        ' Mid assignment overwrites one character in place; it counts from 1,
                        ' hence vCntr + 1.
                        Mid(vEnteredText, vCntr + 1) = ";"
                    End If
            End Select
        Next

        Return vEnteredText
    End Function

    Private Function IsValidAddress(ByVal pAddress As String) As Boolean
        ' check that the email is in proper form
        ' return true if valid
        Dim vValid As Boolean = False

        Dim vRegex As String = "[a-zA-Z0-9!#$%&'*+/=?^_`{|}~-]+(?:\.[a-zA-Z0-9!#$%&'*+/=?^_`{|}~-]+)*@(?:[a-zA-Z0-9](?:[a-zA-Z0-9-]*[a-zA-Z0-9])?\.)+[a-zA-Z0-9](?:[a-zA-Z0-9-]*[a-zA-Z0-9])?"

        Dim vRegExpression As New Regex(vRegex)
        ' IsMatch is not anchored, so any text that merely contains an address-shaped substring
        ' passes.
        If vRegExpression.IsMatch(pAddress) Then vValid = True

        Return vValid
    End Function

    Private Function GetNameFromAddress(ByVal pAddress As String) As String
        ' parse and extract the name from the address
        GetNameFromAddress = ""
        Try
            ' Masks escaped quotes so they are not taken as the quote delimiters below. The
            ' masking is undone on the following lines.
            Dim vForWork As String = pAddress.Replace("\""", "\¤")
            Dim vWork As String = vForWork
            If vForWork.IndexOf("""") < vForWork.LastIndexOf("""") Then
                vWork = vForWork.Substring(vForWork.IndexOf("""") + 1, vForWork.LastIndexOf("""") - vForWork.IndexOf("""") - 1).Trim.Replace("\""", """")
            ElseIf vForWork.IndexOf("<") > 0 AndAlso vForWork.IndexOf("<") < vForWork.LastIndexOf(">") Then
                vWork = vForWork.Substring(0, vForWork.IndexOf("<")).Trim
            End If
            vWork = vWork.Replace("\¤", """")
            vWork = vWork.Replace("\(", "(")
            vWork = vWork.Replace("\)", ")")
            GetNameFromAddress = vWork
        Catch ex As Exception
            ' Reached when pAddress is Nothing, so Nothing is returned.
            GetNameFromAddress = pAddress
        End Try
    End Function

    Private Function GetEmailFromAddress(ByVal pAddress As String) As String
        ' parse and extract the email address from the address

        Try
            ' Takes the text between the first "<" and the last ">", trimmed. Without a proper
            ' pair, the whole input is treated as the address.
            If pAddress.IndexOf("<") >= 0 AndAlso pAddress.IndexOf("<") < pAddress.LastIndexOf(">") Then
                GetEmailFromAddress = pAddress.Substring(pAddress.IndexOf("<") + 1, pAddress.LastIndexOf(">") - pAddress.IndexOf("<") - 1).Trim
                Exit Function
            Else
                GetEmailFromAddress = pAddress
            End If

        Catch ex As Exception
            GetEmailFromAddress = pAddress
        End Try

    End Function

    Private Sub cButtonList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cButtonList.Click
        If Not gExpanded Then
            ' Height grows threefold to make room for the list, and the division below restores it
            ' (e.g. 20 to 60 and back to 20).
            Me.Height = Me.Height * 3
            cButtonList.Text = "/\"
            Create_Remove_List(True)
            gExpanded = True
        Else
            Me.Height = Me.Height / 3
            cButtonList.Text = "V"
            Create_Remove_List(False)
            gExpanded = False
        End If
        cValue.Focus()
    End Sub

    Private Sub Create_Remove_List(ByVal pCreate As Boolean)
        If pCreate Then
            Try
                cValue.Dock = DockStyle.Top
                Dim vListBox As New DevExpress.XtraEditors.ListBoxControl
                vListBox.Name = gListName
                vListBox.Dock = DockStyle.Fill
                ' The list shares cValue's Enter and Leave handlers, so focusing it keeps the
                ' button panel shown and leaving it parses cValue.
                AddHandler vListBox.Enter, AddressOf cValue_Enter
                AddHandler vListBox.Leave, AddressOf cValue_Leave
                AddHandler vListBox.SelectedIndexChanged, AddressOf ListBox_SelectedIndexChanged
                AddHandler vListBox.MouseDoubleClick, AddressOf ListBox_MouseClick
                ' and add the Addresses list box
                cPanelValue.Controls.Add(vListBox)
                vListBox.BringToFront()

                ' Rows are rendered through MailAddress.ToString, the same form the constructor
                ' puts in cValue. Any failure while filling leaves a partial list with no message.
                For Each vRow As DataRow In gListValue.Rows
                    Dim vMailAddress As New Net.Mail.MailAddress(vRow("SenderEmail"), vRow("SenderName"))
                    vListBox.Items.Add(vMailAddress.ToString)
                Next
            Catch ex As Exception

            End Try
        Else
            Dim vOldList As Control = cPanelValue.Controls(gListName)
            cPanelValue.Controls.RemoveByKey(gListName)
            ' Disposal is queued with BeginInvoke because this branch can run from the list's own
            ' double-click handler. Disposing it at once would destroy the control while its event
            ' is still being handled.
            If vOldList IsNot Nothing Then Me.BeginInvoke(New MethodInvoker(AddressOf vOldList.Dispose))
            cValue.Dock = DockStyle.Fill
        End If

    End Sub

    '
    ' get the clicked value in the listbox to the
    ' text box, which will serve as filter
    '
    Private Sub ListBox_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            Dim vBox As DevExpress.XtraEditors.ListBoxControl = sender
            cValue.Text = vBox.SelectedItem.ToString
            ' Collapses the list after a double-click, as if the button had been pressed.
            cButtonList_Click(Nothing, Nothing)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ListBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim vBox As DevExpress.XtraEditors.ListBoxControl = sender
            ' Each selection change copies the entry into cValue. A Nothing selection throws and
            ' is ignored.
            cValue.Text = vBox.SelectedItem.ToString
        Catch ex As Exception

        End Try
    End Sub
    Private Sub FromAddress_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        cPanelButtons.Visible = False
        cButtonList.Text = "V"

        ' The constructor already sets ReadOnly to True, so the greyed colour applies unless that
        ' setting was changed before Load.
        If cValue.Properties.ReadOnly Then
            cValue.BackColor = cText.BackColor
        End If
    End Sub

    Private Sub cValue_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cValue.Enter
        If gReadOnly Then
            cValue.BackColor = cText.BackColor
            Exit Sub
        End If
        ' Shows the button panel, which cValue_Leave hides again.
        cPanelButtons.Visible = True
    End Sub
End Class
End Namespace
