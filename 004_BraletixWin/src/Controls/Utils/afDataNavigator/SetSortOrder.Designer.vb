Namespace Controls.Utils.afDataNavigator
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetSortOrder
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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SetSortOrder))
        Me.Cancel_Button = New DevExpress.XtraEditors.SimpleButton
        Me.OK_Button = New DevExpress.XtraEditors.SimpleButton
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl
        Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl
        Me.cSortBy3 = New DevExpress.XtraEditors.LookUpEdit
        Me.sviw_Database_MY_FieldsWithAlias = New Braletix.Win.Data.afDataObject(Me.components)
        Me.cSortBy2 = New DevExpress.XtraEditors.LookUpEdit
        Me.cSortBy1 = New DevExpress.XtraEditors.LookUpEdit
        Me.cLblThenBy2 = New DevExpress.XtraEditors.LabelControl
        Me.cSortBy3AscDesc = New DevExpress.XtraEditors.RadioGroup
        Me.cSortBy2AscDesc = New DevExpress.XtraEditors.RadioGroup
        Me.cLblThenBy = New DevExpress.XtraEditors.LabelControl
        Me.cSortBy1AscDesc = New DevExpress.XtraEditors.RadioGroup
        Me.cLblSortBy = New DevExpress.XtraEditors.LabelControl
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl2.SuspendLayout()
        CType(Me.cSortBy3.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sviw_Database_MY_FieldsWithAlias, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cSortBy2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cSortBy1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cSortBy3AscDesc.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cSortBy2AscDesc.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cSortBy1AscDesc.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(202, 5)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 8
        Me.Cancel_Button.Text = "Cancel"
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OK_Button.Location = New System.Drawing.Point(119, 5)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 7
        Me.OK_Button.Text = "OK"
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.OK_Button)
        Me.PanelControl1.Controls.Add(Me.Cancel_Button)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelControl1.Location = New System.Drawing.Point(0, 206)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(295, 36)
        Me.PanelControl1.TabIndex = 4
        '
        'PanelControl2
        '
        Me.PanelControl2.Controls.Add(Me.cSortBy3)
        Me.PanelControl2.Controls.Add(Me.cSortBy2)
        Me.PanelControl2.Controls.Add(Me.cSortBy1)
        Me.PanelControl2.Controls.Add(Me.cLblThenBy2)
        Me.PanelControl2.Controls.Add(Me.cSortBy3AscDesc)
        Me.PanelControl2.Controls.Add(Me.cSortBy2AscDesc)
        Me.PanelControl2.Controls.Add(Me.cLblThenBy)
        Me.PanelControl2.Controls.Add(Me.cSortBy1AscDesc)
        Me.PanelControl2.Controls.Add(Me.cLblSortBy)
        Me.PanelControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl2.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl2.Name = "PanelControl2"
        Me.PanelControl2.Size = New System.Drawing.Size(295, 206)
        Me.PanelControl2.TabIndex = 5
        '
        'cSortBy3
        '
        Me.cSortBy3.Location = New System.Drawing.Point(6, 143)
        Me.cSortBy3.Name = "cSortBy3"
        Me.cSortBy3.Properties.AllowNullInput = DevExpress.Utils.DefaultBoolean.[True]
        Me.cSortBy3.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cSortBy3.Properties.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo("FieldAlias", "FieldAlias", 160, DevExpress.Utils.FormatType.None, "", True, DevExpress.Utils.HorzAlignment.Near, DevExpress.Data.ColumnSortOrder.Ascending)})
        Me.cSortBy3.Properties.DataSource = Me.sviw_Database_MY_FieldsWithAlias
        Me.cSortBy3.Properties.DisplayMember = "FieldAlias"
        Me.cSortBy3.Properties.DropDownRows = 10
        Me.cSortBy3.Properties.NullText = ""
        Me.cSortBy3.Properties.ShowHeader = False
        Me.cSortBy3.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard
        Me.cSortBy3.Properties.ValueMember = "FieldAlias"
        Me.cSortBy3.Size = New System.Drawing.Size(160, 20)
        Me.cSortBy3.TabIndex = 5
        '
        'sviw_Database_MY_FieldsWithAlias
        '
        Me.sviw_Database_MY_FieldsWithAlias.DisableAutoLoad = True
        Me.sviw_Database_MY_FieldsWithAlias.DomainChanged = False
        Me.sviw_Database_MY_FieldsWithAlias.FilterCriteria = Nothing
        Me.sviw_Database_MY_FieldsWithAlias.IgnoreIListServerRequests = False
        Me.sviw_Database_MY_FieldsWithAlias.IsDataNavigatorFilter = False
        Me.sviw_Database_MY_FieldsWithAlias.IsGridFilter = False
        Me.sviw_Database_MY_FieldsWithAlias.LinkFields = New Braletix.Win.Data.Utils.MasterChild(-1) {}
        Me.sviw_Database_MY_FieldsWithAlias.MasterDataSource = Nothing
        Me.sviw_Database_MY_FieldsWithAlias.Parent = Me
        Me.sviw_Database_MY_FieldsWithAlias.Position = 0
        Me.sviw_Database_MY_FieldsWithAlias.RecordSource.DisableAutoLoad = True
        Me.sviw_Database_MY_FieldsWithAlias.RecordSource.DistinctRows = False
        Me.sviw_Database_MY_FieldsWithAlias.RecordSource.FilterString = ""
        Me.sviw_Database_MY_FieldsWithAlias.RecordSource.IgnoreDesignTimeMaxRecords = False
        Me.sviw_Database_MY_FieldsWithAlias.RecordSource.InitMode = False
        Me.sviw_Database_MY_FieldsWithAlias.RecordSource.MasterChildCriteria = CType(resources.GetObject("resource.MasterChildCriteria"), System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, Object)))
        Me.sviw_Database_MY_FieldsWithAlias.RecordSource.MaxRecords = 0
        Me.sviw_Database_MY_FieldsWithAlias.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Database_MY_FieldsWithAlias.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns1"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Database_MY_FieldsWithAlias.RecordSource.UniqueTable = "sviw_Database_MY_FieldsWithAlias"
        Me.sviw_Database_MY_FieldsWithAlias.RecordSource.ViewName = "sviw_Database_MY_FieldsWithAlias"
        Me.sviw_Database_MY_FieldsWithAlias.RecordSource.WhereClause = ""
        Me.sviw_Database_MY_FieldsWithAlias.RecordSourceXML = resources.GetString("sviw_Database_MY_FieldsWithAlias.RecordSourceXML")
        Me.sviw_Database_MY_FieldsWithAlias.TabPage = Nothing
        '
        'cSortBy2
        '
        Me.cSortBy2.Location = New System.Drawing.Point(6, 87)
        Me.cSortBy2.Name = "cSortBy2"
        Me.cSortBy2.Properties.AllowNullInput = DevExpress.Utils.DefaultBoolean.[True]
        Me.cSortBy2.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cSortBy2.Properties.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo("FieldAlias", "FieldAlias", 160, DevExpress.Utils.FormatType.None, "", True, DevExpress.Utils.HorzAlignment.Near, DevExpress.Data.ColumnSortOrder.Ascending)})
        Me.cSortBy2.Properties.DataSource = Me.sviw_Database_MY_FieldsWithAlias
        Me.cSortBy2.Properties.DisplayMember = "FieldAlias"
        Me.cSortBy2.Properties.DropDownRows = 10
        Me.cSortBy2.Properties.NullText = ""
        Me.cSortBy2.Properties.ShowHeader = False
        Me.cSortBy2.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard
        Me.cSortBy2.Properties.ValueMember = "FieldAlias"
        Me.cSortBy2.Size = New System.Drawing.Size(160, 20)
        Me.cSortBy2.TabIndex = 3
        '
        'cSortBy1
        '
        Me.cSortBy1.Location = New System.Drawing.Point(6, 33)
        Me.cSortBy1.Name = "cSortBy1"
        Me.cSortBy1.Properties.AllowNullInput = DevExpress.Utils.DefaultBoolean.[True]
        Me.cSortBy1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cSortBy1.Properties.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo("FieldAlias", "FieldAlias", 160, DevExpress.Utils.FormatType.None, "", True, DevExpress.Utils.HorzAlignment.Near, DevExpress.Data.ColumnSortOrder.Ascending)})
        Me.cSortBy1.Properties.DataSource = Me.sviw_Database_MY_FieldsWithAlias
        Me.cSortBy1.Properties.DisplayMember = "FieldAlias"
        Me.cSortBy1.Properties.DropDownRows = 10
        Me.cSortBy1.Properties.NullText = ""
        Me.cSortBy1.Properties.ShowHeader = False
        Me.cSortBy1.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard
        Me.cSortBy1.Properties.ValueMember = "FieldAlias"
        Me.cSortBy1.Size = New System.Drawing.Size(160, 20)
        Me.cSortBy1.TabIndex = 1
        '
        'cLblThenBy2
        '
        Me.cLblThenBy2.Location = New System.Drawing.Point(6, 124)
        Me.cLblThenBy2.Name = "cLblThenBy2"
        Me.cLblThenBy2.Size = New System.Drawing.Size(39, 13)
        Me.cLblThenBy2.TabIndex = 8
        Me.cLblThenBy2.Text = "Then by"
        '
        'cSortBy3AscDesc
        '
        Me.cSortBy3AscDesc.Location = New System.Drawing.Point(182, 134)
        Me.cSortBy3AscDesc.Name = "cSortBy3AscDesc"
        Me.cSortBy3AscDesc.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.cSortBy3AscDesc.Properties.Appearance.Options.UseBackColor = True
        Me.cSortBy3AscDesc.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.[Default]
        Me.cSortBy3AscDesc.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem("Asc", "Ascending"), New DevExpress.XtraEditors.Controls.RadioGroupItem("Desc", "Descending")})
        Me.cSortBy3AscDesc.Size = New System.Drawing.Size(110, 48)
        Me.cSortBy3AscDesc.TabIndex = 6
        '
        'cSortBy2AscDesc
        '
        Me.cSortBy2AscDesc.Location = New System.Drawing.Point(182, 80)
        Me.cSortBy2AscDesc.Name = "cSortBy2AscDesc"
        Me.cSortBy2AscDesc.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.cSortBy2AscDesc.Properties.Appearance.Options.UseBackColor = True
        Me.cSortBy2AscDesc.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.[Default]
        Me.cSortBy2AscDesc.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem("Asc", "Ascending"), New DevExpress.XtraEditors.Controls.RadioGroupItem("Desc", "Descending")})
        Me.cSortBy2AscDesc.Size = New System.Drawing.Size(110, 48)
        Me.cSortBy2AscDesc.TabIndex = 4
        '
        'cLblThenBy
        '
        Me.cLblThenBy.Location = New System.Drawing.Point(6, 68)
        Me.cLblThenBy.Name = "cLblThenBy"
        Me.cLblThenBy.Size = New System.Drawing.Size(39, 13)
        Me.cLblThenBy.TabIndex = 3
        Me.cLblThenBy.Text = "Then by"
        '
        'cSortBy1AscDesc
        '
        Me.cSortBy1AscDesc.Location = New System.Drawing.Point(182, 26)
        Me.cSortBy1AscDesc.Name = "cSortBy1AscDesc"
        Me.cSortBy1AscDesc.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.cSortBy1AscDesc.Properties.Appearance.Options.UseBackColor = True
        Me.cSortBy1AscDesc.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.[Default]
        Me.cSortBy1AscDesc.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem("Asc", "Ascending"), New DevExpress.XtraEditors.Controls.RadioGroupItem("Desc", "Descending")})
        Me.cSortBy1AscDesc.Size = New System.Drawing.Size(110, 48)
        Me.cSortBy1AscDesc.TabIndex = 2
        '
        'cLblSortBy
        '
        Me.cLblSortBy.Location = New System.Drawing.Point(6, 13)
        Me.cLblSortBy.Name = "cLblSortBy"
        Me.cLblSortBy.Size = New System.Drawing.Size(35, 13)
        Me.cLblSortBy.TabIndex = 0
        Me.cLblSortBy.Text = "Sort by"
        '
        'SetSortOrder
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(295, 242)
        Me.Controls.Add(Me.PanelControl2)
        Me.Controls.Add(Me.PanelControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "SetSortOrder"
        Me.Text = "Sorting"
        Me.Controls.SetChildIndex(Me.PanelControl1, 0)
        Me.Controls.SetChildIndex(Me.PanelControl2, 0)
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl2.ResumeLayout(False)
        Me.PanelControl2.PerformLayout()
        CType(Me.cSortBy3.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sviw_Database_MY_FieldsWithAlias, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cSortBy2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cSortBy1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cSortBy3AscDesc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cSortBy2AscDesc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cSortBy1AscDesc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Cancel_Button As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents OK_Button As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents PanelControl2 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cSortBy1AscDesc As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents cLblSortBy As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cLblThenBy2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cSortBy3AscDesc As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents cSortBy2AscDesc As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents cLblThenBy As DevExpress.XtraEditors.LabelControl
    Friend WithEvents sviw_Database_MY_FieldsWithAlias As Braletix.Win.Data.afDataObject
    Friend WithEvents cSortBy1 As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents cSortBy3 As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents cSortBy2 As DevExpress.XtraEditors.LookUpEdit
End Class
End Namespace
