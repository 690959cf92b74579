Namespace Controls.Utils.afDataNavigator
	<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
	Partial Class EditFilter
		Inherits Braletix.Win.Forms.afDialog

		'Form overrides dispose to clean up the component list.
		<System.Diagnostics.DebuggerNonUserCode()> _
		Protected Overrides Sub Dispose(ByVal disposing As Boolean)
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
			MyBase.Dispose(disposing)
		End Sub

		'Required by the Windows Form Designer
		Private components As System.ComponentModel.IContainer

		'NOTE: The following procedure is required by the Windows Form Designer
		'It can be modified using the Windows Form Designer.  
		'Do not modify it using the code editor.
		<System.Diagnostics.DebuggerStepThrough()> _
		Private Sub InitializeComponent()
			Me.AfFilterBuilder1 = New Braletix.Win.Controls.afFilterBuilder()
			Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
			Me.OK_Button = New DevExpress.XtraEditors.SimpleButton()
			Me.Cancel_Button = New DevExpress.XtraEditors.SimpleButton()
			Me.TableLayoutPanel1.SuspendLayout()
			Me.SuspendLayout()
			'
			'AfFilterBuilder1
			'
			Me.AfFilterBuilder1.BackColor = System.Drawing.Color.Transparent
			Me.AfFilterBuilder1.DefaultFilter = Nothing
			Me.AfFilterBuilder1.FilterName = ""
			Me.AfFilterBuilder1.FilterString = ""
			Me.AfFilterBuilder1.Location = New System.Drawing.Point(2, 3)
			Me.AfFilterBuilder1.Name = "AfFilterBuilder1"
			Me.AfFilterBuilder1.Size = New System.Drawing.Size(679, 339)
			Me.AfFilterBuilder1.TabIndex = 4
			Me.AfFilterBuilder1.ViewName = Nothing
			'
			'TableLayoutPanel1
			'
			Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
			Me.TableLayoutPanel1.ColumnCount = 2
			Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
			Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
			Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
			Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
			Me.TableLayoutPanel1.Location = New System.Drawing.Point(529, 345)
			Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
			Me.TableLayoutPanel1.RowCount = 1
			Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
			Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
			Me.TableLayoutPanel1.TabIndex = 5
			'
			'OK_Button
			'
			Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
			Me.OK_Button.Location = New System.Drawing.Point(3, 3)
			Me.OK_Button.Name = "OK_Button"
			Me.OK_Button.Size = New System.Drawing.Size(67, 23)
			Me.OK_Button.TabIndex = 0
			Me.OK_Button.Text = "OK"
			'
			'Cancel_Button
			'
			Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
			Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
			Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
			Me.Cancel_Button.Name = "Cancel_Button"
			Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
			Me.Cancel_Button.TabIndex = 1
			Me.Cancel_Button.Text = "Cancel"
			'
			'EditFilter
			'
			Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
			Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
			Me.CancelButton = Me.Cancel_Button
			Me.ClientSize = New System.Drawing.Size(687, 378)
			Me.Controls.Add(Me.TableLayoutPanel1)
			Me.Controls.Add(Me.AfFilterBuilder1)
			Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
			Me.Name = "EditFilter"
			Me.Text = "EditFilter"
			Me.TableLayoutPanel1.ResumeLayout(False)
			Me.ResumeLayout(False)

		End Sub
		Friend WithEvents AfFilterBuilder1 As Braletix.Win.Controls.afFilterBuilder
		Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
		Friend WithEvents OK_Button As DevExpress.XtraEditors.SimpleButton
		Friend WithEvents Cancel_Button As DevExpress.XtraEditors.SimpleButton
	End Class
End Namespace
