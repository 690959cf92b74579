<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CheckInAsPrompt
    Inherits Global.Braletix.Win.Forms.afDialog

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
        Me.cButtonSave = New DevExpress.XtraEditors.SimpleButton
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl
        Me.cNewName = New DevExpress.XtraEditors.TextEdit
        CType(Me.cNewName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cButtonSave
        '
        Me.cButtonSave.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cButtonSave.Location = New System.Drawing.Point(296, 68)
        Me.cButtonSave.Name = "cButtonSave"
        Me.cButtonSave.Size = New System.Drawing.Size(87, 23)
        Me.cButtonSave.TabIndex = 1
        Me.cButtonSave.Text = "Check In"
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl1.Appearance.Options.UseFont = True
        Me.LabelControl1.Location = New System.Drawing.Point(12, 12)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(82, 16)
        Me.LabelControl1.TabIndex = 1
        Me.LabelControl1.Text = "New file name"
        '
        'cNewName
        '
        Me.cNewName.Location = New System.Drawing.Point(12, 34)
        Me.cNewName.Name = "cNewName"
        Me.cNewName.Size = New System.Drawing.Size(371, 20)
        Me.cNewName.TabIndex = 2
        '
        'CheckInAsPrompt
        '
        Me.AcceptButton = Me.cButtonSave
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(398, 103)
        Me.Controls.Add(Me.cButtonSave)
        Me.Controls.Add(Me.cNewName)
        Me.Controls.Add(Me.LabelControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "CheckInAsPrompt"
        Me.Text = "Check In As New"
        CType(Me.cNewName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cButtonSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cNewName As DevExpress.XtraEditors.TextEdit
End Class
