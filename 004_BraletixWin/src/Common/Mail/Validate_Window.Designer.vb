Namespace Common.Mail
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Validate_Window
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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
    'Può essere modificata mediante l'utilizzo di Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.cClose = New DevExpress.XtraEditors.LabelControl
        Me.cList = New DevExpress.XtraEditors.ListBoxControl
        Me.cFilter_Rezult_Worker = New System.ComponentModel.BackgroundWorker
        Me.cKey_Press_Wacher = New System.Windows.Forms.Timer(Me.components)
        CType(Me.cList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cClose
        '
        Me.cClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cClose.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(186, Byte))
        Me.cClose.Appearance.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.cClose.Appearance.Options.UseFont = True
        Me.cClose.Appearance.Options.UseForeColor = True
        Me.cClose.Appearance.Options.UseTextOptions = True
        Me.cClose.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.cClose.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.cClose.Location = New System.Drawing.Point(387, 153)
        Me.cClose.Name = "cClose"
        Me.cClose.Size = New System.Drawing.Size(65, 13)
        Me.cClose.TabIndex = 0
        Me.cClose.Text = "Close window"
        '
        'cList
        '
        Me.cList.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.cList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cList.Location = New System.Drawing.Point(0, 0)
        Me.cList.Name = "cList"
        Me.cList.Size = New System.Drawing.Size(454, 168)
        Me.cList.TabIndex = 1
        '
        'cFilter_Rezult_Worker
        '
        '
        'cKey_Press_Wacher
        '
        Me.cKey_Press_Wacher.Enabled = True
        Me.cKey_Press_Wacher.Interval = 10
        '
        'Validate_Window
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.cClose)
        Me.Controls.Add(Me.cList)
        Me.Name = "Validate_Window"
        Me.Size = New System.Drawing.Size(454, 168)
        CType(Me.cList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cClose As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cFilter_Rezult_Worker As System.ComponentModel.BackgroundWorker
    Friend WithEvents cKey_Press_Wacher As System.Windows.Forms.Timer
    Public WithEvents cList As DevExpress.XtraEditors.ListBoxControl

End Class
End Namespace
