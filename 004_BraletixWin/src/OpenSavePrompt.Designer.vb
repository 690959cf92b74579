<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OpenSavePrompt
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.cButtonOpen = New DevExpress.XtraEditors.SimpleButton
        Me.cButtonSave = New DevExpress.XtraEditors.SimpleButton
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl
        Me.cFileName = New DevExpress.XtraEditors.LabelControl
        Me.cFileType = New DevExpress.XtraEditors.LabelControl
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.cButtonOpen, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.cButtonSave, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(201, 71)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(185, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'cButtonOpen
        '
        Me.cButtonOpen.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.cButtonOpen.Location = New System.Drawing.Point(3, 3)
        Me.cButtonOpen.Name = "cButtonOpen"
        Me.cButtonOpen.Size = New System.Drawing.Size(86, 23)
        Me.cButtonOpen.TabIndex = 0
        Me.cButtonOpen.Text = "Open"
        '
        'cButtonSave
        '
        Me.cButtonSave.DialogResult = System.Windows.Forms.DialogResult.No
        Me.cButtonSave.Location = New System.Drawing.Point(95, 3)
        Me.cButtonSave.Name = "cButtonSave"
        Me.cButtonSave.Size = New System.Drawing.Size(87, 23)
        Me.cButtonSave.TabIndex = 1
        Me.cButtonSave.Text = "Save"
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl1.Appearance.Options.UseFont = True
        Me.LabelControl1.Location = New System.Drawing.Point(12, 12)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(248, 16)
        Me.LabelControl1.TabIndex = 1
        Me.LabelControl1.Text = "Do you want to open or save selected files?"
        '
        'cFileName
        '
        Me.cFileName.Location = New System.Drawing.Point(38, 34)
        Me.cFileName.Name = "cFileName"
        Me.cFileName.Size = New System.Drawing.Size(66, 13)
        Me.cFileName.TabIndex = 2
        Me.cFileName.Text = "LabelControl2"
        '
        'cFileType
        '
        Me.cFileType.Location = New System.Drawing.Point(38, 53)
        Me.cFileType.Name = "cFileType"
        Me.cFileType.Size = New System.Drawing.Size(66, 13)
        Me.cFileType.TabIndex = 3
        Me.cFileType.Text = "LabelControl3"
        '
        'OpenSavePrompt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(398, 112)
        Me.Controls.Add(Me.cFileType)
        Me.Controls.Add(Me.cFileName)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "OpenSavePrompt"
        Me.Text = "File Download"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cButtonOpen As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cButtonSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cFileName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cFileType As DevExpress.XtraEditors.LabelControl
End Class
