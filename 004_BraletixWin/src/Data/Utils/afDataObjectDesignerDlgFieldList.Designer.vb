Namespace Data.Utils
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class afDataObjectDesignerDlgFieldList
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
        Me.cDoneButton = New System.Windows.Forms.Button
        Me.cInsertControlsButton = New System.Windows.Forms.Button
        Me.cFieldList = New System.Windows.Forms.ListBox
        Me.cTrackBarX = New System.Windows.Forms.TrackBar
        Me.cTrackBarY = New System.Windows.Forms.TrackBar
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.cTarget = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        CType(Me.cTrackBarX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cTrackBarY, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cDoneButton
        '
        Me.cDoneButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cDoneButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cDoneButton.Location = New System.Drawing.Point(149, 392)
        Me.cDoneButton.Name = "cDoneButton"
        Me.cDoneButton.Size = New System.Drawing.Size(75, 23)
        Me.cDoneButton.TabIndex = 0
        Me.cDoneButton.Text = "Done"
        Me.cDoneButton.UseVisualStyleBackColor = True
        '
        'cInsertControlsButton
        '
        Me.cInsertControlsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cInsertControlsButton.Location = New System.Drawing.Point(47, 392)
        Me.cInsertControlsButton.Name = "cInsertControlsButton"
        Me.cInsertControlsButton.Size = New System.Drawing.Size(96, 23)
        Me.cInsertControlsButton.TabIndex = 1
        Me.cInsertControlsButton.Text = "Insert Controls"
        Me.cInsertControlsButton.UseVisualStyleBackColor = True
        '
        'cFieldList
        '
        Me.cFieldList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cFieldList.FormattingEnabled = True
        Me.cFieldList.Location = New System.Drawing.Point(12, 64)
        Me.cFieldList.Name = "cFieldList"
        Me.cFieldList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.cFieldList.Size = New System.Drawing.Size(140, 290)
        Me.cFieldList.TabIndex = 2
        '
        'cTrackBarX
        '
        Me.cTrackBarX.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cTrackBarX.LargeChange = 1
        Me.cTrackBarX.Location = New System.Drawing.Point(3, 13)
        Me.cTrackBarX.Maximum = 4
        Me.cTrackBarX.Name = "cTrackBarX"
        Me.cTrackBarX.Size = New System.Drawing.Size(158, 45)
        Me.cTrackBarX.TabIndex = 3
        '
        'cTrackBarY
        '
        Me.cTrackBarY.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cTrackBarY.LargeChange = 1
        Me.cTrackBarY.Location = New System.Drawing.Point(179, 54)
        Me.cTrackBarY.Name = "cTrackBarY"
        Me.cTrackBarY.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.cTrackBarY.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.cTrackBarY.Size = New System.Drawing.Size(45, 308)
        Me.cTrackBarY.TabIndex = 4
        Me.cTrackBarY.Value = 10
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(27, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(42, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Column"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(176, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(28, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Row"
        '
        'cTarget
        '
        Me.cTarget.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cTarget.DisplayMember = "Display"
        Me.cTarget.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cTarget.FormattingEnabled = True
        Me.cTarget.Location = New System.Drawing.Point(61, 360)
        Me.cTarget.Name = "cTarget"
        Me.cTarget.Size = New System.Drawing.Size(163, 21)
        Me.cTarget.TabIndex = 7
        Me.cTarget.ValueMember = "Value"
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 363)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(43, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Target:"
        '
        'afDataObjectDesignerDlgFieldList
        '
        Me.AcceptButton = Me.cInsertControlsButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cDoneButton
        Me.ClientSize = New System.Drawing.Size(244, 427)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cTarget)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cTrackBarY)
        Me.Controls.Add(Me.cTrackBarX)
        Me.Controls.Add(Me.cFieldList)
        Me.Controls.Add(Me.cInsertControlsButton)
        Me.Controls.Add(Me.cDoneButton)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "afDataObjectDesignerDlgFieldList"
        Me.Text = "Field List"
        CType(Me.cTrackBarX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cTrackBarY, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cDoneButton As System.Windows.Forms.Button
    Friend WithEvents cInsertControlsButton As System.Windows.Forms.Button
    Friend WithEvents cFieldList As System.Windows.Forms.ListBox
    Friend WithEvents cTrackBarX As System.Windows.Forms.TrackBar
    Friend WithEvents cTrackBarY As System.Windows.Forms.TrackBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cTarget As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
End Namespace
