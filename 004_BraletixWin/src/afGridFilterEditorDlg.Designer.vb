<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class afGridFilterEditorDlg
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.cOk = New System.Windows.Forms.Button
        Me.cCancel = New System.Windows.Forms.Button
        Me.cFilterControl = New DevExpress.XtraEditors.FilterControl
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.Controls.Add(Me.cOk, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.cCancel, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(203, 233)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(157, 29)
        Me.TableLayoutPanel1.TabIndex = 7
        '
        'cOk
        '
        Me.cOk.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cOk.Location = New System.Drawing.Point(5, 3)
        Me.cOk.Name = "cOk"
        Me.cOk.Size = New System.Drawing.Size(67, 23)
        Me.cOk.TabIndex = 0
        Me.cOk.Text = "OK"
        '
        'cCancel
        '
        Me.cCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cCancel.Location = New System.Drawing.Point(84, 3)
        Me.cCancel.Name = "cCancel"
        Me.cCancel.Size = New System.Drawing.Size(67, 23)
        Me.cCancel.TabIndex = 1
        Me.cCancel.Text = "Cancel"
        '
        'cFilterControl
        '
        Me.cFilterControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cFilterControl.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.cFilterControl.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.cFilterControl.Location = New System.Drawing.Point(3, 3)
        Me.cFilterControl.Margin = New System.Windows.Forms.Padding(0)
        Me.cFilterControl.Name = "cFilterControl"
        Me.cFilterControl.Size = New System.Drawing.Size(368, 227)
        Me.cFilterControl.TabIndex = 8
        Me.cFilterControl.Text = "FilterControl1"
        '
        'afGridFilterEditorDlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(372, 274)
        Me.Controls.Add(Me.cFilterControl)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "afGridFilterEditorDlg"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Filter Editor"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cOk As System.Windows.Forms.Button
    Friend WithEvents cCancel As System.Windows.Forms.Button
    Friend WithEvents cFilterControl As DevExpress.XtraEditors.FilterControl
End Class
