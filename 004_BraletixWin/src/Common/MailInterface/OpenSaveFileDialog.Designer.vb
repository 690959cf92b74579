Namespace Common.MailInterface
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OpenSaveFileDialog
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
        Me.cSave = New DevExpress.XtraEditors.CheckButton
        Me.cCancel = New DevExpress.XtraEditors.CheckButton
        Me.cOpen = New DevExpress.XtraEditors.CheckButton
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl
        Me.cFileName = New DevExpress.XtraEditors.LabelControl
        Me.cFileType = New DevExpress.XtraEditors.LabelControl
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cSave
        '
        Me.cSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cSave.Location = New System.Drawing.Point(223, 97)
        Me.cSave.Name = "cSave"
        Me.cSave.Size = New System.Drawing.Size(75, 23)
        Me.cSave.TabIndex = 1
        Me.cSave.Text = "lSave"
        '
        'cCancel
        '
        Me.cCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cCancel.Location = New System.Drawing.Point(304, 97)
        Me.cCancel.Name = "cCancel"
        Me.cCancel.Size = New System.Drawing.Size(75, 23)
        Me.cCancel.TabIndex = 2
        Me.cCancel.Text = "lCancel"
        '
        'cOpen
        '
        Me.cOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cOpen.Location = New System.Drawing.Point(142, 97)
        Me.cOpen.Name = "cOpen"
        Me.cOpen.Size = New System.Drawing.Size(75, 23)
        Me.cOpen.TabIndex = 0
        Me.cOpen.Text = "lOpen"
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LabelControl1.Appearance.Options.UseFont = True
        Me.LabelControl1.Location = New System.Drawing.Point(12, 12)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(214, 13)
        Me.LabelControl1.TabIndex = 3
        Me.LabelControl1.Text = "lDo you want to open or save this file?"
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(3, 3)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(33, 13)
        Me.LabelControl2.TabIndex = 4
        Me.LabelControl2.Text = "lName:"
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(3, 21)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(30, 13)
        Me.LabelControl3.TabIndex = 5
        Me.LabelControl3.Text = "lType:"
        '
        'cFileName
        '
        Me.cFileName.Location = New System.Drawing.Point(42, 3)
        Me.cFileName.Name = "cFileName"
        Me.cFileName.Size = New System.Drawing.Size(42, 13)
        Me.cFileName.TabIndex = 6
        Me.cFileName.Text = "<name>"
        '
        'cFileType
        '
        Me.cFileType.Location = New System.Drawing.Point(42, 21)
        Me.cFileType.Name = "cFileType"
        Me.cFileType.Size = New System.Drawing.Size(38, 13)
        Me.cFileType.TabIndex = 7
        Me.cFileType.Text = "<type>"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelControl2, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.cFileType, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.cFileName, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelControl3, 0, 1)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(26, 41)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(349, 37)
        Me.TableLayoutPanel1.TabIndex = 8
        '
        'OpenSaveFileDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cCancel
        Me.ClientSize = New System.Drawing.Size(387, 132)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.cOpen)
        Me.Controls.Add(Me.cCancel)
        Me.Controls.Add(Me.cSave)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "OpenSaveFileDialog"
        Me.Text = "lFile Download"
        Me.Controls.SetChildIndex(Me.cSave, 0)
        Me.Controls.SetChildIndex(Me.cCancel, 0)
        Me.Controls.SetChildIndex(Me.cOpen, 0)
        Me.Controls.SetChildIndex(Me.LabelControl1, 0)
        Me.Controls.SetChildIndex(Me.TableLayoutPanel1, 0)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cSave As DevExpress.XtraEditors.CheckButton
    Friend WithEvents cCancel As DevExpress.XtraEditors.CheckButton
    Friend WithEvents cOpen As DevExpress.XtraEditors.CheckButton
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cFileName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cFileType As DevExpress.XtraEditors.LabelControl
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
End Class
End Namespace
