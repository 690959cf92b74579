<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class afFindAndReplaceDlg
    Inherits Braletix.Win.Forms.afDialog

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
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl
        Me.cFindBox = New DevExpress.XtraEditors.TextEdit
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl
        Me.cReplaceBox = New DevExpress.XtraEditors.TextEdit
        Me.cButtonFind = New DevExpress.XtraEditors.SimpleButton
        Me.cButtonReplace = New DevExpress.XtraEditors.SimpleButton
        Me.cButtonReplaceAll = New DevExpress.XtraEditors.SimpleButton
        Me.cReplaceArea = New DevExpress.XtraEditors.RadioGroup
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl
        CType(Me.cFindBox.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cReplaceBox.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cReplaceArea.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(26, 15)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(51, 13)
        Me.LabelControl1.TabIndex = 0
        Me.LabelControl1.Text = "Find what:"
        '
        'cFindBox
        '
        Me.cFindBox.Location = New System.Drawing.Point(83, 12)
        Me.cFindBox.Name = "cFindBox"
        Me.cFindBox.Size = New System.Drawing.Size(322, 20)
        Me.cFindBox.TabIndex = 1
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(12, 41)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(65, 13)
        Me.LabelControl2.TabIndex = 2
        Me.LabelControl2.Text = "Replace with:"
        '
        'cReplaceBox
        '
        Me.cReplaceBox.Location = New System.Drawing.Point(83, 38)
        Me.cReplaceBox.Name = "cReplaceBox"
        Me.cReplaceBox.Size = New System.Drawing.Size(322, 20)
        Me.cReplaceBox.TabIndex = 3
        '
        'cButtonFind
        '
        Me.cButtonFind.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cButtonFind.Location = New System.Drawing.Point(170, 96)
        Me.cButtonFind.Name = "cButtonFind"
        Me.cButtonFind.Size = New System.Drawing.Size(75, 23)
        Me.cButtonFind.TabIndex = 4
        Me.cButtonFind.Text = "Find Next"
        '
        'cButtonReplace
        '
        Me.cButtonReplace.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cButtonReplace.Location = New System.Drawing.Point(251, 96)
        Me.cButtonReplace.Name = "cButtonReplace"
        Me.cButtonReplace.Size = New System.Drawing.Size(75, 23)
        Me.cButtonReplace.TabIndex = 5
        Me.cButtonReplace.Text = "Replace"
        '
        'cButtonReplaceAll
        '
        Me.cButtonReplaceAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cButtonReplaceAll.Location = New System.Drawing.Point(332, 96)
        Me.cButtonReplaceAll.Name = "cButtonReplaceAll"
        Me.cButtonReplaceAll.Size = New System.Drawing.Size(75, 23)
        Me.cButtonReplaceAll.TabIndex = 6
        Me.cButtonReplaceAll.Text = "Replace All"
        '
        'cReplaceArea
        '
        Me.cReplaceArea.EditValue = False
        Me.cReplaceArea.Location = New System.Drawing.Point(83, 64)
        Me.cReplaceArea.Name = "cReplaceArea"
        Me.cReplaceArea.Properties.Columns = 2
        Me.cReplaceArea.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(False, "In All Cells"), New DevExpress.XtraEditors.Controls.RadioGroupItem(True, "In Selected Cells")})
        Me.cReplaceArea.Size = New System.Drawing.Size(204, 23)
        Me.cReplaceArea.TabIndex = 7
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(24, 69)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(53, 13)
        Me.LabelControl3.TabIndex = 8
        Me.LabelControl3.Text = "Replace in:"
        '
        'afFindAndReplaceDlg
        '
        Me.AcceptButton = Me.cButtonFind
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(419, 131)
        Me.Controls.Add(Me.LabelControl3)
        Me.Controls.Add(Me.cReplaceArea)
        Me.Controls.Add(Me.cButtonReplaceAll)
        Me.Controls.Add(Me.cButtonReplace)
        Me.Controls.Add(Me.cButtonFind)
        Me.Controls.Add(Me.cReplaceBox)
        Me.Controls.Add(Me.LabelControl2)
        Me.Controls.Add(Me.cFindBox)
        Me.Controls.Add(Me.LabelControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "afFindAndReplaceDlg"
        Me.Text = "Find and Replace"
        Me.Controls.SetChildIndex(Me.LabelControl1, 0)
        Me.Controls.SetChildIndex(Me.cFindBox, 0)
        Me.Controls.SetChildIndex(Me.LabelControl2, 0)
        Me.Controls.SetChildIndex(Me.cReplaceBox, 0)
        Me.Controls.SetChildIndex(Me.cButtonFind, 0)
        Me.Controls.SetChildIndex(Me.cButtonReplace, 0)
        Me.Controls.SetChildIndex(Me.cButtonReplaceAll, 0)
        Me.Controls.SetChildIndex(Me.cReplaceArea, 0)
        Me.Controls.SetChildIndex(Me.LabelControl3, 0)
        CType(Me.cFindBox.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cReplaceBox.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cReplaceArea.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cFindBox As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cReplaceBox As DevExpress.XtraEditors.TextEdit
    Friend WithEvents cButtonFind As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cButtonReplace As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cButtonReplaceAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cReplaceArea As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
End Class
