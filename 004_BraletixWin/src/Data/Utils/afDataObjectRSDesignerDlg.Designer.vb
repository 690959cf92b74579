Namespace Data.Utils
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class afDataObjectRSDesignerDlg
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(afDataObjectRSDesignerDlg))
        Me.cCancel = New System.Windows.Forms.Button
        Me.cGenerate = New System.Windows.Forms.Button
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl
        Me.cGeneratedcode = New DevExpress.XtraEditors.MemoEdit
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl
        Me.cObjectName = New System.Windows.Forms.TextBox
        Me.cAfRecordSourceDesigner = New Braletix.Win.Controls.afRecordSourceDesigner
        CType(Me.cGeneratedcode.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cCancel
        '
        Me.cCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cCancel.Location = New System.Drawing.Point(554, 690)
        Me.cCancel.Name = "cCancel"
        Me.cCancel.Size = New System.Drawing.Size(71, 21)
        Me.cCancel.TabIndex = 3
        Me.cCancel.Text = "Close"
        Me.cCancel.UseVisualStyleBackColor = True
        '
        'cGenerate
        '
        Me.cGenerate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cGenerate.Location = New System.Drawing.Point(476, 690)
        Me.cGenerate.Name = "cGenerate"
        Me.cGenerate.Size = New System.Drawing.Size(72, 21)
        Me.cGenerate.TabIndex = 2
        Me.cGenerate.Text = "Generate"
        Me.cGenerate.UseVisualStyleBackColor = True
        '
        'LabelControl3
        '
        Me.LabelControl3.Appearance.Options.UseTextOptions = True
        Me.LabelControl3.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl3.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.LabelControl3.Location = New System.Drawing.Point(12, 522)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(110, 13)
        Me.LabelControl3.TabIndex = 35
        Me.LabelControl3.Text = "afRecordSource code:"
        '
        'cGeneratedcode
        '
        Me.cGeneratedcode.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cGeneratedcode.Location = New System.Drawing.Point(12, 541)
        Me.cGeneratedcode.Name = "cGeneratedcode"
        Me.cGeneratedcode.Size = New System.Drawing.Size(609, 143)
        Me.cGeneratedcode.TabIndex = 36
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.Options.UseTextOptions = True
        Me.LabelControl1.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl1.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.LabelControl1.Location = New System.Drawing.Point(14, 10)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(36, 13)
        Me.LabelControl1.TabIndex = 40
        Me.LabelControl1.Text = "Name:"
        '
        'cObjectName
        '
        Me.cObjectName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cObjectName.Location = New System.Drawing.Point(56, 7)
        Me.cObjectName.Name = "cObjectName"
        Me.cObjectName.Size = New System.Drawing.Size(564, 20)
        Me.cObjectName.TabIndex = 39
        '
        'cAfRecordSourceDesigner
        '
        Me.cAfRecordSourceDesigner.Location = New System.Drawing.Point(3, 33)
        Me.cAfRecordSourceDesigner.Name = "cAfRecordSourceDesigner"
        Me.cAfRecordSourceDesigner.RecordSource = CType(resources.GetObject("cAfRecordSourceDesigner.RecordSource"), Braletix.Common.Data.afRecordSource)
        Me.cAfRecordSourceDesigner.Size = New System.Drawing.Size(631, 483)
        Me.cAfRecordSourceDesigner.TabIndex = 37
        '
        'afDataObjectRSDesignerDlg
        '
        Me.AcceptButton = Me.cGenerate
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cCancel
        Me.ClientSize = New System.Drawing.Size(637, 719)
        Me.Controls.Add(Me.cAfRecordSourceDesigner)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.cObjectName)
        Me.Controls.Add(Me.cGeneratedcode)
        Me.Controls.Add(Me.LabelControl3)
        Me.Controls.Add(Me.cGenerate)
        Me.Controls.Add(Me.cCancel)
        Me.MinimumSize = New System.Drawing.Size(645, 634)
        Me.Name = "afDataObjectRSDesignerDlg"
        Me.Text = "ProcedureCall Object Designer"
        CType(Me.cGeneratedcode.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cCancel As System.Windows.Forms.Button
    Friend WithEvents cGenerate As System.Windows.Forms.Button
    Protected Friend WithEvents Icons As System.Windows.Forms.ImageList
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cGeneratedcode As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cObjectName As System.Windows.Forms.TextBox
    Friend WithEvents cAfRecordSourceDesigner As Braletix.Win.Controls.afRecordSourceDesigner
End Class
End Namespace
