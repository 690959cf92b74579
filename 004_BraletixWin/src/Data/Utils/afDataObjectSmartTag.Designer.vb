Namespace Data.Utils
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class afDataObjectSmartTag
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(afDataObjectSmartTag))
        Me.cCancel = New System.Windows.Forms.Button
        Me.cOk = New System.Windows.Forms.Button
        Me.XtraTabPage1 = New DevExpress.XtraTab.XtraTabPage
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl
        Me.cMasterList = New DevExpress.XtraEditors.ComboBoxEdit
        Me.cChildFieldsRemove = New System.Windows.Forms.LinkLabel
        Me.cSelectedMasterFields = New DevExpress.XtraEditors.ListBoxControl
        Me.cChildFieldsAdd = New System.Windows.Forms.LinkLabel
        Me.cSelectedChildFields = New DevExpress.XtraEditors.ListBoxControl
        Me.cRemoveMasterField = New System.Windows.Forms.LinkLabel
        Me.cAddMasterField = New System.Windows.Forms.LinkLabel
        Me.cChildFields = New DevExpress.XtraEditors.ListBoxControl
        Me.LabelControl12 = New DevExpress.XtraEditors.LabelControl
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl
        Me.cMasterFields = New DevExpress.XtraEditors.ListBoxControl
        Me.XtraTabControl1 = New DevExpress.XtraTab.XtraTabControl
        Me.XtraTabPage2 = New DevExpress.XtraTab.XtraTabPage
        Me.AfRecordSourceControl1 = New Braletix.Win.Controls.afRecordSourceDesigner
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl
        Me.cObjectName = New System.Windows.Forms.TextBox
        Me.XtraTabPage1.SuspendLayout()
        CType(Me.cMasterList.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cSelectedMasterFields, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cSelectedChildFields, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cChildFields, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cMasterFields, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XtraTabControl1.SuspendLayout()
        Me.XtraTabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'cCancel
        '
        Me.cCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cCancel.Location = New System.Drawing.Point(545, 649)
        Me.cCancel.Name = "cCancel"
        Me.cCancel.Size = New System.Drawing.Size(71, 21)
        Me.cCancel.TabIndex = 3
        Me.cCancel.Text = "Cancel"
        Me.cCancel.UseVisualStyleBackColor = True
        '
        'cOk
        '
        Me.cOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cOk.Location = New System.Drawing.Point(457, 649)
        Me.cOk.Name = "cOk"
        Me.cOk.Size = New System.Drawing.Size(72, 21)
        Me.cOk.TabIndex = 2
        Me.cOk.Text = "Ok"
        Me.cOk.UseVisualStyleBackColor = True
        '
        'XtraTabPage1
        '
        Me.XtraTabPage1.Controls.Add(Me.LabelControl3)
        Me.XtraTabPage1.Controls.Add(Me.cMasterList)
        Me.XtraTabPage1.Controls.Add(Me.cChildFieldsRemove)
        Me.XtraTabPage1.Controls.Add(Me.cSelectedMasterFields)
        Me.XtraTabPage1.Controls.Add(Me.cChildFieldsAdd)
        Me.XtraTabPage1.Controls.Add(Me.cSelectedChildFields)
        Me.XtraTabPage1.Controls.Add(Me.cRemoveMasterField)
        Me.XtraTabPage1.Controls.Add(Me.cAddMasterField)
        Me.XtraTabPage1.Controls.Add(Me.cChildFields)
        Me.XtraTabPage1.Controls.Add(Me.LabelControl12)
        Me.XtraTabPage1.Controls.Add(Me.LabelControl5)
        Me.XtraTabPage1.Controls.Add(Me.cMasterFields)
        Me.XtraTabPage1.Name = "XtraTabPage1"
        Me.XtraTabPage1.Size = New System.Drawing.Size(605, 565)
        Me.XtraTabPage1.Text = "Master-Child Link"
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(8, 25)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(99, 13)
        Me.LabelControl3.TabIndex = 19
        Me.LabelControl3.Text = "Master Data Source:"
        '
        'cMasterList
        '
        Me.cMasterList.Location = New System.Drawing.Point(110, 22)
        Me.cMasterList.Name = "cMasterList"
        Me.cMasterList.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cMasterList.Size = New System.Drawing.Size(294, 20)
        Me.cMasterList.TabIndex = 18
        '
        'cChildFieldsRemove
        '
        Me.cChildFieldsRemove.AutoSize = True
        Me.cChildFieldsRemove.Location = New System.Drawing.Point(387, 145)
        Me.cChildFieldsRemove.Name = "cChildFieldsRemove"
        Me.cChildFieldsRemove.Size = New System.Drawing.Size(47, 13)
        Me.cChildFieldsRemove.TabIndex = 29
        Me.cChildFieldsRemove.TabStop = True
        Me.cChildFieldsRemove.Text = "Remove"
        '
        'cSelectedMasterFields
        '
        Me.cSelectedMasterFields.Location = New System.Drawing.Point(170, 79)
        Me.cSelectedMasterFields.Name = "cSelectedMasterFields"
        Me.cSelectedMasterFields.Size = New System.Drawing.Size(129, 60)
        Me.cSelectedMasterFields.TabIndex = 20
        '
        'cChildFieldsAdd
        '
        Me.cChildFieldsAdd.AutoSize = True
        Me.cChildFieldsAdd.Location = New System.Drawing.Point(355, 145)
        Me.cChildFieldsAdd.Name = "cChildFieldsAdd"
        Me.cChildFieldsAdd.Size = New System.Drawing.Size(26, 13)
        Me.cChildFieldsAdd.TabIndex = 28
        Me.cChildFieldsAdd.TabStop = True
        Me.cChildFieldsAdd.Text = "Add"
        '
        'cSelectedChildFields
        '
        Me.cSelectedChildFields.Location = New System.Drawing.Point(305, 79)
        Me.cSelectedChildFields.Name = "cSelectedChildFields"
        Me.cSelectedChildFields.Size = New System.Drawing.Size(129, 60)
        Me.cSelectedChildFields.TabIndex = 25
        '
        'cRemoveMasterField
        '
        Me.cRemoveMasterField.AutoSize = True
        Me.cRemoveMasterField.Location = New System.Drawing.Point(204, 145)
        Me.cRemoveMasterField.Name = "cRemoveMasterField"
        Me.cRemoveMasterField.Size = New System.Drawing.Size(47, 13)
        Me.cRemoveMasterField.TabIndex = 27
        Me.cRemoveMasterField.TabStop = True
        Me.cRemoveMasterField.Text = "Remove"
        '
        'cAddMasterField
        '
        Me.cAddMasterField.AutoSize = True
        Me.cAddMasterField.Location = New System.Drawing.Point(172, 145)
        Me.cAddMasterField.Name = "cAddMasterField"
        Me.cAddMasterField.Size = New System.Drawing.Size(26, 13)
        Me.cAddMasterField.TabIndex = 26
        Me.cAddMasterField.TabStop = True
        Me.cAddMasterField.Text = "Add"
        '
        'cChildFields
        '
        Me.cChildFields.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cChildFields.Location = New System.Drawing.Point(440, 79)
        Me.cChildFields.Name = "cChildFields"
        Me.cChildFields.Size = New System.Drawing.Size(160, 483)
        Me.cChildFields.TabIndex = 24
        '
        'LabelControl12
        '
        Me.LabelControl12.Location = New System.Drawing.Point(305, 60)
        Me.LabelControl12.Name = "LabelControl12"
        Me.LabelControl12.Size = New System.Drawing.Size(86, 13)
        Me.LabelControl12.TabIndex = 23
        Me.LabelControl12.Text = "Child Link Field(s):"
        '
        'LabelControl5
        '
        Me.LabelControl5.Location = New System.Drawing.Point(170, 60)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(96, 13)
        Me.LabelControl5.TabIndex = 22
        Me.LabelControl5.Text = "Master Link Field(s):"
        '
        'cMasterFields
        '
        Me.cMasterFields.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cMasterFields.Location = New System.Drawing.Point(5, 79)
        Me.cMasterFields.Name = "cMasterFields"
        Me.cMasterFields.Size = New System.Drawing.Size(159, 483)
        Me.cMasterFields.TabIndex = 21
        '
        'XtraTabControl1
        '
        Me.XtraTabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.XtraTabControl1.Location = New System.Drawing.Point(4, 47)
        Me.XtraTabControl1.Name = "XtraTabControl1"
        Me.XtraTabControl1.SelectedTabPage = Me.XtraTabPage2
        Me.XtraTabControl1.Size = New System.Drawing.Size(614, 596)
        Me.XtraTabControl1.TabIndex = 1
        Me.XtraTabControl1.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.XtraTabPage2, Me.XtraTabPage1})
        '
        'XtraTabPage2
        '
        Me.XtraTabPage2.Controls.Add(Me.AfRecordSourceControl1)
        Me.XtraTabPage2.Name = "XtraTabPage2"
        Me.XtraTabPage2.Size = New System.Drawing.Size(605, 565)
        Me.XtraTabPage2.Text = "Record Source"
        '
        'AfRecordSourceControl1
        '
        Me.AfRecordSourceControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AfRecordSourceControl1.Location = New System.Drawing.Point(0, 0)
        Me.AfRecordSourceControl1.Name = "AfRecordSourceControl1"
        Me.AfRecordSourceControl1.RecordSource = CType(resources.GetObject("AfRecordSourceControl1.RecordSource"), Braletix.Common.Data.afRecordSource)
        Me.AfRecordSourceControl1.Size = New System.Drawing.Size(605, 565)
        Me.AfRecordSourceControl1.TabIndex = 0
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.Options.UseTextOptions = True
        Me.LabelControl1.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl1.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.LabelControl1.Location = New System.Drawing.Point(-6, 15)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(71, 13)
        Me.LabelControl1.TabIndex = 28
        Me.LabelControl1.Text = "Name:"
        '
        'cObjectName
        '
        Me.cObjectName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cObjectName.Location = New System.Drawing.Point(71, 12)
        Me.cObjectName.Name = "cObjectName"
        Me.cObjectName.Size = New System.Drawing.Size(522, 20)
        Me.cObjectName.TabIndex = 0
        '
        'afDataObjectSmartTag
        '
        Me.AcceptButton = Me.cOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cCancel
        Me.ClientSize = New System.Drawing.Size(619, 678)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.cObjectName)
        Me.Controls.Add(Me.XtraTabControl1)
        Me.Controls.Add(Me.cOk)
        Me.Controls.Add(Me.cCancel)
        Me.MinimumSize = New System.Drawing.Size(565, 507)
        Me.Name = "afDataObjectSmartTag"
        Me.Text = "Data Object Designer"
        Me.XtraTabPage1.ResumeLayout(False)
        Me.XtraTabPage1.PerformLayout()
        CType(Me.cMasterList.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cSelectedMasterFields, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cSelectedChildFields, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cChildFields, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cMasterFields, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XtraTabControl1.ResumeLayout(False)
        Me.XtraTabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cCancel As System.Windows.Forms.Button
    Friend WithEvents cOk As System.Windows.Forms.Button
    Friend WithEvents XtraTabPage1 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabControl1 As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents cChildFieldsRemove As System.Windows.Forms.LinkLabel
    Friend WithEvents cChildFieldsAdd As System.Windows.Forms.LinkLabel
    Friend WithEvents cRemoveMasterField As System.Windows.Forms.LinkLabel
    Friend WithEvents cAddMasterField As System.Windows.Forms.LinkLabel
    Friend WithEvents cSelectedChildFields As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents cChildFields As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents LabelControl12 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cMasterFields As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents cSelectedMasterFields As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cMasterList As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents XtraTabPage2 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents AfRecordSourceControl1 As Braletix.Win.Controls.afRecordSourceDesigner
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cObjectName As System.Windows.Forms.TextBox
    Protected Friend WithEvents Icons As System.Windows.Forms.ImageList
End Class
End Namespace
