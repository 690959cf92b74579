''' <summary>
''' Asks for a new name: a caption (Title), an info line and a text box holding Value.
''' </summary>
Public Class RenameBox
    Inherits Forms.afDialog

    ''' <summary>
    ''' Label that shows InfoText; the constructor gives it no text, so it stays blank until the
    ''' caller sets InfoText.
    ''' </summary>
    Private cInfo As DevExpress.XtraEditors.LabelControl
    Private cValue As DevExpress.XtraEditors.TextEdit
    Private cOK As DevExpress.XtraEditors.SimpleButton
    Private cCancel As DevExpress.XtraEditors.SimpleButton

    ''' <summary>
    ''' Builds every control in code, with no designer. OK (x 152) and Cancel (x 233) share the row
    ''' at y 66, under the 296-wide text box, inside a client area of 320 by 100.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        cInfo = New DevExpress.XtraEditors.LabelControl
        cValue = New DevExpress.XtraEditors.TextEdit
        cOK = New DevExpress.XtraEditors.SimpleButton
        cCancel = New DevExpress.XtraEditors.SimpleButton
        cInfo.Location = New Point(12, 12)
        cValue.Location = New Point(12, 34)
        cValue.Size = New Size(296, 20)
        cOK.Text = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.af_OK)
        ' Because the button carries a DialogResult, a click closes the modal dialog with OK and
        ' needs no Click handler.
        cOK.DialogResult = DialogResult.OK
        cOK.Location = New Point(152, 66)
        cCancel.Text = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.af_Cancel)
        cCancel.DialogResult = DialogResult.Cancel
        cCancel.Location = New Point(233, 66)
        Me.Controls.AddRange(New Control() {cInfo, cValue, cOK, cCancel})
        ' Enter presses OK and Esc presses Cancel, so the dialog can be finished from the keyboard
        ' alone.
        Me.AcceptButton = cOK
        Me.CancelButton = cCancel
        Me.ClientSize = New Size(320, 100)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Name = "RenameBox"
    End Sub

    Public Property Title() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal value As String)
            Me.Text = value
        End Set
    End Property

    Public Property InfoText() As String
        Get
            Return cInfo.Text
        End Get
        Set(ByVal value As String)
            cInfo.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the text box directly. Set it before ShowDialog to prefill the box, and read it
    ''' afterwards to get what was typed, untrimmed.
    ''' </summary>
    Public Property Value() As String
        Get
            Return cValue.Text
        End Get
        Set(ByVal value As String)
            cValue.Text = value
        End Set
    End Property
End Class
