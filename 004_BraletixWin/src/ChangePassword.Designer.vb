<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChangePassword
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChangePassword))
        Me.cOldPassword = New DevExpress.XtraEditors.TextEdit
        Me.cNewPassword = New DevExpress.XtraEditors.TextEdit
        Me.cConfirmPassword = New DevExpress.XtraEditors.TextEdit
        Me.cChangePassword = New DevExpress.XtraEditors.SimpleButton
        Me.cCancel = New DevExpress.XtraEditors.SimpleButton
        Me.lblOldPassword = New DevExpress.XtraEditors.LabelControl
        Me.lblNewPassword = New DevExpress.XtraEditors.LabelControl
        Me.LblConfirmPassword = New DevExpress.XtraEditors.LabelControl
        CType(Me.cOldPassword.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cNewPassword.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cConfirmPassword.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cOldPassword
        '
        Me.cOldPassword.Location = New System.Drawing.Point(112, 10)
        Me.cOldPassword.Name = "cOldPassword"
        Me.cOldPassword.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.cOldPassword.Size = New System.Drawing.Size(154, 20)
        Me.cOldPassword.TabIndex = 0
        '
        'cNewPassword
        '
        Me.cNewPassword.Location = New System.Drawing.Point(112, 36)
        Me.cNewPassword.Name = "cNewPassword"
        Me.cNewPassword.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.cNewPassword.Size = New System.Drawing.Size(154, 20)
        Me.cNewPassword.TabIndex = 2
        '
        'cConfirmPassword
        '
        Me.cConfirmPassword.Location = New System.Drawing.Point(112, 62)
        Me.cConfirmPassword.Name = "cConfirmPassword"
        Me.cConfirmPassword.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.cConfirmPassword.Size = New System.Drawing.Size(154, 20)
        Me.cConfirmPassword.TabIndex = 4
        '
        'cChangePassword
        '
        Me.cChangePassword.Location = New System.Drawing.Point(117, 99)
        Me.cChangePassword.Name = "cChangePassword"
        Me.cChangePassword.Size = New System.Drawing.Size(71, 22)
        Me.cChangePassword.TabIndex = 6
        Me.cChangePassword.Text = "&OK"
        '
        'cCancel
        '
        Me.cCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cCancel.Location = New System.Drawing.Point(194, 99)
        Me.cCancel.Name = "cCancel"
        Me.cCancel.Size = New System.Drawing.Size(71, 22)
        Me.cCancel.TabIndex = 7
        Me.cCancel.Text = "C&ancel"
        '
        'lblOldPassword
        '
        Me.lblOldPassword.Location = New System.Drawing.Point(13, 13)
        Me.lblOldPassword.Name = "lblOldPassword"
        Me.lblOldPassword.Size = New System.Drawing.Size(73, 13)
        Me.lblOldPassword.TabIndex = 9
        Me.lblOldPassword.Text = "[Old Password]"
        '
        'lblNewPassword
        '
        Me.lblNewPassword.Location = New System.Drawing.Point(12, 39)
        Me.lblNewPassword.Name = "lblNewPassword"
        Me.lblNewPassword.Size = New System.Drawing.Size(78, 13)
        Me.lblNewPassword.TabIndex = 10
        Me.lblNewPassword.Text = "[New Password]"
        '
        'LblConfirmPassword
        '
        Me.LblConfirmPassword.Location = New System.Drawing.Point(12, 65)
        Me.LblConfirmPassword.Name = "LblConfirmPassword"
        Me.LblConfirmPassword.Size = New System.Drawing.Size(94, 13)
        Me.LblConfirmPassword.TabIndex = 11
        Me.LblConfirmPassword.Text = "[Confirm Password]"
        '
        'ChangePassword
        '
        Me.AcceptButton = Me.cChangePassword
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cCancel
        Me.ClientSize = New System.Drawing.Size(277, 133)
        Me.Controls.Add(Me.LblConfirmPassword)
        Me.Controls.Add(Me.lblNewPassword)
        Me.Controls.Add(Me.lblOldPassword)
        Me.Controls.Add(Me.cConfirmPassword)
        Me.Controls.Add(Me.cNewPassword)
        Me.Controls.Add(Me.cOldPassword)
        Me.Controls.Add(Me.cCancel)
        Me.Controls.Add(Me.cChangePassword)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ChangePassword"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Change Password"
        CType(Me.cOldPassword.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cNewPassword.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cConfirmPassword.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cOldPassword As DevExpress.XtraEditors.TextEdit
    Friend WithEvents cConfirmPassword As DevExpress.XtraEditors.TextEdit
    Friend WithEvents cChangePassword As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cNewPassword As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblOldPassword As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblNewPassword As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LblConfirmPassword As DevExpress.XtraEditors.LabelControl
End Class
