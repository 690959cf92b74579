Imports System.Windows.Forms

Partial Class LogOn
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer = Nothing

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LogOn))
        Me.labelControl1 = New System.Windows.Forms.Label
        Me.labelControl3 = New System.Windows.Forms.Label
        Me.LabelControl7 = New System.Windows.Forms.Label
        Me.cDatabase = New System.Windows.Forms.TextBox
        Me.cServer = New System.Windows.Forms.TextBox
        Me.labelControl6 = New System.Windows.Forms.Label
        Me.labelControl5 = New System.Windows.Forms.Label
        Me.cWebUIUrl = New System.Windows.Forms.TextBox
        Me.LabelControl2 = New System.Windows.Forms.Label
        Me.cRemotingHost = New System.Windows.Forms.TextBox
        Me.LabelControl8 = New System.Windows.Forms.Label
        Me.cMainProject = New System.Windows.Forms.TextBox
        Me.cMainProjectLabel = New System.Windows.Forms.Label
        Me.LabelControl9 = New System.Windows.Forms.Label
        Me.cWebPublisher = New System.Windows.Forms.TextBox
        Me.cServices = New System.Windows.Forms.ComboBox
        Me.cAuthentication = New System.Windows.Forms.ComboBox
        Me.cUsername = New System.Windows.Forms.TextBox
        Me.cPassword = New System.Windows.Forms.TextBox
        Me.cUseRemoting = New System.Windows.Forms.CheckBox
        Me.cLogin = New System.Windows.Forms.Button
        Me.cOptions = New System.Windows.Forms.Button
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.cPanelOptions = New System.Windows.Forms.Panel
        Me.cProxyLable = New System.Windows.Forms.Label
        Me.cProxyServerAndPort = New System.Windows.Forms.TextBox
        Me.cDocHost = New System.Windows.Forms.TextBox
        Me.cPanelLoginPassword = New System.Windows.Forms.Panel
        Me.cCancelButton = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.cBottomImage = New System.Windows.Forms.PictureBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.cPanelBottom = New System.Windows.Forms.Panel
        Me.cLabelLoading = New System.Windows.Forms.Label
        Me.cTopImage = New System.Windows.Forms.PictureBox
        Me.Panel3.SuspendLayout()
        Me.cPanelOptions.SuspendLayout()
        Me.cPanelLoginPassword.SuspendLayout()
        Me.Panel4.SuspendLayout()
        CType(Me.cBottomImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cPanelBottom.SuspendLayout()
        CType(Me.cTopImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'labelControl1
        '
        resources.ApplyResources(Me.labelControl1, "labelControl1")
        Me.labelControl1.Name = "labelControl1"
        '
        'labelControl3
        '
        resources.ApplyResources(Me.labelControl3, "labelControl3")
        Me.labelControl3.ForeColor = System.Drawing.Color.White
        Me.labelControl3.Name = "labelControl3"
        '
        'LabelControl7
        '
        resources.ApplyResources(Me.LabelControl7, "LabelControl7")
        Me.LabelControl7.Name = "LabelControl7"
        '
        'cDatabase
        '
        resources.ApplyResources(Me.cDatabase, "cDatabase")
        Me.cDatabase.Name = "cDatabase"
        '
        'cServer
        '
        resources.ApplyResources(Me.cServer, "cServer")
        Me.cServer.Name = "cServer"
        '
        'labelControl6
        '
        resources.ApplyResources(Me.labelControl6, "labelControl6")
        Me.labelControl6.Name = "labelControl6"
        '
        'labelControl5
        '
        resources.ApplyResources(Me.labelControl5, "labelControl5")
        Me.labelControl5.Name = "labelControl5"
        '
        'cWebUIUrl
        '
        resources.ApplyResources(Me.cWebUIUrl, "cWebUIUrl")
        Me.cWebUIUrl.Name = "cWebUIUrl"
        '
        'LabelControl2
        '
        resources.ApplyResources(Me.LabelControl2, "LabelControl2")
        Me.LabelControl2.Name = "LabelControl2"
        '
        'cRemotingHost
        '
        resources.ApplyResources(Me.cRemotingHost, "cRemotingHost")
        Me.cRemotingHost.Name = "cRemotingHost"
        '
        'LabelControl8
        '
        resources.ApplyResources(Me.LabelControl8, "LabelControl8")
        Me.LabelControl8.Name = "LabelControl8"
        '
        'cMainProject
        '
        resources.ApplyResources(Me.cMainProject, "cMainProject")
        Me.cMainProject.Name = "cMainProject"
        '
        'cMainProjectLabel
        '
        resources.ApplyResources(Me.cMainProjectLabel, "cMainProjectLabel")
        Me.cMainProjectLabel.Name = "cMainProjectLabel"
        '
        'LabelControl9
        '
        resources.ApplyResources(Me.LabelControl9, "LabelControl9")
        Me.LabelControl9.Name = "LabelControl9"
        '
        'cWebPublisher
        '
        resources.ApplyResources(Me.cWebPublisher, "cWebPublisher")
        Me.cWebPublisher.Name = "cWebPublisher"
        '
        'cServices
        '
        Me.cServices.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cServices, "cServices")
        Me.cServices.FormattingEnabled = True
        Me.cServices.Name = "cServices"
        '
        'cAuthentication
        '
        Me.cAuthentication.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cAuthentication, "cAuthentication")
        Me.cAuthentication.FormattingEnabled = True
        Me.cAuthentication.Items.AddRange(New Object() {resources.GetString("cAuthentication.Items"), resources.GetString("cAuthentication.Items1")})
        Me.cAuthentication.Name = "cAuthentication"
        '
        'cUsername
        '
        resources.ApplyResources(Me.cUsername, "cUsername")
        Me.cUsername.Name = "cUsername"
        '
        'cPassword
        '
        Me.cPassword.BackColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me.cPassword, "cPassword")
        Me.cPassword.Name = "cPassword"
        Me.cPassword.UseSystemPasswordChar = True
        '
        'cUseRemoting
        '
        resources.ApplyResources(Me.cUseRemoting, "cUseRemoting")
        Me.cUseRemoting.Name = "cUseRemoting"
        Me.cUseRemoting.UseVisualStyleBackColor = True
        '
        'cLogin
        '
        Me.cLogin.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cLogin.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cLogin.FlatAppearance.MouseDownBackColor = System.Drawing.Color.DimGray
        Me.cLogin.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Silver
        resources.ApplyResources(Me.cLogin, "cLogin")
        Me.cLogin.Name = "cLogin"
        Me.cLogin.UseVisualStyleBackColor = False
        '
        'cOptions
        '
        Me.cOptions.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cOptions.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cOptions.FlatAppearance.MouseDownBackColor = System.Drawing.Color.DimGray
        Me.cOptions.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Silver
        resources.ApplyResources(Me.cOptions, "cOptions")
        Me.cOptions.Name = "cOptions"
        Me.cOptions.UseVisualStyleBackColor = False
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.Controls.Add(Me.cServer)
        Me.Panel3.Controls.Add(Me.cUseRemoting)
        Me.Panel3.Controls.Add(Me.cDatabase)
        Me.Panel3.Controls.Add(Me.labelControl6)
        Me.Panel3.Controls.Add(Me.cMainProjectLabel)
        Me.Panel3.Controls.Add(Me.labelControl5)
        Me.Panel3.Controls.Add(Me.cMainProject)
        Me.Panel3.Controls.Add(Me.cWebUIUrl)
        Me.Panel3.Controls.Add(Me.cAuthentication)
        Me.Panel3.Controls.Add(Me.cWebPublisher)
        Me.Panel3.Controls.Add(Me.LabelControl8)
        Me.Panel3.Controls.Add(Me.LabelControl2)
        Me.Panel3.Controls.Add(Me.LabelControl9)
        Me.Panel3.Controls.Add(Me.cServices)
        Me.Panel3.Controls.Add(Me.labelControl1)
        Me.Panel3.Controls.Add(Me.LabelControl7)
        Me.Panel3.Controls.Add(Me.cRemotingHost)
        Me.Panel3.Controls.Add(Me.cPanelOptions)
        Me.Panel3.Controls.Add(Me.cPanelLoginPassword)
        Me.Panel3.Name = "Panel3"
        '
        'cPanelOptions
        '
        Me.cPanelOptions.BackColor = System.Drawing.Color.White
        Me.cPanelOptions.Controls.Add(Me.cProxyLable)
        Me.cPanelOptions.Controls.Add(Me.cProxyServerAndPort)
        Me.cPanelOptions.Controls.Add(Me.cDocHost)
        resources.ApplyResources(Me.cPanelOptions, "cPanelOptions")
        Me.cPanelOptions.Name = "cPanelOptions"
        '
        'cProxyLable
        '
        resources.ApplyResources(Me.cProxyLable, "cProxyLable")
        Me.cProxyLable.Name = "cProxyLable"
        '
        'cProxyServerAndPort
        '
        resources.ApplyResources(Me.cProxyServerAndPort, "cProxyServerAndPort")
        Me.cProxyServerAndPort.Name = "cProxyServerAndPort"
        '
        'cDocHost
        '
        resources.ApplyResources(Me.cDocHost, "cDocHost")
        Me.cDocHost.Name = "cDocHost"
        '
        'cPanelLoginPassword
        '
        Me.cPanelLoginPassword.BackColor = System.Drawing.Color.Maroon
        Me.cPanelLoginPassword.Controls.Add(Me.cCancelButton)
        Me.cPanelLoginPassword.Controls.Add(Me.cOptions)
        Me.cPanelLoginPassword.Controls.Add(Me.Label1)
        Me.cPanelLoginPassword.Controls.Add(Me.cLogin)
        Me.cPanelLoginPassword.Controls.Add(Me.cUsername)
        Me.cPanelLoginPassword.Controls.Add(Me.labelControl3)
        Me.cPanelLoginPassword.Controls.Add(Me.cPassword)
        resources.ApplyResources(Me.cPanelLoginPassword, "cPanelLoginPassword")
        Me.cPanelLoginPassword.Name = "cPanelLoginPassword"
        '
        'cCancelButton
        '
        Me.cCancelButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.cCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cCancelButton.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cCancelButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.DimGray
        Me.cCancelButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Silver
        resources.ApplyResources(Me.cCancelButton, "cCancelButton")
        Me.cCancelButton.Name = "cCancelButton"
        Me.cCancelButton.UseVisualStyleBackColor = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Name = "Label1"
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.White
        Me.Panel4.Controls.Add(Me.cBottomImage)
        Me.Panel4.Controls.Add(Me.PictureBox1)
        Me.Panel4.Controls.Add(Me.Panel3)
        Me.Panel4.Controls.Add(Me.cPanelBottom)
        Me.Panel4.Controls.Add(Me.cTopImage)
        resources.ApplyResources(Me.Panel4, "Panel4")
        Me.Panel4.Name = "Panel4"
        '
        'cBottomImage
        '
        Me.cBottomImage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.cBottomImage, "cBottomImage")
        Me.cBottomImage.Name = "cBottomImage"
        Me.cBottomImage.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'cPanelBottom
        '
        Me.cPanelBottom.BackColor = System.Drawing.Color.Maroon
        Me.cPanelBottom.Controls.Add(Me.cLabelLoading)
        resources.ApplyResources(Me.cPanelBottom, "cPanelBottom")
        Me.cPanelBottom.Name = "cPanelBottom"
        '
        'cLabelLoading
        '
        resources.ApplyResources(Me.cLabelLoading, "cLabelLoading")
        Me.cLabelLoading.ForeColor = System.Drawing.Color.White
        Me.cLabelLoading.Name = "cLabelLoading"
        '
        'cTopImage
        '
        Me.cTopImage.BackColor = System.Drawing.Color.Maroon
        resources.ApplyResources(Me.cTopImage, "cTopImage")
        Me.cTopImage.Name = "cTopImage"
        Me.cTopImage.TabStop = False
        '
        'LogOn
        '
        Me.AcceptButton = Me.cLogin
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.cCancelButton
        Me.Controls.Add(Me.Panel4)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LogOn"
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.cPanelOptions.ResumeLayout(False)
        Me.cPanelOptions.PerformLayout()
        Me.cPanelLoginPassword.ResumeLayout(False)
        Me.cPanelLoginPassword.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        CType(Me.cBottomImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cPanelBottom.ResumeLayout(False)
        CType(Me.cTopImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private labelControl1 As System.Windows.Forms.Label
    Private labelControl3 As System.Windows.Forms.Label
    Private WithEvents LabelControl7 As System.Windows.Forms.Label
    Private WithEvents cDatabase As System.Windows.Forms.TextBox
    Private WithEvents cServer As System.Windows.Forms.TextBox
    Private WithEvents labelControl6 As System.Windows.Forms.Label
    Private WithEvents labelControl5 As System.Windows.Forms.Label
    Private WithEvents cWebUIUrl As System.Windows.Forms.TextBox
    Private WithEvents LabelControl2 As System.Windows.Forms.Label
    Private WithEvents cRemotingHost As System.Windows.Forms.TextBox
    Private WithEvents LabelControl8 As System.Windows.Forms.Label
    Private WithEvents cMainProject As System.Windows.Forms.TextBox
    Private WithEvents cMainProjectLabel As System.Windows.Forms.Label
    Private WithEvents LabelControl9 As System.Windows.Forms.Label
    Private WithEvents cWebPublisher As System.Windows.Forms.TextBox
    Friend WithEvents cServices As System.Windows.Forms.ComboBox
    Friend WithEvents cAuthentication As System.Windows.Forms.ComboBox
    Friend WithEvents cUsername As System.Windows.Forms.TextBox
    Friend WithEvents cPassword As System.Windows.Forms.TextBox
    Friend WithEvents cUseRemoting As System.Windows.Forms.CheckBox
    Friend WithEvents cLogin As System.Windows.Forms.Button
    Friend WithEvents cOptions As System.Windows.Forms.Button
    Friend WithEvents cPanelBottom As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents cPanelLoginPassword As System.Windows.Forms.Panel
    Private WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cCancelButton As System.Windows.Forms.Button
    Friend WithEvents cPanelOptions As System.Windows.Forms.Panel
    Friend WithEvents cLabelLoading As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Private WithEvents cDocHost As System.Windows.Forms.TextBox
    Friend WithEvents cTopImage As System.Windows.Forms.PictureBox
    Friend WithEvents cBottomImage As System.Windows.Forms.PictureBox
    Friend WithEvents cProxyLable As System.Windows.Forms.Label
    Friend WithEvents cProxyServerAndPort As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
