<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DesignSettings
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
        Me.cSave = New DevExpress.XtraEditors.SimpleButton
        Me.cCancel = New DevExpress.XtraEditors.SimpleButton
        Me.cVisualInheritanceEnabled = New DevExpress.XtraEditors.CheckEdit
        Me.cServer = New DevExpress.XtraEditors.TextEdit
        Me.cDatabase = New DevExpress.XtraEditors.TextEdit
        Me.cUsername = New DevExpress.XtraEditors.TextEdit
        Me.cPassword = New DevExpress.XtraEditors.TextEdit
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl
        Me.cIntegratedSecurity = New DevExpress.XtraEditors.CheckEdit
        Me.cUseCurrent = New DevExpress.XtraEditors.SimpleButton
        Me.LabelControl8 = New DevExpress.XtraEditors.LabelControl
        Me.cRemotingHost = New DevExpress.XtraEditors.TextEdit
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl
        Me.cWebUIUrl = New DevExpress.XtraEditors.TextEdit
        Me.cIsR3Site = New DevExpress.XtraEditors.CheckEdit
        Me.cUseRemoting = New DevExpress.XtraEditors.CheckEdit
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl
        Me.cServiceName = New DevExpress.XtraEditors.TextEdit
        Me.LabelControl7 = New DevExpress.XtraEditors.LabelControl
        Me.cDocHost = New DevExpress.XtraEditors.TextEdit
        CType(Me.cVisualInheritanceEnabled.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cServer.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cDatabase.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cUsername.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cPassword.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cIntegratedSecurity.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cRemotingHost.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cWebUIUrl.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cIsR3Site.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cUseRemoting.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cServiceName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cDocHost.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cSave
        '
        Me.cSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cSave.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cSave.Location = New System.Drawing.Point(264, 347)
        Me.cSave.Name = "cSave"
        Me.cSave.Size = New System.Drawing.Size(75, 26)
        Me.cSave.TabIndex = 1
        Me.cSave.Text = "Save"
        '
        'cCancel
        '
        Me.cCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cCancel.Location = New System.Drawing.Point(345, 347)
        Me.cCancel.Name = "cCancel"
        Me.cCancel.Size = New System.Drawing.Size(75, 26)
        Me.cCancel.TabIndex = 2
        Me.cCancel.Text = "Cancel"
        '
        'cVisualInheritanceEnabled
        '
        Me.cVisualInheritanceEnabled.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cVisualInheritanceEnabled.Location = New System.Drawing.Point(87, 323)
        Me.cVisualInheritanceEnabled.Name = "cVisualInheritanceEnabled"
        Me.cVisualInheritanceEnabled.Properties.Caption = "Enable Visual Inheritance"
        Me.cVisualInheritanceEnabled.Properties.ReadOnly = True
        Me.cVisualInheritanceEnabled.Size = New System.Drawing.Size(146, 19)
        Me.cVisualInheritanceEnabled.TabIndex = 3
        '
        'cServer
        '
        Me.cServer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cServer.Location = New System.Drawing.Point(89, 12)
        Me.cServer.Name = "cServer"
        Me.cServer.Size = New System.Drawing.Size(331, 20)
        Me.cServer.TabIndex = 4
        '
        'cDatabase
        '
        Me.cDatabase.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cDatabase.Location = New System.Drawing.Point(89, 38)
        Me.cDatabase.Name = "cDatabase"
        Me.cDatabase.Size = New System.Drawing.Size(331, 20)
        Me.cDatabase.TabIndex = 5
        '
        'cUsername
        '
        Me.cUsername.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cUsername.Location = New System.Drawing.Point(89, 64)
        Me.cUsername.Name = "cUsername"
        Me.cUsername.Size = New System.Drawing.Size(331, 20)
        Me.cUsername.TabIndex = 6
        '
        'cPassword
        '
        Me.cPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cPassword.Location = New System.Drawing.Point(89, 90)
        Me.cPassword.Name = "cPassword"
        Me.cPassword.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.cPassword.Size = New System.Drawing.Size(331, 20)
        Me.cPassword.TabIndex = 7
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(33, 67)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(52, 13)
        Me.LabelControl1.TabIndex = 8
        Me.LabelControl1.Text = "Username:"
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(35, 41)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(50, 13)
        Me.LabelControl2.TabIndex = 9
        Me.LabelControl2.Text = "Database:"
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(49, 15)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(36, 13)
        Me.LabelControl3.TabIndex = 10
        Me.LabelControl3.Text = "Server:"
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(35, 93)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(50, 13)
        Me.LabelControl4.TabIndex = 11
        Me.LabelControl4.Text = "Password:"
        '
        'cIntegratedSecurity
        '
        Me.cIntegratedSecurity.Location = New System.Drawing.Point(87, 116)
        Me.cIntegratedSecurity.Name = "cIntegratedSecurity"
        Me.cIntegratedSecurity.Properties.Caption = "Integrated Security"
        Me.cIntegratedSecurity.Size = New System.Drawing.Size(122, 19)
        Me.cIntegratedSecurity.TabIndex = 12
        '
        'cUseCurrent
        '
        Me.cUseCurrent.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cUseCurrent.Location = New System.Drawing.Point(89, 347)
        Me.cUseCurrent.Name = "cUseCurrent"
        Me.cUseCurrent.Size = New System.Drawing.Size(162, 26)
        Me.cUseCurrent.TabIndex = 13
        Me.cUseCurrent.Text = "Use Current Connection String"
        '
        'LabelControl8
        '
        Me.LabelControl8.Location = New System.Drawing.Point(11, 160)
        Me.LabelControl8.Name = "LabelControl8"
        Me.LabelControl8.Size = New System.Drawing.Size(74, 13)
        Me.LabelControl8.TabIndex = 25
        Me.LabelControl8.Text = "Remoting Host:"
        '
        'cRemotingHost
        '
        Me.cRemotingHost.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cRemotingHost.EditValue = ""
        Me.cRemotingHost.Location = New System.Drawing.Point(89, 157)
        Me.cRemotingHost.Name = "cRemotingHost"
        Me.cRemotingHost.Size = New System.Drawing.Size(331, 20)
        Me.cRemotingHost.TabIndex = 26
        '
        'LabelControl5
        '
        Me.LabelControl5.Location = New System.Drawing.Point(32, 212)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(53, 13)
        Me.LabelControl5.TabIndex = 23
        Me.LabelControl5.Text = "WebUI Url:"
        '
        'cWebUIUrl
        '
        Me.cWebUIUrl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cWebUIUrl.EditValue = ""
        Me.cWebUIUrl.Location = New System.Drawing.Point(89, 209)
        Me.cWebUIUrl.Name = "cWebUIUrl"
        Me.cWebUIUrl.Size = New System.Drawing.Size(331, 20)
        Me.cWebUIUrl.TabIndex = 24
        '
        'cIsR3Site
        '
        Me.cIsR3Site.Location = New System.Drawing.Point(87, 285)
        Me.cIsR3Site.Name = "cIsR3Site"
        Me.cIsR3Site.Properties.Caption = "R3 Site"
        Me.cIsR3Site.Size = New System.Drawing.Size(85, 19)
        Me.cIsR3Site.TabIndex = 27
        '
        'cUseRemoting
        '
        Me.cUseRemoting.Location = New System.Drawing.Point(87, 261)
        Me.cUseRemoting.Name = "cUseRemoting"
        Me.cUseRemoting.Properties.Caption = "Connect via Web Server"
        Me.cUseRemoting.Size = New System.Drawing.Size(140, 19)
        Me.cUseRemoting.TabIndex = 30
        '
        'LabelControl6
        '
        Me.LabelControl6.Location = New System.Drawing.Point(16, 186)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(69, 13)
        Me.LabelControl6.TabIndex = 32
        Me.LabelControl6.Text = "Service Name:"
        '
        'cServiceName
        '
        Me.cServiceName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cServiceName.Location = New System.Drawing.Point(89, 183)
        Me.cServiceName.Name = "cServiceName"
        Me.cServiceName.Size = New System.Drawing.Size(331, 20)
        Me.cServiceName.TabIndex = 31
        '
        'LabelControl7
        '
        Me.LabelControl7.Location = New System.Drawing.Point(38, 238)
        Me.LabelControl7.Name = "LabelControl7"
        Me.LabelControl7.Size = New System.Drawing.Size(47, 13)
        Me.LabelControl7.TabIndex = 33
        Me.LabelControl7.Text = "Doc Host:"
        '
        'cDocHost
        '
        Me.cDocHost.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cDocHost.EditValue = ""
        Me.cDocHost.Location = New System.Drawing.Point(89, 235)
        Me.cDocHost.Name = "cDocHost"
        Me.cDocHost.Size = New System.Drawing.Size(331, 20)
        Me.cDocHost.TabIndex = 34
        '
        'DesignSettings
        '
        Me.AcceptButton = Me.cSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(432, 382)
        Me.Controls.Add(Me.LabelControl7)
        Me.Controls.Add(Me.cDocHost)
        Me.Controls.Add(Me.LabelControl6)
        Me.Controls.Add(Me.cServiceName)
        Me.Controls.Add(Me.cUseRemoting)
        Me.Controls.Add(Me.cIsR3Site)
        Me.Controls.Add(Me.LabelControl8)
        Me.Controls.Add(Me.cRemotingHost)
        Me.Controls.Add(Me.LabelControl5)
        Me.Controls.Add(Me.cWebUIUrl)
        Me.Controls.Add(Me.cUseCurrent)
        Me.Controls.Add(Me.cIntegratedSecurity)
        Me.Controls.Add(Me.LabelControl4)
        Me.Controls.Add(Me.LabelControl3)
        Me.Controls.Add(Me.LabelControl2)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.cPassword)
        Me.Controls.Add(Me.cUsername)
        Me.Controls.Add(Me.cDatabase)
        Me.Controls.Add(Me.cServer)
        Me.Controls.Add(Me.cVisualInheritanceEnabled)
        Me.Controls.Add(Me.cCancel)
        Me.Controls.Add(Me.cSave)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DesignSettings"
        Me.Text = "Design Time Settings"
        CType(Me.cVisualInheritanceEnabled.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cServer.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cDatabase.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cUsername.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cPassword.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cIntegratedSecurity.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cRemotingHost.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cWebUIUrl.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cIsR3Site.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cUseRemoting.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cServiceName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cDocHost.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cVisualInheritanceEnabled As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cServer As DevExpress.XtraEditors.TextEdit
    Friend WithEvents cDatabase As DevExpress.XtraEditors.TextEdit
    Friend WithEvents cUsername As DevExpress.XtraEditors.TextEdit
    Friend WithEvents cPassword As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cIntegratedSecurity As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cUseCurrent As DevExpress.XtraEditors.SimpleButton
    Private WithEvents LabelControl8 As DevExpress.XtraEditors.LabelControl
    Private WithEvents cRemotingHost As DevExpress.XtraEditors.TextEdit
    Private WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Private WithEvents cWebUIUrl As DevExpress.XtraEditors.TextEdit
    Friend WithEvents cIsR3Site As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cUseRemoting As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cServiceName As DevExpress.XtraEditors.TextEdit
    Private WithEvents LabelControl7 As DevExpress.XtraEditors.LabelControl
    Private WithEvents cDocHost As DevExpress.XtraEditors.TextEdit
End Class
