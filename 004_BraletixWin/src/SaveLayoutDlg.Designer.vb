<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SaveLayoutDlg
    Inherits Braletix.Win.Forms.afDialog

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cLayoutName = New DevExpress.XtraEditors.TextEdit
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl
        Me.cButtonCancel = New DevExpress.XtraEditors.SimpleButton
        Me.cButtonOk = New DevExpress.XtraEditors.SimpleButton
        CType(Me.cLayoutName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cLayoutName
        '
        Me.cLayoutName.Location = New System.Drawing.Point(103, 33)
        Me.cLayoutName.Name = "cLayoutName"
        Me.cLayoutName.Size = New System.Drawing.Size(330, 20)
        Me.cLayoutName.TabIndex = 4
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(30, 36)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(67, 13)
        Me.LabelControl1.TabIndex = 5
        Me.LabelControl1.Text = "Layout Name:"
        '
        'cButtonCancel
        '
        Me.cButtonCancel.Location = New System.Drawing.Point(358, 71)
        Me.cButtonCancel.Name = "cButtonCancel"
        Me.cButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.cButtonCancel.TabIndex = 6
        Me.cButtonCancel.Text = "Cancel"
        '
        'cButtonOk
        '
        Me.cButtonOk.Location = New System.Drawing.Point(277, 71)
        Me.cButtonOk.Name = "cButtonOk"
        Me.cButtonOk.Size = New System.Drawing.Size(75, 23)
        Me.cButtonOk.TabIndex = 7
        Me.cButtonOk.Text = "OK"
        '
        'SaveLayoutDlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(466, 106)
        Me.Controls.Add(Me.cButtonOk)
        Me.Controls.Add(Me.cButtonCancel)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.cLayoutName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "SaveLayoutDlg"
        Me.Text = "Save Layout As"
        Me.Controls.SetChildIndex(Me.cLayoutName, 0)
        Me.Controls.SetChildIndex(Me.LabelControl1, 0)
        Me.Controls.SetChildIndex(Me.cButtonCancel, 0)
        Me.Controls.SetChildIndex(Me.cButtonOk, 0)
        CType(Me.cLayoutName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cLayoutName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cButtonCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cButtonOk As DevExpress.XtraEditors.SimpleButton
End Class
