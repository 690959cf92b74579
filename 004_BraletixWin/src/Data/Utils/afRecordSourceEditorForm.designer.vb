Namespace Data.Utils
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class afRecordSourceEditorForm
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(afRecordSourceEditorForm))
        Me.cafRecordSourceDesigner = New Braletix.Win.Controls.afRecordSourceDesigner
        Me.cOkButton = New System.Windows.Forms.Button
        Me.cCancelButton = New System.Windows.Forms.Button
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cafRecordSourceDesigner
        '
        Me.cafRecordSourceDesigner.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cafRecordSourceDesigner.Location = New System.Drawing.Point(0, 0)
        Me.cafRecordSourceDesigner.Name = "cafRecordSourceDesigner"
        Me.cafRecordSourceDesigner.RecordSource = CType(resources.GetObject("cafRecordSourceDesigner.RecordSource"), Braletix.Common.Data.afRecordSource)
        Me.cafRecordSourceDesigner.Size = New System.Drawing.Size(587, 518)
        Me.cafRecordSourceDesigner.TabIndex = 0
        '
        'cOkButton
        '
        Me.cOkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cOkButton.Location = New System.Drawing.Point(424, 12)
        Me.cOkButton.Name = "cOkButton"
        Me.cOkButton.Size = New System.Drawing.Size(72, 25)
        Me.cOkButton.TabIndex = 7
        Me.cOkButton.Text = "Ok"
        Me.cOkButton.UseVisualStyleBackColor = True
        '
        'cCancelButton
        '
        Me.cCancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cCancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cCancelButton.Location = New System.Drawing.Point(502, 12)
        Me.cCancelButton.Name = "cCancelButton"
        Me.cCancelButton.Size = New System.Drawing.Size(71, 25)
        Me.cCancelButton.TabIndex = 6
        Me.cCancelButton.Text = "Cancel"
        Me.cCancelButton.UseVisualStyleBackColor = True
        '
        'PanelControl1
        '
        Me.PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PanelControl1.Controls.Add(Me.cOkButton)
        Me.PanelControl1.Controls.Add(Me.cCancelButton)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelControl1.Location = New System.Drawing.Point(0, 518)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(587, 47)
        Me.PanelControl1.TabIndex = 8
        '
        'afRecordSourceEditorForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(587, 565)
        Me.Controls.Add(Me.cafRecordSourceDesigner)
        Me.Controls.Add(Me.PanelControl1)
        Me.Name = "afRecordSourceEditorForm"
        Me.Text = "afRecordSourceEditorForm"
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cafRecordSourceDesigner As Braletix.Win.Controls.afRecordSourceDesigner
    Friend WithEvents cOkButton As System.Windows.Forms.Button
    Friend WithEvents cCancelButton As System.Windows.Forms.Button
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
End Class
End Namespace
