Namespace Controls.Utils.afDataNavigator
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetMaxRecords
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
        Me.OK_Button = New DevExpress.XtraEditors.SimpleButton
        Me.Cancel_Button = New DevExpress.XtraEditors.SimpleButton
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl
        Me.cMaxRecords = New DevExpress.XtraEditors.TextEdit
        Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel
        Me.cMaxRecordCount = New DevExpress.XtraEditors.LabelControl
        Me.cSetAsDefault = New DevExpress.XtraEditors.CheckEdit
        Me.cSuggestLink = New DevExpress.XtraEditors.HyperLinkEdit
        Me.cTrackBar = New DevExpress.XtraEditors.TrackBarControl
        Me.cMaxRecordsText = New DevExpress.XtraEditors.LabelControl
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.cMaxRecords.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl2.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        CType(Me.cSetAsDefault.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cSuggestLink.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cTrackBar.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(170, 5)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(248, 5)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.OK_Button)
        Me.PanelControl1.Controls.Add(Me.Cancel_Button)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelControl1.Location = New System.Drawing.Point(0, 183)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(327, 36)
        Me.PanelControl1.TabIndex = 4
        '
        'cMaxRecords
        '
        Me.cMaxRecords.Location = New System.Drawing.Point(129, 3)
        Me.cMaxRecords.Name = "cMaxRecords"
        Me.cMaxRecords.Properties.DisplayFormat.FormatString = "#,#"
        Me.cMaxRecords.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.cMaxRecords.Size = New System.Drawing.Size(65, 20)
        Me.cMaxRecords.TabIndex = 5
        '
        'PanelControl2
        '
        Me.PanelControl2.Controls.Add(Me.FlowLayoutPanel1)
        Me.PanelControl2.Controls.Add(Me.cSuggestLink)
        Me.PanelControl2.Controls.Add(Me.cTrackBar)
        Me.PanelControl2.Controls.Add(Me.cMaxRecordsText)
        Me.PanelControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl2.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl2.Name = "PanelControl2"
        Me.PanelControl2.Size = New System.Drawing.Size(327, 219)
        Me.PanelControl2.TabIndex = 5
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.cMaxRecordCount)
        Me.FlowLayoutPanel1.Controls.Add(Me.cMaxRecords)
        Me.FlowLayoutPanel1.Controls.Add(Me.cSetAsDefault)
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(5, 120)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(322, 59)
        Me.FlowLayoutPanel1.TabIndex = 7
        '
        'cMaxRecordCount
        '
        Me.cMaxRecordCount.Location = New System.Drawing.Point(3, 5)
        Me.cMaxRecordCount.Margin = New System.Windows.Forms.Padding(3, 5, 3, 3)
        Me.cMaxRecordCount.Name = "cMaxRecordCount"
        Me.cMaxRecordCount.Size = New System.Drawing.Size(120, 13)
        Me.cMaxRecordCount.TabIndex = 1
        Me.cMaxRecordCount.Text = "Maximum Record Count: "
        '
        'cSetAsDefault
        '
        Me.cSetAsDefault.AutoSizeInLayoutControl = True
        Me.cSetAsDefault.Location = New System.Drawing.Point(200, 3)
        Me.cSetAsDefault.Name = "cSetAsDefault"
        Me.cSetAsDefault.Properties.Caption = "Set as Default"
        Me.cSetAsDefault.Size = New System.Drawing.Size(117, 19)
        Me.cSetAsDefault.TabIndex = 2
        '
        'cSuggestLink
        '
        Me.cSuggestLink.EditValue = "Click here to determine the best connection speed"
        Me.cSuggestLink.Location = New System.Drawing.Point(20, 48)
        Me.cSuggestLink.Name = "cSuggestLink"
        Me.cSuggestLink.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.cSuggestLink.Size = New System.Drawing.Size(302, 18)
        Me.cSuggestLink.TabIndex = 6
        '
        'cTrackBar
        '
        Me.cTrackBar.EditValue = 5
        Me.cTrackBar.Location = New System.Drawing.Point(12, 72)
        Me.cTrackBar.Name = "cTrackBar"
        Me.cTrackBar.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.cTrackBar.Properties.LargeChange = 1
        Me.cTrackBar.Properties.Maximum = 5
        Me.cTrackBar.Size = New System.Drawing.Size(297, 50)
        Me.cTrackBar.TabIndex = 3
        Me.cTrackBar.Value = 5
        '
        'cMaxRecordsText
        '
        Me.cMaxRecordsText.Location = New System.Drawing.Point(20, 13)
        Me.cMaxRecordsText.Name = "cMaxRecordsText"
        Me.cMaxRecordsText.Size = New System.Drawing.Size(271, 26)
        Me.cMaxRecordsText.TabIndex = 0
        Me.cMaxRecordsText.Text = "User the slider or enter the maximum number  of records" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "you would like to have displayed. "
        '
        'SetMaxRecords
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(327, 219)
        Me.Controls.Add(Me.PanelControl1)
        Me.Controls.Add(Me.PanelControl2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "SetMaxRecords"
        Me.Text = "Set Max Records"
        Me.Controls.SetChildIndex(Me.PanelControl2, 0)
        Me.Controls.SetChildIndex(Me.PanelControl1, 0)
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.cMaxRecords.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl2.ResumeLayout(False)
        Me.PanelControl2.PerformLayout()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        CType(Me.cSetAsDefault.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cSuggestLink.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cTrackBar.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OK_Button As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Cancel_Button As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cMaxRecords As DevExpress.XtraEditors.TextEdit
    Friend WithEvents PanelControl2 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cSetAsDefault As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cMaxRecordCount As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cMaxRecordsText As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cTrackBar As DevExpress.XtraEditors.TrackBarControl
    Friend WithEvents cSuggestLink As DevExpress.XtraEditors.HyperLinkEdit
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
End Class
End Namespace
