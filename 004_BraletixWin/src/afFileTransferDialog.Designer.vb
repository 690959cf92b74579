<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class afFileTransferDialog
	Inherits DevExpress.XtraEditors.XtraForm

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

	Friend WithEvents cProgress As DevExpress.XtraEditors.ProgressBarControl
	Friend WithEvents cFileNoLbl As DevExpress.XtraEditors.LabelControl
	Friend WithEvents cCancel As DevExpress.XtraEditors.SimpleButton
	Friend WithEvents cStatus As DevExpress.XtraEditors.LabelControl
	Friend WithEvents cSize As DevExpress.XtraEditors.LabelControl
	Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
	Friend WithEvents cCloser As System.Windows.Forms.Timer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.   
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(afFileTransferDialog))
		Me.cProgress = New DevExpress.XtraEditors.ProgressBarControl
		Me.cFileNoLbl = New DevExpress.XtraEditors.LabelControl
		Me.cCancel = New DevExpress.XtraEditors.SimpleButton
		Me.cStatus = New DevExpress.XtraEditors.LabelControl
		Me.cSize = New DevExpress.XtraEditors.LabelControl
		Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel
		Me.cCloser = New System.Windows.Forms.Timer(Me.components)
		CType(Me.cProgress.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.FlowLayoutPanel1.SuspendLayout()
		Me.SuspendLayout()
		'
		'cProgress
		'
		Me.cProgress.Location = New System.Drawing.Point(5, 25)
		Me.cProgress.Name = "cProgress"
		Me.cProgress.Size = New System.Drawing.Size(446, 23)
		Me.cProgress.TabIndex = 1
		'
		'cFileNoLbl
		'
		Me.cFileNoLbl.Location = New System.Drawing.Point(8, 6)
		Me.cFileNoLbl.Name = "cFileNoLbl"
		Me.cFileNoLbl.Size = New System.Drawing.Size(0, 13)
		Me.cFileNoLbl.TabIndex = 2
		'
		'cCancel
		'
		Me.cCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cCancel.Location = New System.Drawing.Point(457, 25)
		Me.cCancel.Name = "cCancel"
		Me.cCancel.Size = New System.Drawing.Size(45, 23)
		Me.cCancel.TabIndex = 4
		Me.cCancel.Text = "Cancel"
		'
		'cStatus
		'
		Me.cStatus.Location = New System.Drawing.Point(3, 3)
		Me.cStatus.Name = "cStatus"
		Me.cStatus.Size = New System.Drawing.Size(0, 13)
		Me.cStatus.TabIndex = 5
		'
		'cSize
		'
		Me.cSize.Location = New System.Drawing.Point(9, 3)
		Me.cSize.Name = "cSize"
		Me.cSize.Size = New System.Drawing.Size(0, 13)
		Me.cSize.TabIndex = 6
		'
		'FlowLayoutPanel1
		'
		Me.FlowLayoutPanel1.Controls.Add(Me.cStatus)
		Me.FlowLayoutPanel1.Controls.Add(Me.cSize)
		Me.FlowLayoutPanel1.Location = New System.Drawing.Point(5, 54)
		Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
		Me.FlowLayoutPanel1.Size = New System.Drawing.Size(497, 20)
		Me.FlowLayoutPanel1.TabIndex = 7
		'
		'cCloser
		'
		Me.cCloser.Enabled = True
		'
		'afFileTransferDialog
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.CancelButton = Me.cCancel
		Me.ClientSize = New System.Drawing.Size(509, 82)
		Me.Controls.Add(Me.FlowLayoutPanel1)
		Me.Controls.Add(Me.cCancel)
		Me.Controls.Add(Me.cFileNoLbl)
		Me.Controls.Add(Me.cProgress)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Name = "afFileTransferDialog"
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "File Progress"
		CType(Me.cProgress.Properties, System.ComponentModel.ISupportInitialize).EndInit()
		Me.FlowLayoutPanel1.ResumeLayout(False)
		Me.FlowLayoutPanel1.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

End Class
