Namespace Common.MailInterface
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TextField
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.cText = New DevExpress.XtraEditors.LabelControl
        Me.cValue = New DevExpress.XtraEditors.TextEdit
        Me.cPanelText = New DevExpress.XtraEditors.PanelControl
        Me.cPanelValue = New DevExpress.XtraEditors.PanelControl
        CType(Me.cValue.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cPanelText, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cPanelText.SuspendLayout()
        CType(Me.cPanelValue, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cPanelValue.SuspendLayout()
        Me.SuspendLayout()
        '
        'cText
        '
        Me.cText.Appearance.Options.UseTextOptions = True
        Me.cText.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
        Me.cText.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.cText.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.cText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cText.Location = New System.Drawing.Point(0, 0)
        Me.cText.Name = "cText"
        Me.cText.Padding = New System.Windows.Forms.Padding(10, 5, 0, 0)
        Me.cText.Size = New System.Drawing.Size(90, 24)
        Me.cText.TabIndex = 0
        Me.cText.Text = "LabelControl1"
        '
        'cValue
        '
        Me.cValue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cValue.Location = New System.Drawing.Point(0, 0)
        Me.cValue.Name = "cValue"
        Me.cValue.Properties.AutoHeight = False
        Me.cValue.Size = New System.Drawing.Size(653, 22)
        Me.cValue.TabIndex = 1
        '
        'cPanelText
        '
        Me.cPanelText.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.cPanelText.Controls.Add(Me.cText)
        Me.cPanelText.Dock = System.Windows.Forms.DockStyle.Left
        Me.cPanelText.Location = New System.Drawing.Point(0, 0)
        Me.cPanelText.Name = "cPanelText"
        Me.cPanelText.Size = New System.Drawing.Size(90, 24)
        Me.cPanelText.TabIndex = 2
        '
        'cPanelValue
        '
        Me.cPanelValue.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cPanelValue.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.cPanelValue.Controls.Add(Me.cValue)
        Me.cPanelValue.Location = New System.Drawing.Point(90, 1)
        Me.cPanelValue.Name = "cPanelValue"
        Me.cPanelValue.Size = New System.Drawing.Size(653, 22)
        Me.cPanelValue.TabIndex = 3
        '
        'TextField
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cPanelValue)
        Me.Controls.Add(Me.cPanelText)
        Me.Name = "TextField"
        Me.Size = New System.Drawing.Size(746, 24)
        CType(Me.cValue.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cPanelText, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cPanelText.ResumeLayout(False)
        CType(Me.cPanelValue, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cPanelValue.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cText As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cValue As DevExpress.XtraEditors.TextEdit
    Friend WithEvents cPanelText As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cPanelValue As DevExpress.XtraEditors.PanelControl

End Class
End Namespace
