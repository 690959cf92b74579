Namespace Controls
Partial Class afRecordSourceDesigner
    Inherits DevExpress.XtraEditors.XtraUserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(afRecordSourceDesigner))
        Me.RepositoryItemCheckEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl
        Me.cFieldsGrid = New DevExpress.XtraGrid.GridControl
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.colName = New DevExpress.XtraGrid.Columns.GridColumn
        Me.colSelect = New DevExpress.XtraGrid.Columns.GridColumn
        Me.RepositoryItemCheckEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
        Me.colSortType = New DevExpress.XtraGrid.Columns.GridColumn
        Me.cFieldsGridColSortType = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
        Me.colSortOrder = New DevExpress.XtraGrid.Columns.GridColumn
        Me.cFieldsGridColSortOrder = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
        Me.colAlias = New DevExpress.XtraGrid.Columns.GridColumn
        Me.coTypeName = New DevExpress.XtraGrid.Columns.GridColumn
        Me.colAggregates = New DevExpress.XtraGrid.Columns.GridColumn
        Me.RepositoryItemAggreagates = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
        Me.colGroupBy = New DevExpress.XtraGrid.Columns.GridColumn
        Me.RepositoryItemCheckEdit3 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
        Me.XtraTabControl1 = New DevExpress.XtraTab.XtraTabControl
        Me.XtraTabPage1 = New DevExpress.XtraTab.XtraTabPage
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl
        Me.cWhereClause = New System.Windows.Forms.TextBox
        Me.FilterControl1 = New DevExpress.XtraEditors.FilterControl
        Me.XtraTabPage2 = New DevExpress.XtraTab.XtraTabPage
        Me.LabelControl8 = New DevExpress.XtraEditors.LabelControl
        Me.cFilterString = New System.Windows.Forms.TextBox
        Me.FilterControl2 = New DevExpress.XtraEditors.FilterControl
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.LabelControl7 = New DevExpress.XtraEditors.LabelControl
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.FilterControl3 = New DevExpress.XtraEditors.FilterControl
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl
        Me.ListBoxControl3 = New DevExpress.XtraEditors.ListBoxControl
        Me.ListBoxControl4 = New DevExpress.XtraEditors.ListBoxControl
        Me.LabelControl9 = New DevExpress.XtraEditors.LabelControl
        Me.ComboBoxEdit1 = New DevExpress.XtraEditors.ComboBoxEdit
        Me.Button5 = New System.Windows.Forms.Button
        Me.Button6 = New System.Windows.Forms.Button
        Me.LabelControl10 = New DevExpress.XtraEditors.LabelControl
        Me.ListBoxControl5 = New DevExpress.XtraEditors.ListBoxControl
        Me.ListBoxControl6 = New DevExpress.XtraEditors.ListBoxControl
        Me.LabelControl11 = New DevExpress.XtraEditors.LabelControl
        Me.ComboBoxEdit2 = New DevExpress.XtraEditors.ComboBoxEdit
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl
        Me.cMaxRecords = New System.Windows.Forms.TextBox
        Me.cDistinctRows = New DevExpress.XtraEditors.CheckEdit
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl
        Me.cSelectViewLookUp = New afGridLookup
        Me.LabelControl12 = New DevExpress.XtraEditors.LabelControl
        Me.cUniqueTableName2 = New DevExpress.XtraEditors.ComboBox
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cFieldsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cFieldsGridColSortType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cFieldsGridColSortOrder, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemAggreagates, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XtraTabControl1.SuspendLayout()
        Me.XtraTabPage1.SuspendLayout()
        Me.XtraTabPage2.SuspendLayout()
        CType(Me.ListBoxControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ListBoxControl4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBoxEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ListBoxControl5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ListBoxControl6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboBoxEdit2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cDistinctRows.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cSelectViewLookUp.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cUniqueTableName2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RepositoryItemCheckEdit1
        '
        Me.RepositoryItemCheckEdit1.AutoHeight = False
        Me.RepositoryItemCheckEdit1.Name = "RepositoryItemCheckEdit1"
        Me.RepositoryItemCheckEdit1.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Unchecked
        Me.RepositoryItemCheckEdit1.ValueGrayed = "False"
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.Options.UseTextOptions = True
        Me.LabelControl1.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl1.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.LabelControl1.Location = New System.Drawing.Point(36, 15)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(66, 13)
        Me.LabelControl1.TabIndex = 1
        Me.LabelControl1.Text = "ViewName :"
        '
        'cFieldsGrid
        '
        Me.cFieldsGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cFieldsGrid.Location = New System.Drawing.Point(14, 104)
        Me.cFieldsGrid.MainView = Me.GridView1
        Me.cFieldsGrid.Name = "cFieldsGrid"
        Me.cFieldsGrid.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemCheckEdit1, Me.RepositoryItemCheckEdit2, Me.cFieldsGridColSortType, Me.cFieldsGridColSortOrder, Me.RepositoryItemCheckEdit3, Me.RepositoryItemAggreagates})
        Me.cFieldsGrid.Size = New System.Drawing.Size(583, 250)
        Me.cFieldsGrid.TabIndex = 6
        Me.cFieldsGrid.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colName, Me.colSelect, Me.colSortType, Me.colSortOrder, Me.colAlias, Me.coTypeName, Me.colAggregates, Me.colGroupBy})
        Me.GridView1.CustomizationFormBounds = New System.Drawing.Rectangle(690, 454, 208, 191)
        Me.GridView1.DetailHeight = 50
        Me.GridView1.GridControl = Me.cFieldsGrid
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsCustomization.AllowColumnMoving = False
        Me.GridView1.OptionsCustomization.AllowFilter = False
        Me.GridView1.OptionsCustomization.AllowGroup = False
        Me.GridView1.OptionsCustomization.AllowQuickHideColumns = False
        Me.GridView1.OptionsCustomization.AllowSort = False
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'colName
        '
        Me.colName.Caption = "Field Name"
        Me.colName.FieldName = "name"
        Me.colName.Name = "colName"
        Me.colName.OptionsColumn.AllowEdit = False
        Me.colName.Visible = True
        Me.colName.VisibleIndex = 0
        Me.colName.Width = 91
        '
        'colSelect
        '
        Me.colSelect.Caption = "Select"
        Me.colSelect.ColumnEdit = Me.RepositoryItemCheckEdit2
        Me.colSelect.FieldName = "Select"
        Me.colSelect.Name = "colSelect"
        Me.colSelect.Visible = True
        Me.colSelect.VisibleIndex = 3
        Me.colSelect.Width = 48
        '
        'RepositoryItemCheckEdit2
        '
        Me.RepositoryItemCheckEdit2.AutoHeight = False
        Me.RepositoryItemCheckEdit2.Name = "RepositoryItemCheckEdit2"
        Me.RepositoryItemCheckEdit2.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Unchecked
        '
        'colSortType
        '
        Me.colSortType.Caption = "Sort Type"
        Me.colSortType.ColumnEdit = Me.cFieldsGridColSortType
        Me.colSortType.FieldName = "SortType"
        Me.colSortType.Name = "colSortType"
        Me.colSortType.Visible = True
        Me.colSortType.VisibleIndex = 4
        Me.colSortType.Width = 57
        '
        'cFieldsGridColSortType
        '
        Me.cFieldsGridColSortType.AutoHeight = False
        Me.cFieldsGridColSortType.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cFieldsGridColSortType.Items.AddRange(New Object() {"", "Asc", "Desc"})
        Me.cFieldsGridColSortType.Name = "cFieldsGridColSortType"
        Me.cFieldsGridColSortType.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        '
        'colSortOrder
        '
        Me.colSortOrder.Caption = "Sort Order"
        Me.colSortOrder.ColumnEdit = Me.cFieldsGridColSortOrder
        Me.colSortOrder.FieldName = "SortOrder"
        Me.colSortOrder.Name = "colSortOrder"
        Me.colSortOrder.Visible = True
        Me.colSortOrder.VisibleIndex = 5
        Me.colSortOrder.Width = 61
        '
        'cFieldsGridColSortOrder
        '
        Me.cFieldsGridColSortOrder.AutoHeight = False
        Me.cFieldsGridColSortOrder.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cFieldsGridColSortOrder.Name = "cFieldsGridColSortOrder"
        Me.cFieldsGridColSortOrder.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        Me.cFieldsGridColSortOrder.ValidateOnEnterKey = True
        '
        'colAlias
        '
        Me.colAlias.Caption = "Alias"
        Me.colAlias.FieldName = "Alias"
        Me.colAlias.Name = "colAlias"
        Me.colAlias.Visible = True
        Me.colAlias.VisibleIndex = 1
        Me.colAlias.Width = 49
        '
        'coTypeName
        '
        Me.coTypeName.Caption = "DataType"
        Me.coTypeName.FieldName = "TypeName"
        Me.coTypeName.Name = "coTypeName"
        Me.coTypeName.OptionsColumn.AllowEdit = False
        Me.coTypeName.Visible = True
        Me.coTypeName.VisibleIndex = 2
        Me.coTypeName.Width = 63
        '
        'colAggregates
        '
        Me.colAggregates.Caption = "Aggregates"
        Me.colAggregates.ColumnEdit = Me.RepositoryItemAggreagates
        Me.colAggregates.FieldName = "Aggregates"
        Me.colAggregates.Name = "colAggregates"
        Me.colAggregates.Visible = True
        Me.colAggregates.VisibleIndex = 6
        Me.colAggregates.Width = 76
        '
        'RepositoryItemAggreagates
        '
        Me.RepositoryItemAggreagates.AutoHeight = False
        Me.RepositoryItemAggreagates.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemAggreagates.Items.AddRange(New Object() {"None", "MAX", "MIN", "SUM", "AVG", "COUNT"})
        Me.RepositoryItemAggreagates.Name = "RepositoryItemAggreagates"
        Me.RepositoryItemAggreagates.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        '
        'colGroupBy
        '
        Me.colGroupBy.Caption = "Group By"
        Me.colGroupBy.ColumnEdit = Me.cFieldsGridColSortOrder
        Me.colGroupBy.FieldName = "GroupBy"
        Me.colGroupBy.Name = "colGroupBy"
        Me.colGroupBy.Visible = True
        Me.colGroupBy.VisibleIndex = 7
        '
        'RepositoryItemCheckEdit3
        '
        Me.RepositoryItemCheckEdit3.AutoHeight = False
        Me.RepositoryItemCheckEdit3.Name = "RepositoryItemCheckEdit3"
        Me.RepositoryItemCheckEdit3.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Unchecked
        '
        'XtraTabControl1
        '
        Me.XtraTabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.XtraTabControl1.Location = New System.Drawing.Point(14, 360)
        Me.XtraTabControl1.Name = "XtraTabControl1"
        Me.XtraTabControl1.SelectedTabPage = Me.XtraTabPage1
        Me.XtraTabControl1.Size = New System.Drawing.Size(583, 157)
        Me.XtraTabControl1.TabIndex = 4
        Me.XtraTabControl1.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.XtraTabPage1, Me.XtraTabPage2})
        '
        'XtraTabPage1
        '
        Me.XtraTabPage1.Controls.Add(Me.LabelControl4)
        Me.XtraTabPage1.Controls.Add(Me.cWhereClause)
        Me.XtraTabPage1.Controls.Add(Me.FilterControl1)
        Me.XtraTabPage1.Name = "XtraTabPage1"
        Me.XtraTabPage1.Size = New System.Drawing.Size(576, 128)
        Me.XtraTabPage1.Text = "WHERE Clause"
        '
        'LabelControl4
        '
        Me.LabelControl4.Appearance.Options.UseTextOptions = True
        Me.LabelControl4.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl4.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.LabelControl4.Location = New System.Drawing.Point(4, 7)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(77, 13)
        Me.LabelControl4.TabIndex = 19
        Me.LabelControl4.Text = "Where Clause:"
        '
        'cWhereClause
        '
        Me.cWhereClause.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cWhereClause.Location = New System.Drawing.Point(87, 4)
        Me.cWhereClause.Name = "cWhereClause"
        Me.cWhereClause.Size = New System.Drawing.Size(484, 21)
        Me.cWhereClause.TabIndex = 1
        '
        'FilterControl1
        '
        Me.FilterControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilterControl1.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.FilterControl1.Location = New System.Drawing.Point(4, 33)
        Me.FilterControl1.Name = "FilterControl1"
        Me.FilterControl1.Size = New System.Drawing.Size(567, 90)
        Me.FilterControl1.TabIndex = 2
        Me.FilterControl1.Text = "FilterControl1"
        '
        'XtraTabPage2
        '
        Me.XtraTabPage2.Controls.Add(Me.LabelControl8)
        Me.XtraTabPage2.Controls.Add(Me.cFilterString)
        Me.XtraTabPage2.Controls.Add(Me.FilterControl2)
        Me.XtraTabPage2.Name = "XtraTabPage2"
        Me.XtraTabPage2.Size = New System.Drawing.Size(576, 128)
        Me.XtraTabPage2.Text = "Initial Filter (.FilterString)"
        '
        'LabelControl8
        '
        Me.LabelControl8.Appearance.Options.UseTextOptions = True
        Me.LabelControl8.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl8.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.LabelControl8.Location = New System.Drawing.Point(4, 7)
        Me.LabelControl8.Name = "LabelControl8"
        Me.LabelControl8.Size = New System.Drawing.Size(77, 13)
        Me.LabelControl8.TabIndex = 22
        Me.LabelControl8.Text = "Initial Filter:"
        '
        'cFilterString
        '
        Me.cFilterString.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cFilterString.Location = New System.Drawing.Point(87, 4)
        Me.cFilterString.Name = "cFilterString"
        Me.cFilterString.Size = New System.Drawing.Size(367, 21)
        Me.cFilterString.TabIndex = 24
        '
        'FilterControl2
        '
        Me.FilterControl2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilterControl2.Location = New System.Drawing.Point(4, 33)
        Me.FilterControl2.Name = "FilterControl2"
        Me.FilterControl2.Size = New System.Drawing.Size(450, 90)
        Me.FilterControl2.TabIndex = 23
        Me.FilterControl2.Text = "FilterControl2"
        '
        'LabelControl2
        '
        Me.LabelControl2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelControl2.Appearance.Options.UseTextOptions = True
        Me.LabelControl2.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl2.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.LabelControl2.Location = New System.Drawing.Point(40, 28)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(77, 13)
        Me.LabelControl2.TabIndex = 19
        Me.LabelControl2.Text = "Where Clause :"
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.Location = New System.Drawing.Point(123, 25)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(863, 20)
        Me.TextBox1.TabIndex = 21
        '
        'LabelControl7
        '
        Me.LabelControl7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelControl7.Appearance.Options.UseTextOptions = True
        Me.LabelControl7.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl7.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.LabelControl7.Location = New System.Drawing.Point(40, 28)
        Me.LabelControl7.Name = "LabelControl7"
        Me.LabelControl7.Size = New System.Drawing.Size(77, 13)
        Me.LabelControl7.TabIndex = 19
        Me.LabelControl7.Text = "Where Clause :"
        '
        'TextBox2
        '
        Me.TextBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox2.Location = New System.Drawing.Point(123, 25)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(863, 20)
        Me.TextBox2.TabIndex = 21
        '
        'FilterControl3
        '
        Me.FilterControl3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FilterControl3.Location = New System.Drawing.Point(17, 61)
        Me.FilterControl3.Name = "FilterControl3"
        Me.FilterControl3.Size = New System.Drawing.Size(969, 175)
        Me.FilterControl3.TabIndex = 20
        Me.FilterControl3.Text = "FilterControl1"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(312, 110)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(71, 23)
        Me.Button3.TabIndex = 8
        Me.Button3.Text = "Button3"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(312, 73)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(71, 23)
        Me.Button4.TabIndex = 7
        Me.Button4.Text = "Button4"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'LabelControl6
        '
        Me.LabelControl6.Location = New System.Drawing.Point(22, 77)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(59, 13)
        Me.LabelControl6.TabIndex = 6
        Me.LabelControl6.Text = "MasterField:"
        '
        'ListBoxControl3
        '
        Me.ListBoxControl3.Location = New System.Drawing.Point(149, 73)
        Me.ListBoxControl3.Name = "ListBoxControl3"
        Me.ListBoxControl3.Size = New System.Drawing.Size(157, 60)
        Me.ListBoxControl3.TabIndex = 5
        '
        'ListBoxControl4
        '
        Me.ListBoxControl4.Location = New System.Drawing.Point(389, 73)
        Me.ListBoxControl4.Name = "ListBoxControl4"
        Me.ListBoxControl4.Size = New System.Drawing.Size(167, 60)
        Me.ListBoxControl4.TabIndex = 4
        '
        'LabelControl9
        '
        Me.LabelControl9.Location = New System.Drawing.Point(22, 33)
        Me.LabelControl9.Name = "LabelControl9"
        Me.LabelControl9.Size = New System.Drawing.Size(104, 13)
        Me.LabelControl9.TabIndex = 3
        Me.LabelControl9.Text = "MasterRecordSource:"
        '
        'ComboBoxEdit1
        '
        Me.ComboBoxEdit1.Location = New System.Drawing.Point(149, 30)
        Me.ComboBoxEdit1.Name = "ComboBoxEdit1"
        Me.ComboBoxEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEdit1.Size = New System.Drawing.Size(407, 20)
        Me.ComboBoxEdit1.TabIndex = 0
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(312, 110)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(71, 23)
        Me.Button5.TabIndex = 8
        Me.Button5.Text = "Button5"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(312, 73)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(71, 23)
        Me.Button6.TabIndex = 7
        Me.Button6.Text = "Button6"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'LabelControl10
        '
        Me.LabelControl10.Location = New System.Drawing.Point(22, 77)
        Me.LabelControl10.Name = "LabelControl10"
        Me.LabelControl10.Size = New System.Drawing.Size(59, 13)
        Me.LabelControl10.TabIndex = 6
        Me.LabelControl10.Text = "MasterField:"
        '
        'ListBoxControl5
        '
        Me.ListBoxControl5.Location = New System.Drawing.Point(149, 73)
        Me.ListBoxControl5.Name = "ListBoxControl5"
        Me.ListBoxControl5.Size = New System.Drawing.Size(157, 60)
        Me.ListBoxControl5.TabIndex = 5
        '
        'ListBoxControl6
        '
        Me.ListBoxControl6.Location = New System.Drawing.Point(389, 73)
        Me.ListBoxControl6.Name = "ListBoxControl6"
        Me.ListBoxControl6.Size = New System.Drawing.Size(167, 60)
        Me.ListBoxControl6.TabIndex = 4
        '
        'LabelControl11
        '
        Me.LabelControl11.Location = New System.Drawing.Point(22, 33)
        Me.LabelControl11.Name = "LabelControl11"
        Me.LabelControl11.Size = New System.Drawing.Size(104, 13)
        Me.LabelControl11.TabIndex = 3
        Me.LabelControl11.Text = "MasterRecordSource:"
        '
        'ComboBoxEdit2
        '
        Me.ComboBoxEdit2.Location = New System.Drawing.Point(149, 30)
        Me.ComboBoxEdit2.Name = "ComboBoxEdit2"
        Me.ComboBoxEdit2.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEdit2.Size = New System.Drawing.Size(407, 20)
        Me.ComboBoxEdit2.TabIndex = 0
        '
        'LabelControl3
        '
        Me.LabelControl3.Appearance.Options.UseTextOptions = True
        Me.LabelControl3.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl3.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.LabelControl3.Location = New System.Drawing.Point(24, 72)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(78, 13)
        Me.LabelControl3.TabIndex = 24
        Me.LabelControl3.Text = "MaxRecords:"
        '
        'cMaxRecords
        '
        Me.cMaxRecords.Location = New System.Drawing.Point(109, 69)
        Me.cMaxRecords.Name = "cMaxRecords"
        Me.cMaxRecords.Size = New System.Drawing.Size(54, 21)
        Me.cMaxRecords.TabIndex = 2
        '
        'cDistinctRows
        '
        Me.cDistinctRows.Location = New System.Drawing.Point(203, 70)
        Me.cDistinctRows.Name = "cDistinctRows"
        Me.cDistinctRows.Properties.Caption = "Distinct Rows"
        Me.cDistinctRows.Size = New System.Drawing.Size(91, 19)
        Me.cDistinctRows.TabIndex = 3
        '
        'LabelControl5
        '
        Me.LabelControl5.Location = New System.Drawing.Point(379, 17)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(83, 13)
        Me.LabelControl5.TabIndex = 29
        Me.LabelControl5.Text = "SELECT FROM ..."
        '
        'cSelectViewLookUp
        '
        Me.cSelectViewLookUp.DataBinding = Nothing
        Me.cSelectViewLookUp.EditValue = ""
        Me.cSelectViewLookUp.Location = New System.Drawing.Point(109, 12)
        Me.cSelectViewLookUp.Name = "cSelectViewLookUp"
        Me.cSelectViewLookUp.Properties.afGridLookupColWidthCollection = Nothing
        Me.cSelectViewLookUp.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cSelectViewLookUp.Properties.DisplayMember = Nothing
        Me.cSelectViewLookUp.Properties.ForceReloadPopup = False
        Me.cSelectViewLookUp.Properties.PopUpHeight = 350
        Me.cSelectViewLookUp.Properties.PopUpWidth = 450
        Me.cSelectViewLookUp.Properties.RecordSource.DisableAutoLoad = False
        Me.cSelectViewLookUp.Properties.RecordSource.DistinctRows = False
        Me.cSelectViewLookUp.Properties.RecordSource.FilterString = Nothing
        Me.cSelectViewLookUp.Properties.RecordSource.IgnoreDesignTimeMaxRecords = False
        Me.cSelectViewLookUp.Properties.RecordSource.InitMode = False
        Me.cSelectViewLookUp.Properties.RecordSource.MasterChildCriteria = CType(resources.GetObject("resource.MasterChildCriteria"), System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, Object)))
        Me.cSelectViewLookUp.Properties.RecordSource.MaxRecords = 0
        Me.cSelectViewLookUp.Properties.RecordSource.UniqueTable = Nothing
        Me.cSelectViewLookUp.Properties.RecordSource.ViewName = Nothing
        Me.cSelectViewLookUp.Properties.RecordSource.WhereClause = Nothing
        Me.cSelectViewLookUp.Properties.RecordSourceXML = "<?xml version='1.0' encoding='utf-16'?><afRecordSource xmlns:xsi='http://www.w3.or" & _
            "g/2001/XMLSchema-instance' xmlns:xsd='http://www.w3.org/2001/XMLSchema'></afReco" & _
            "rdSource>"
        Me.cSelectViewLookUp.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard
        Me.cSelectViewLookUp.Properties.ValueMember = ""
        Me.cSelectViewLookUp.Size = New System.Drawing.Size(241, 20)
        Me.cSelectViewLookUp.TabIndex = 0
        '
        'LabelControl12
        '
        Me.LabelControl12.Appearance.Options.UseTextOptions = True
        Me.LabelControl12.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl12.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.LabelControl12.Location = New System.Drawing.Point(-3, 45)
        Me.LabelControl12.Name = "LabelControl12"
        Me.LabelControl12.Size = New System.Drawing.Size(105, 13)
        Me.LabelControl12.TabIndex = 31
        Me.LabelControl12.Text = "Unique TableName :"
        '
        'cUniqueTableName2
        '
        Me.cUniqueTableName2.EditValue = ""
        Me.cUniqueTableName2.Location = New System.Drawing.Point(109, 41)
        Me.cUniqueTableName2.Name = "cUniqueTableName2"
        Me.cUniqueTableName2.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cUniqueTableName2.Properties.PopupFormMinSize = New System.Drawing.Size(270, 100)
        Me.cUniqueTableName2.Size = New System.Drawing.Size(241, 20)
        Me.cUniqueTableName2.TabIndex = 1
        '
        'afRecordSourceDesigner
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cUniqueTableName2)
        Me.Controls.Add(Me.LabelControl12)
        Me.Controls.Add(Me.cSelectViewLookUp)
        Me.Controls.Add(Me.LabelControl5)
        Me.Controls.Add(Me.cDistinctRows)
        Me.Controls.Add(Me.LabelControl3)
        Me.Controls.Add(Me.cMaxRecords)
        Me.Controls.Add(Me.XtraTabControl1)
        Me.Controls.Add(Me.cFieldsGrid)
        Me.Controls.Add(Me.LabelControl1)
        Me.Name = "afRecordSourceDesigner"
        Me.Size = New System.Drawing.Size(609, 520)
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cFieldsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cFieldsGridColSortType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cFieldsGridColSortOrder, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemAggreagates, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XtraTabControl1.ResumeLayout(False)
        Me.XtraTabPage1.ResumeLayout(False)
        Me.XtraTabPage1.PerformLayout()
        Me.XtraTabPage2.ResumeLayout(False)
        Me.XtraTabPage2.PerformLayout()
        CType(Me.ListBoxControl3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ListBoxControl4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBoxEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ListBoxControl5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ListBoxControl6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboBoxEdit2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cDistinctRows.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cSelectViewLookUp.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cUniqueTableName2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cFieldsGrid As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents colName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemCheckEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents colSelect As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemCheckEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents colSortType As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents cFieldsGridColSortType As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents colSortOrder As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents cFieldsGridColSortOrder As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents RepositoryItemCheckEdit3 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Protected Friend WithEvents cOffice2007Icons As System.Windows.Forms.ImageList
    Friend WithEvents XtraTabControl1 As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents XtraTabPage1 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents cWhereClause As System.Windows.Forms.TextBox
    Friend WithEvents FilterControl1 As DevExpress.XtraEditors.FilterControl
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents XtraTabPage2 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents LabelControl7 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents FilterControl3 As DevExpress.XtraEditors.FilterControl
    Friend WithEvents LabelControl8 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cFilterString As System.Windows.Forms.TextBox
    Friend WithEvents FilterControl2 As DevExpress.XtraEditors.FilterControl
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ListBoxControl3 As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents ListBoxControl4 As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents LabelControl9 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ComboBoxEdit1 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents LabelControl10 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ListBoxControl5 As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents ListBoxControl6 As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents LabelControl11 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ComboBoxEdit2 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cMaxRecords As System.Windows.Forms.TextBox
    Friend WithEvents colAlias As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents coTypeName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents cDistinctRows As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents colAggregates As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemAggreagates As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents cSelectViewLookUp As afGridLookup
    Friend WithEvents LabelControl12 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cUniqueTableName2 As DevExpress.XtraEditors.ComboBox
    Friend WithEvents colGroupBy As DevExpress.XtraGrid.Columns.GridColumn

End Class
End Namespace
