<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WebBrowserPopup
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WebBrowserPopup))
        Me.cWebBrowser = New Braletix.Win.Controls.afWebBrowser
        Me.SuspendLayout()
        '
        'cWebBrowser
        '
        Me.cWebBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cWebBrowser.DomainIndependant = False
        Me.cWebBrowser.Location = New System.Drawing.Point(0, 0)
        Me.cWebBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.cWebBrowser.Name = "cWebBrowser"
        Me.cWebBrowser.Size = New System.Drawing.Size(564, 381)
        Me.cWebBrowser.TabIndex = 0
        '
        'WebBrowserPopup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(564, 381)
        Me.Controls.Add(Me.cWebBrowser)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "WebBrowserPopup"
        Me.Text = "Web Browser"
        Me.ResumeLayout(False)

    End Sub
  Friend WithEvents cWebBrowser As Braletix.Win.Controls.afWebBrowser
End Class
