' Wraps a RichTextBox in a user control with a DevExpress toolbar for bold, italic, underline,
' strikeout, alignment, font family, size, colour, undo/redo and the clipboard. Toolbar clicks and
' editor changes go to the Change* methods. For a selection longer than one character, or one
' whose font is mixed, these copy the selected RTF into a hidden scratch box, edit it one
' character at a time and paste it back, so each character keeps its other attributes. Every
' selection change calls UpdateToolbar, which reads the shared formatting through GetFontDetails
' and sets the editors while gSuspendFontUpdates is raised, so that writing the editors does not
' feed back into the text. The Rtf property and the RtfChanged event expose the content for data
' binding.
Imports System.ComponentModel
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors

Namespace Controls
    <DefaultProperty("Rtf"), ToolboxItem(False)> Partial Public Class afRichTextBox

        ''' <summary>
        ''' Scratch RichTextBox, never placed on the form, shared by the Change* methods and
        ''' GetFontDetails; each of them overwrites its Rtf first, so nothing carries over between
        ''' calls.
        ''' </summary>
        Private gRTBTemp As New RichTextBox
        ''' <summary>
        ''' Raised by UpdateToolbar while it writes the font, colour and size editors; every Change*
        ''' method returns early while it is set, so those writes are not applied back to the text
        ''' as edits.
        ''' </summary>
        Private gSuspendFontUpdates As Boolean

        <Description("Content in Rtf format"), Category("VelrevanR3"), Bindable(True), SettingsBindable(True)> _
        Public Property Rtf() As String
            Get
                Dim RtfText As String = cRichTextBox.Rtf
                ' A trailing null character is removed. Only the last character is removed.
                If RtfText.EndsWith(vbNullChar) Then
                    RtfText = RtfText.Substring(0, RtfText.Length - 1)
                End If
                Return RtfText
            End Get
            Set(ByVal cValue As String)
                Dim RtfText As String = cValue
                ' Assigning the same RTF again returns here, so no toolbar refresh and no
                ' RtfChanged event happen when a binding writes back an unchanged value.
                If RtfText = cRichTextBox.Rtf Then Return
                cRichTextBox.Rtf = RtfText
                UpdateToolbar()
                RaiseEvent RtfChanged(Me, System.EventArgs.Empty)
            End Set
        End Property

        <Category("VelrevanR3")> Public Event RtfChanged As EventHandler
        <Category("VelrevanR3")> Public Event SelectionChanged As EventHandler

        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call
            cColorEdit.EditValue = Color.Black
            UpdateToolbar()
        End Sub

        ''' <summary>
        ''' Sets the colour editor again and loads the font editor with the control's base font
        ''' name, not the selection's font.
        ''' </summary>
        Private Sub afRichTextBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Me.DoubleBuffered = True
            cColorEdit.EditValue = Color.Black
            cFontEdit.EditValue = cRichTextBox.Font.Name
        End Sub

        ''' <summary>
        ''' Replaces the font family of the selection and keeps each character's own size and style.
        ''' </summary>
        Private Sub ChangeFont(ByVal vFontFamily As String)
            If gSuspendFontUpdates Then Return
            Dim vOldSelectionStart As Integer = Me.cRichTextBox.SelectionStart
            Dim vSelLength As Integer = Me.cRichTextBox.SelectionLength
            Dim vSelStart As Integer = 0

            ' Fast path for a caret or a single character with one uniform font; at a bare caret
            ' the new font applies to text typed next.
            If vSelLength <= 1 AndAlso Me.cRichTextBox.SelectionFont IsNot Nothing Then
                Me.cRichTextBox.SelectionFont = New Font(vFontFamily, Me.cRichTextBox.SelectionFont.Size, Me.cRichTextBox.SelectionFont.Style)
                Exit Sub
            End If

            ' The copied RTF starts at position 0 in the scratch box, which is why vSelStart is 0;
            ' for a 5-character selection the loop visits scratch positions 0 to 4, each as a
            ' one-character selection.
            Me.gRTBTemp.Rtf = Me.cRichTextBox.SelectedRtf
            For i As Integer = 0 To vSelLength - 1
                Me.gRTBTemp.Select(vSelStart + i, 1)
                Me.gRTBTemp.SelectionFont = New Font(vFontFamily, Me.gRTBTemp.SelectionFont.Size, Me.gRTBTemp.SelectionFont.Style)
            Next

            ' Selects the whole edited range in the scratch box, and its RTF replaces the original
            ' selection in one assignment.
            Me.gRTBTemp.Select(vSelStart, vSelLength)
            Me.cRichTextBox.SelectedRtf = Me.gRTBTemp.SelectedRtf
            ' Restores the original start and length so that the user's selection stays
            ' highlighted after the replacement.
            Me.cRichTextBox.Select(vOldSelectionStart, vSelLength)
        End Sub

        ''' <summary>
        ''' Add ORs the flag into each character's style and otherwise masks it out; for example
        ''' Bold Or Italic with Style Bold and Add False leaves Italic only.
        ''' </summary>
        Private Sub ChangeFontStyle(ByVal Style As FontStyle, ByVal Add As Boolean)
            If gSuspendFontUpdates Then Return
            Dim vOldSelectionStart As Integer = Me.cRichTextBox.SelectionStart
            Dim vSelLength As Integer = Me.cRichTextBox.SelectionLength
            Dim vSelStart As Integer = 0

            If vSelLength <= 1 AndAlso Me.cRichTextBox.SelectionFont IsNot Nothing Then
                If Add Then
                    Me.cRichTextBox.SelectionFont = New Font(Me.cRichTextBox.SelectionFont, Me.cRichTextBox.SelectionFont.Style Or Style)
                Else
                    Me.cRichTextBox.SelectionFont = New Font(Me.cRichTextBox.SelectionFont, Me.cRichTextBox.SelectionFont.Style And Not Style)
                End If
                Exit Sub
            End If

            Me.gRTBTemp.Rtf = Me.cRichTextBox.SelectedRtf
            For i As Integer = 0 To vSelLength - 1
                Me.gRTBTemp.Select(vSelStart + i, 1)
                If Add Then
                    Me.gRTBTemp.SelectionFont = New Font(Me.gRTBTemp.SelectionFont, Me.gRTBTemp.SelectionFont.Style Or Style)
                Else
                    Me.gRTBTemp.SelectionFont = New Font(Me.gRTBTemp.SelectionFont, Me.gRTBTemp.SelectionFont.Style And Not Style)
                End If
            Next

            Me.gRTBTemp.Select(vSelStart, vSelLength)
            Me.cRichTextBox.SelectedRtf = Me.gRTBTemp.SelectedRtf
            Me.cRichTextBox.Select(vOldSelectionStart, vSelLength)
        End Sub

        Private Sub ChangeFontSize(ByVal FontSize As Single)
            If gSuspendFontUpdates Then Return
            ' Non-positive sizes are rejected with an ArgumentException before any text is
            ' touched.
            If FontSize <= 0 Then Throw New ArgumentException("Invalid font size")

            Dim vOldSelectionStart As Integer = Me.cRichTextBox.SelectionStart
            Dim vSelLength As Integer = Me.cRichTextBox.SelectionLength
            Dim vSelStart As Integer = 0

            If vSelLength <= 1 AndAlso Me.cRichTextBox.SelectionFont IsNot Nothing Then
                Me.cRichTextBox.SelectionFont = New Font(Me.cRichTextBox.SelectionFont.FontFamily, FontSize, Me.cRichTextBox.SelectionFont.Style)
                Exit Sub
            End If

            Me.gRTBTemp.Rtf = Me.cRichTextBox.SelectedRtf
            For i As Integer = 0 To vSelLength - 1
                Me.gRTBTemp.Select(vSelStart + i, 1)
                Me.gRTBTemp.SelectionFont = New Font(Me.gRTBTemp.SelectionFont.FontFamily, FontSize, Me.gRTBTemp.SelectionFont.Style)
            Next


            Me.gRTBTemp.Select(vSelStart, vSelLength)
            Me.cRichTextBox.SelectedRtf = Me.gRTBTemp.SelectedRtf
            Me.cRichTextBox.Select(vOldSelectionStart, vSelLength)
        End Sub

        ''' <summary>
        ''' Sets the colour per character in the same way that the font methods set fonts; the fast
        ''' path still needs a non-null SelectionFont, so a mixed-font selection takes the
        ''' per-character loop.
        ''' </summary>
        Private Sub ChangeFontColor(ByVal vNewColor As Color)
            If gSuspendFontUpdates Then Return
            Dim vOldSelectionStart As Integer = Me.cRichTextBox.SelectionStart
            Dim vSelLength As Integer = Me.cRichTextBox.SelectionLength
            Dim vSelStart As Integer = 0

            If vSelLength <= 1 AndAlso Me.cRichTextBox.SelectionFont IsNot Nothing Then
                Me.cRichTextBox.SelectionColor = vNewColor
                Exit Sub
            End If

            Me.gRTBTemp.Rtf = Me.cRichTextBox.SelectedRtf
            For i As Integer = 0 To vSelLength - 1
                Me.gRTBTemp.Select(vSelStart + i, 1)
                Me.gRTBTemp.SelectionColor = vNewColor
            Next


            Me.gRTBTemp.Select(vSelStart, vSelLength)
            Me.cRichTextBox.SelectedRtf = Me.gRTBTemp.SelectedRtf
            Me.cRichTextBox.Select(vOldSelectionStart, vSelLength)
        End Sub

        ''' <summary>
        ''' Mirrors the selection's formatting into the toolbar: toggle states come from the
        ''' composite font built by GetFontDetails, and alignment comes straight from the rich text
        ''' box.
        ''' </summary>
        Private Sub UpdateToolbar()
            Dim vFont As Font
            vFont = Me.GetFontDetails

            Me.cBoldEdit.Down = vFont.Bold
            Me.cItalicEdit.Down = vFont.Italic
            Me.cUnderlineEdit.Down = vFont.Underline
            Me.cStrikeoutEdit.Down = vFont.Strikeout

            Me.cLeftAlignEdit.Down = Me.cRichTextBox.SelectionAlignment = HorizontalAlignment.Left
            Me.cCenterAlignEdit.Down = Me.cRichTextBox.SelectionAlignment = HorizontalAlignment.Center
            Me.cRightAlignEdit.Down = Me.cRichTextBox.SelectionAlignment = HorizontalAlignment.Right

            ' Undo and Redo are enabled only when the box reports a named action to undo or redo.
            Me.cUndo.Enabled = Not String.IsNullOrEmpty(Me.cRichTextBox.UndoActionName)
            Me.cRedo.Enabled = Not String.IsNullOrEmpty(Me.cRichTextBox.RedoActionName)

            ' The editor writes below raise EditValueChanged, whose handlers call the Change*
            ' methods; the flag turns those calls into no-ops until it is cleared at the end.
            Me.gSuspendFontUpdates = True

            If Me.cFontEdit.EditValue <> vFont.Name Then Me.cFontEdit.EditValue = vFont.Name
            If CType(Me.cColorEdit.EditValue, Color) <> Me.cRichTextBox.SelectionColor Then Me.cColorEdit.EditValue = Me.cRichTextBox.SelectionColor

            Dim vSizeEditValue As Single
            ' The size editor may hold text that does not parse; in that case, or when the number
            ' differs from the selection's size, it is overwritten.
            If Single.TryParse(CType(Me.cSizeEdit.EditValue, String), vSizeEditValue) Then
                If vSizeEditValue <> vFont.Size Then Me.cSizeEdit.EditValue = vFont.Size
            Else
                Me.cSizeEdit.EditValue = vFont.Size
            End If

            Me.gSuspendFontUpdates = False
        End Sub

        ''' <summary>
        ''' Builds one Font that describes the whole selection; a caret only returns the box's
        ''' SelectionFont, or the control font when that is Nothing.
        ''' </summary>
        Private Function GetFontDetails() As Font
            Dim vOldSelectionStart As Integer = Me.cRichTextBox.SelectionStart
            Dim vSelLength As Integer = Me.cRichTextBox.SelectionLength
            Dim vSelStart As Integer = 0

            If vSelLength <= 0 Then
                If Me.cRichTextBox.SelectionFont IsNot Nothing Then
                    Return Me.cRichTextBox.SelectionFont
                Else
                    Return Me.cRichTextBox.Font
                End If
            End If

            Me.gRTBTemp.Rtf = Me.cRichTextBox.SelectedRtf
            ' The style starts with all four flags and is ANDed with each character's style, so a
            ' flag survives only if every character has it.
            Dim vStyle As FontStyle = FontStyle.Bold Or FontStyle.Italic Or FontStyle.Underline Or FontStyle.Strikeout
            Me.gRTBTemp.Select(vSelStart, 1)
            Dim vName As String = Me.gRTBTemp.SelectionFont.Name
            Dim vSize As Single = Me.gRTBTemp.SelectionFont.Size
            vStyle = vStyle And Me.gRTBTemp.SelectionFont.Style
            ' For example, "ab" with a as Arial 10pt Bold and b as Arial 12pt Bold Italic gives
            ' the name Arial, style Bold, and size 0, which is then replaced below.
            For i As Integer = 1 To vSelLength - 1
                Me.gRTBTemp.Select(vSelStart + i, 1)
                vStyle = vStyle And Me.gRTBTemp.SelectionFont.Style
                If vName <> Me.gRTBTemp.SelectionFont.FontFamily.Name Then vName = ""
                If vSize <> Me.gRTBTemp.SelectionFont.Size Then vSize = 0
            Next
            ' A mixed family or size falls back to the scratch box's own default font, not to a
            ' value taken from the selection.
            If vName = "" Then vName = Me.gRTBTemp.Font.FontFamily.Name
            If vSize = 0 Then vSize = Me.gRTBTemp.Font.Size

            Dim vFont As New Font(vName, vSize, vStyle)
            Return vFont
        End Function

        ''' <summary>
        ''' Refreshes the toolbar before forwarding the event, so listeners see toolbar states that
        ''' already match the new selection.
        ''' </summary>
        Private Sub cRichTextBox_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cRichTextBox.SelectionChanged
            UpdateToolbar()
            RaiseEvent SelectionChanged(sender, e)
        End Sub

        Private Sub cRichTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cRichTextBox.Leave
            ' Leaving the box reports a change only when the box's Modified flag is set.
            If Me.cRichTextBox.Modified Then RaiseEvent RtfChanged(sender, e)
        End Sub

        ''' <summary>
        ''' Each text change is forwarded at once as RtfChanged, with the inner box as sender.
        ''' </summary>
        Private Sub cRichTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cRichTextBox.TextChanged
            RaiseEvent RtfChanged(sender, e)
        End Sub

        ''' <summary>
        ''' Dispatches on the clicked item's Tag string; the style buttons pass their Down state as
        ''' Add, and any item that is not a BarButtonItem counts as Add.
        ''' </summary>
        Private Sub cBarManager_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cBarManager.ItemClick
            Dim vIsDown As Boolean
            If TypeOf e.Item Is DevExpress.XtraBars.BarButtonItem Then
                vIsDown = DirectCast(e.Item, DevExpress.XtraBars.BarButtonItem).Down
            Else
                vIsDown = True
            End If
            Select Case e.Item.Tag
                Case "Bold"
                    ChangeFontStyle(FontStyle.Bold, vIsDown)
                Case "Italic"
                    ChangeFontStyle(FontStyle.Italic, vIsDown)
                Case "Underline"
                    ChangeFontStyle(FontStyle.Underline, vIsDown)
                Case "Strikeout"
                    ChangeFontStyle(FontStyle.Strikeout, vIsDown)

                ' The three alignment buttons act as one group: choosing one clears the Down state
                ' of the other two.
                Case "LeftAlign"
                    Me.cRichTextBox.SelectionAlignment = HorizontalAlignment.Left
                    Me.cCenterAlignEdit.Down = False
                    Me.cRightAlignEdit.Down = False

                Case "CenterAlign"
                    Me.cRichTextBox.SelectionAlignment = HorizontalAlignment.Center
                    Me.cLeftAlignEdit.Down = False
                    Me.cRightAlignEdit.Down = False

                Case "RightAlign"
                    Me.cRichTextBox.SelectionAlignment = HorizontalAlignment.Right
                    Me.cLeftAlignEdit.Down = False
                    Me.cCenterAlignEdit.Down = False

                Case "Undo"
                    Me.cRichTextBox.Undo()
                Case "Redo"
                    Me.cRichTextBox.Redo()
                Case "Cut"
                    ' Cut and Copy run only when some text is selected.
                    If Me.cRichTextBox.SelectedText.Length > 0 Then Me.cRichTextBox.Cut()
                Case "Copy"
                    If Me.cRichTextBox.SelectedText.Length > 0 Then Me.cRichTextBox.Copy()
                Case "Paste"
                    ' A failed paste shows a message instead of raising the exception out of the
                    ' click handler.
                    Try
                        Me.cRichTextBox.Paste()
                    Catch ex As Exception
                        XtraMessageBox.Show("Paste failed")
                    End Try

            End Select
        End Sub

        Private Sub cSizeEdit_EditValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cSizeEdit.EditValueChanged
            Dim vFontSize As Single
            ' When parsing fails the size stays 0, so the current selection size is used instead,
            ' or the text is left as it is when the selection mixes fonts.
            Single.TryParse(Me.cSizeEdit.EditValue, vFontSize)
            If vFontSize <= 0 Then
                If Me.cRichTextBox.SelectionFont Is Nothing Then Return
                vFontSize = Me.cRichTextBox.SelectionFont.Size
            End If

            Me.ChangeFontSize(Single.Parse(vFontSize))
        End Sub

        Private Sub cColorEdit_EditValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cColorEdit.EditValueChanged
            ' The editor value goes to ChangeFontColor as a Color; changes that UpdateToolbar
            ' causes are ignored through the suspend flag.
            Me.ChangeFontColor(Me.cColorEdit.EditValue)
        End Sub

        Private Sub cFontEdit_EditValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cFontEdit.EditValueChanged
            ' The font name from the editor is applied to the selection; while UpdateToolbar is
            ' syncing the editors this does nothing.
            Me.ChangeFont(Me.cFontEdit.EditValue)
        End Sub

    End Class
End Namespace
