Namespace Controls.Utils.afImageCollection
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class afImageLocator
    Inherits Braletix.Win.Forms.afDialog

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

    Private components As System.ComponentModel.IContainer

    'Der Formular-Designer benötigt die folgende Methode
    'Sie kann mit dem Formular-Designer geändert werden.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.cButtonOK = New DevExpress.XtraEditors.SimpleButton()
        Me.cButtonCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.cRadioIconSize = New DevExpress.XtraEditors.RadioGroup()
        Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.cMaxRec = New DevExpress.XtraEditors.TextEdit()
        Me.cRadioListView = New DevExpress.XtraEditors.RadioGroup()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.cSearch = New DevExpress.XtraEditors.TextEdit()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.cFolderList = New DevExpress.XtraEditors.ListBoxControl()
        Me.SplitContainerControl1 = New DevExpress.XtraEditors.SplitContainerControl()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.cRadioIconSize.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl2.SuspendLayout()
        CType(Me.cMaxRec.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cRadioListView.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cSearch.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cFolderList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainerControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControl1
        '
        Me.PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PanelControl1.Controls.Add(Me.cButtonOK)
        Me.PanelControl1.Controls.Add(Me.cButtonCancel)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelControl1.Location = New System.Drawing.Point(0, 563)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(961, 50)
        Me.PanelControl1.TabIndex = 4
        '
        'cButtonOK
        '
        Me.cButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cButtonOK.Location = New System.Drawing.Point(782, 15)
        Me.cButtonOK.Name = "cButtonOK"
        Me.cButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.cButtonOK.TabIndex = 1
        Me.cButtonOK.Text = "OK"
        '
        'cButtonCancel
        '
        Me.cButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cButtonCancel.Location = New System.Drawing.Point(874, 15)
        Me.cButtonCancel.Name = "cButtonCancel"
        Me.cButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.cButtonCancel.TabIndex = 0
        Me.cButtonCancel.Text = "Cancel"
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(660, 21)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(47, 13)
        Me.LabelControl2.TabIndex = 8
        Me.LabelControl2.Text = "Icon Size:"
        '
        'cRadioIconSize
        '
        Me.cRadioIconSize.EditValue = 16
        Me.cRadioIconSize.Location = New System.Drawing.Point(713, 11)
        Me.cRadioIconSize.Name = "cRadioIconSize"
        Me.cRadioIconSize.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.cRadioIconSize.Properties.Appearance.Options.UseBackColor = True
        Me.cRadioIconSize.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.cRadioIconSize.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(16, "16"), New DevExpress.XtraEditors.Controls.RadioGroupItem(24, "24")})
        Me.cRadioIconSize.Size = New System.Drawing.Size(117, 33)
        Me.cRadioIconSize.TabIndex = 6
        '
        'PanelControl2
        '
        Me.PanelControl2.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PanelControl2.Controls.Add(Me.LabelControl5)
        Me.PanelControl2.Controls.Add(Me.cMaxRec)
        Me.PanelControl2.Controls.Add(Me.cRadioListView)
        Me.PanelControl2.Controls.Add(Me.cRadioIconSize)
        Me.PanelControl2.Controls.Add(Me.LabelControl3)
        Me.PanelControl2.Controls.Add(Me.LabelControl2)
        Me.PanelControl2.Controls.Add(Me.LabelControl4)
        Me.PanelControl2.Controls.Add(Me.LabelControl1)
        Me.PanelControl2.Controls.Add(Me.cSearch)
        Me.PanelControl2.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControl2.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl2.Name = "PanelControl2"
        Me.PanelControl2.Size = New System.Drawing.Size(961, 51)
        Me.PanelControl2.TabIndex = 6
        '
        'LabelControl5
        '
        Me.LabelControl5.Location = New System.Drawing.Point(298, 20)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(49, 13)
        Me.LabelControl5.TabIndex = 13
        Me.LabelControl5.Text = "Max Rec.:"
        '
        'cMaxRec
        '
        Me.cMaxRec.EditValue = "200"
        Me.cMaxRec.Location = New System.Drawing.Point(353, 17)
        Me.cMaxRec.Name = "cMaxRec"
        Me.cMaxRec.Properties.Appearance.Options.UseTextOptions = True
        Me.cMaxRec.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.cMaxRec.Size = New System.Drawing.Size(46, 20)
        Me.cMaxRec.TabIndex = 12
        '
        'cRadioListView
        '
        Me.cRadioListView.EditValue = 24
        Me.cRadioListView.Location = New System.Drawing.Point(495, 11)
        Me.cRadioListView.Name = "cRadioListView"
        Me.cRadioListView.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.cRadioListView.Properties.Appearance.Options.UseBackColor = True
        Me.cRadioListView.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.cRadioListView.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(16, "Large"), New DevExpress.XtraEditors.Controls.RadioGroupItem(24, "List")})
        Me.cRadioListView.Size = New System.Drawing.Size(129, 33)
        Me.cRadioListView.TabIndex = 9
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(442, 21)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(47, 13)
        Me.LabelControl3.TabIndex = 10
        Me.LabelControl3.Text = "Icon Size:"
        '
        'LabelControl4
        '
        Me.LabelControl4.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline)
        Me.LabelControl4.Appearance.ForeColor = System.Drawing.Color.Blue
        Me.LabelControl4.Appearance.Options.UseFont = True
        Me.LabelControl4.Appearance.Options.UseForeColor = True
        Me.LabelControl4.Location = New System.Drawing.Point(886, 20)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(58, 13)
        Me.LabelControl4.TabIndex = 2
        Me.LabelControl4.Text = "Icon manual"
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(41, 20)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(45, 13)
        Me.LabelControl1.TabIndex = 1
        Me.LabelControl1.Text = "Filter for:"
        '
        'cSearch
        '
        Me.cSearch.Location = New System.Drawing.Point(92, 17)
        Me.cSearch.Name = "cSearch"
        Me.cSearch.Size = New System.Drawing.Size(165, 20)
        Me.cSearch.TabIndex = 0
        '
        'ListView1
        '
        Me.ListView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView1.Location = New System.Drawing.Point(0, 0)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(750, 512)
        Me.ListView1.TabIndex = 7
        Me.ListView1.UseCompatibleStateImageBehavior = False
        '
        'cFolderList
        '
        Me.cFolderList.DisplayMember = "Folder"
        Me.cFolderList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cFolderList.Location = New System.Drawing.Point(0, 0)
        Me.cFolderList.Name = "cFolderList"
        Me.cFolderList.Size = New System.Drawing.Size(205, 512)
        Me.cFolderList.TabIndex = 8
        Me.cFolderList.ValueMember = "Folder"
        '
        'SplitContainerControl1
        '
        Me.SplitContainerControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerControl1.FixedPanel = DevExpress.XtraEditors.SplitFixedPanel.None
        Me.SplitContainerControl1.Location = New System.Drawing.Point(0, 51)
        Me.SplitContainerControl1.Name = "SplitContainerControl1"
        Me.SplitContainerControl1.Panel1.Controls.Add(Me.cFolderList)
        Me.SplitContainerControl1.Panel1.Text = "Panel1"
        Me.SplitContainerControl1.Panel2.Controls.Add(Me.ListView1)
        Me.SplitContainerControl1.Panel2.Text = "Panel2"
        Me.SplitContainerControl1.Size = New System.Drawing.Size(961, 512)
        Me.SplitContainerControl1.SplitterPosition = 205
        Me.SplitContainerControl1.TabIndex = 9
        Me.SplitContainerControl1.Text = "SplitContainerControl1"
        '
        'afImageLocator
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cButtonCancel
        Me.ClientSize = New System.Drawing.Size(961, 613)
        Me.Controls.Add(Me.SplitContainerControl1)
        Me.Controls.Add(Me.PanelControl2)
        Me.Controls.Add(Me.PanelControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "afImageLocator"
        Me.Text = "Icon Locator"
        Me.Controls.SetChildIndex(Me.PanelControl1, 0)
        Me.Controls.SetChildIndex(Me.PanelControl2, 0)
        Me.Controls.SetChildIndex(Me.SplitContainerControl1, 0)
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.cRadioIconSize.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl2.ResumeLayout(False)
        Me.PanelControl2.PerformLayout()
        CType(Me.cMaxRec.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cRadioListView.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cSearch.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cFolderList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SplitContainerControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cButtonOK As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cButtonCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents PanelControl2 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cSearch As DevExpress.XtraEditors.TextEdit
    Friend WithEvents cRadioIconSize As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents cRadioListView As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cMaxRec As DevExpress.XtraEditors.TextEdit
    Friend WithEvents SplitContainerControl1 As DevExpress.XtraEditors.SplitContainerControl
    Friend WithEvents cFolderList As DevExpress.XtraEditors.ListBoxControl
End Class
End Namespace
