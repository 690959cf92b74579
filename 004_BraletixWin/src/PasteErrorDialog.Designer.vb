<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PasteErrorDialog
  Inherits DevExpress.XtraEditors.XtraMessageBoxForm

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    Try
      If disposing AndAlso components IsNot Nothing Then
        components.Dispose()
      End If
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.cMessage = New DevExpress.XtraEditors.LabelControl
    Me.cAbort = New DevExpress.XtraEditors.SimpleButton
    Me.cRetry = New DevExpress.XtraEditors.SimpleButton
    Me.cIgnore = New DevExpress.XtraEditors.SimpleButton
    Me.cIgnoreAll = New DevExpress.XtraEditors.SimpleButton
    Me.cErrorMessage = New DevExpress.XtraEditors.LabelControl
    Me.SuspendLayout()
    '
    'cMessage
    '
    Me.cMessage.Location = New System.Drawing.Point(9, 12)
    Me.cMessage.Name = "cMessage"
    Me.cMessage.Size = New System.Drawing.Size(163, 13)
    Me.cMessage.TabIndex = 0
    Me.cMessage.Text = "An error occured pasting the row:"
    '
    'cAbort
    '
    Me.cAbort.Location = New System.Drawing.Point(12, 106)
    Me.cAbort.Name = "cAbort"
    Me.cAbort.Size = New System.Drawing.Size(75, 23)
    Me.cAbort.TabIndex = 1
    Me.cAbort.Text = "Abort"
    '
    'cRetry
    '
    Me.cRetry.Location = New System.Drawing.Point(93, 106)
    Me.cRetry.Name = "cRetry"
    Me.cRetry.Size = New System.Drawing.Size(75, 23)
    Me.cRetry.TabIndex = 2
    Me.cRetry.Text = "Retry"
    '
    'cIgnore
    '
    Me.cIgnore.Location = New System.Drawing.Point(175, 106)
    Me.cIgnore.Name = "cIgnore"
    Me.cIgnore.Size = New System.Drawing.Size(75, 23)
    Me.cIgnore.TabIndex = 3
    Me.cIgnore.Text = "Ignore"
    '
    'cIgnoreAll
    '
    Me.cIgnoreAll.Location = New System.Drawing.Point(256, 106)
    Me.cIgnoreAll.Name = "cIgnoreAll"
    Me.cIgnoreAll.Size = New System.Drawing.Size(75, 23)
    Me.cIgnoreAll.TabIndex = 4
    Me.cIgnoreAll.Text = "Ignore All"
    '
    'cErrorMessage
    '
    Me.cErrorMessage.Location = New System.Drawing.Point(9, 31)
    Me.cErrorMessage.Name = "cErrorMessage"
    Me.cErrorMessage.Size = New System.Drawing.Size(0, 13)
    Me.cErrorMessage.TabIndex = 5
    '
    'PasteErrorDialog
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(342, 140)
    Me.ControlBox = False
    Me.Controls.Add(Me.cErrorMessage)
    Me.Controls.Add(Me.cIgnoreAll)
    Me.Controls.Add(Me.cIgnore)
    Me.Controls.Add(Me.cRetry)
    Me.Controls.Add(Me.cAbort)
    Me.Controls.Add(Me.cMessage)
    Me.Name = "PasteErrorDialog"
    Me.ShowInTaskbar = False
    Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Row Paste Error"
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents cMessage As DevExpress.XtraEditors.LabelControl
  Friend WithEvents cAbort As DevExpress.XtraEditors.SimpleButton
  Friend WithEvents cRetry As DevExpress.XtraEditors.SimpleButton
  Friend WithEvents cIgnore As DevExpress.XtraEditors.SimpleButton
  Friend WithEvents cIgnoreAll As DevExpress.XtraEditors.SimpleButton
  Friend WithEvents cErrorMessage As DevExpress.XtraEditors.LabelControl
End Class
