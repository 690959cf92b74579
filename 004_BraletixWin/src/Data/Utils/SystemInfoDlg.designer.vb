Namespace Data.Utils
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SystemInfoDlg
    Inherits Braletix.Win.Forms.afDialog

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
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl
        Me.LabelControl9 = New DevExpress.XtraEditors.LabelControl
        Me.LabelControl10 = New DevExpress.XtraEditors.LabelControl
        Me.cCopyToClipboard = New DevExpress.XtraEditors.SimpleButton
        Me.cCreated = New DevExpress.XtraEditors.LabelControl
        Me.cCreatedBy = New DevExpress.XtraEditors.LabelControl
        Me.cUpdated = New DevExpress.XtraEditors.LabelControl
        Me.cUpdatedBy = New DevExpress.XtraEditors.LabelControl
        Me.cPrimKey = New DevExpress.XtraEditors.TextEdit
        Me.cUpdatedByName = New DevExpress.XtraEditors.LabelControl
        Me.cCreatedByName = New DevExpress.XtraEditors.LabelControl
        Me.cCopyLinkToClipboard = New DevExpress.XtraEditors.SimpleButton
        CType(Me.cPrimKey.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(31, 56)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(58, 13)
        Me.LabelControl2.TabIndex = 8
        Me.LabelControl2.Text = "Created By:"
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(44, 99)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(45, 13)
        Me.LabelControl3.TabIndex = 9
        Me.LabelControl3.Text = "Updated:"
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(29, 127)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(60, 13)
        Me.LabelControl4.TabIndex = 11
        Me.LabelControl4.Text = "Updated By:"
        '
        'LabelControl9
        '
        Me.LabelControl9.Location = New System.Drawing.Point(46, 29)
        Me.LabelControl9.Name = "LabelControl9"
        Me.LabelControl9.Size = New System.Drawing.Size(43, 13)
        Me.LabelControl9.TabIndex = 16
        Me.LabelControl9.Text = "Created:"
        '
        'LabelControl10
        '
        Me.LabelControl10.Location = New System.Drawing.Point(47, 172)
        Me.LabelControl10.Name = "LabelControl10"
        Me.LabelControl10.Size = New System.Drawing.Size(42, 13)
        Me.LabelControl10.TabIndex = 18
        Me.LabelControl10.Text = "PrimKey:"
        '
        'cCopyToClipboard
        '
        Me.cCopyToClipboard.Location = New System.Drawing.Point(193, 213)
        Me.cCopyToClipboard.Name = "cCopyToClipboard"
        Me.cCopyToClipboard.Size = New System.Drawing.Size(110, 23)
        Me.cCopyToClipboard.TabIndex = 20
        Me.cCopyToClipboard.Text = "Copy To Clipboard"
        '
        'cCreated
        '
        Me.cCreated.Location = New System.Drawing.Point(102, 29)
        Me.cCreated.Name = "cCreated"
        Me.cCreated.Size = New System.Drawing.Size(66, 13)
        Me.cCreated.TabIndex = 12
        Me.cCreated.Text = "LabelControl5"
        '
        'cCreatedBy
        '
        Me.cCreatedBy.Location = New System.Drawing.Point(102, 75)
        Me.cCreatedBy.Name = "cCreatedBy"
        Me.cCreatedBy.Size = New System.Drawing.Size(66, 13)
        Me.cCreatedBy.TabIndex = 13
        Me.cCreatedBy.Text = "LabelControl6"
        '
        'cUpdated
        '
        Me.cUpdated.Location = New System.Drawing.Point(102, 99)
        Me.cUpdated.Name = "cUpdated"
        Me.cUpdated.Size = New System.Drawing.Size(66, 13)
        Me.cUpdated.TabIndex = 14
        Me.cUpdated.Text = "LabelControl7"
        '
        'cUpdatedBy
        '
        Me.cUpdatedBy.Location = New System.Drawing.Point(102, 146)
        Me.cUpdatedBy.Name = "cUpdatedBy"
        Me.cUpdatedBy.Size = New System.Drawing.Size(66, 13)
        Me.cUpdatedBy.TabIndex = 15
        Me.cUpdatedBy.Text = "LabelControl8"
        '
        'cPrimKey
        '
        Me.cPrimKey.EditValue = "AfTextEdit1"
        Me.cPrimKey.Location = New System.Drawing.Point(100, 169)
        Me.cPrimKey.Name = "cPrimKey"
        Me.cPrimKey.Properties.ReadOnly = True
        Me.cPrimKey.Size = New System.Drawing.Size(203, 20)
        Me.cPrimKey.TabIndex = 22
        '
        'cUpdatedByName
        '
        Me.cUpdatedByName.Location = New System.Drawing.Point(102, 127)
        Me.cUpdatedByName.Name = "cUpdatedByName"
        Me.cUpdatedByName.Size = New System.Drawing.Size(66, 13)
        Me.cUpdatedByName.TabIndex = 23
        Me.cUpdatedByName.Text = "LabelControl9"
        '
        'cCreatedByName
        '
        Me.cCreatedByName.Location = New System.Drawing.Point(102, 56)
        Me.cCreatedByName.Name = "cCreatedByName"
        Me.cCreatedByName.Size = New System.Drawing.Size(66, 13)
        Me.cCreatedByName.TabIndex = 24
        Me.cCreatedByName.Text = "LabelControl5"
        '
        'cCopyLinkToClipboard
        '
        Me.cCopyLinkToClipboard.Location = New System.Drawing.Point(12, 213)
        Me.cCopyLinkToClipboard.Name = "cCopyLinkToClipboard"
        Me.cCopyLinkToClipboard.Size = New System.Drawing.Size(175, 23)
        Me.cCopyLinkToClipboard.TabIndex = 25
        Me.cCopyLinkToClipboard.Text = "Copy Link To Record on Clipboard"
        '
        'SystemInfoDlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(315, 244)
        Me.Controls.Add(Me.cCopyLinkToClipboard)
        Me.Controls.Add(Me.cCreatedByName)
        Me.Controls.Add(Me.cUpdatedByName)
        Me.Controls.Add(Me.cPrimKey)
        Me.Controls.Add(Me.cCopyToClipboard)
        Me.Controls.Add(Me.LabelControl10)
        Me.Controls.Add(Me.LabelControl9)
        Me.Controls.Add(Me.cUpdatedBy)
        Me.Controls.Add(Me.cUpdated)
        Me.Controls.Add(Me.cCreatedBy)
        Me.Controls.Add(Me.cCreated)
        Me.Controls.Add(Me.LabelControl4)
        Me.Controls.Add(Me.LabelControl3)
        Me.Controls.Add(Me.LabelControl2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "SystemInfoDlg"
        Me.Text = "Record Info"
        Me.Controls.SetChildIndex(Me.LabelControl2, 0)
        Me.Controls.SetChildIndex(Me.LabelControl3, 0)
        Me.Controls.SetChildIndex(Me.LabelControl4, 0)
        Me.Controls.SetChildIndex(Me.cCreated, 0)
        Me.Controls.SetChildIndex(Me.cCreatedBy, 0)
        Me.Controls.SetChildIndex(Me.cUpdated, 0)
        Me.Controls.SetChildIndex(Me.cUpdatedBy, 0)
        Me.Controls.SetChildIndex(Me.LabelControl9, 0)
        Me.Controls.SetChildIndex(Me.LabelControl10, 0)
        Me.Controls.SetChildIndex(Me.cCopyToClipboard, 0)
        Me.Controls.SetChildIndex(Me.cPrimKey, 0)
        Me.Controls.SetChildIndex(Me.cUpdatedByName, 0)
        Me.Controls.SetChildIndex(Me.cCreatedByName, 0)
        Me.Controls.SetChildIndex(Me.cCopyLinkToClipboard, 0)
        CType(Me.cPrimKey.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl9 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl10 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cCopyToClipboard As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cCreated As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cCreatedBy As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cUpdated As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cUpdatedBy As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cPrimKey As DevExpress.XtraEditors.TextEdit
    Friend WithEvents cUpdatedByName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cCreatedByName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cCopyLinkToClipboard As DevExpress.XtraEditors.SimpleButton
End Class
End Namespace
