Namespace Data.Utils
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class afConfigureFilterListDlg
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(afConfigureFilterListDlg))
        Dim SerializableAppearanceObject1 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject
        Dim SerializableAppearanceObject2 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject
        Me.cClose = New DevExpress.XtraEditors.SimpleButton
        Me.sviw_Database_Fields = New Braletix.Win.Data.afDataObject(Me.components)
        Me.cFieldsListGrid = New Braletix.Win.Controls.afGrid
        Me.cFieldsListGridView = New Braletix.Win.Controls.Utils.afGrid.afGridView
        Me.colFieldName = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.colDataType = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.colValueListRecordSource = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.cRepositoryItemRecordSourceBuilder = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
        Me.colValueListValueMember = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.colExcludeFromFilter = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.cRepositoryItemRecordSourceEditor = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
        CType(Me.sviw_Database_Fields, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cFieldsListGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cFieldsListGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cRepositoryItemRecordSourceBuilder, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cRepositoryItemRecordSourceEditor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cClose
        '
        Me.cClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cClose.Location = New System.Drawing.Point(768, 439)
        Me.cClose.Name = "cClose"
        Me.cClose.Size = New System.Drawing.Size(75, 23)
        Me.cClose.TabIndex = 4
        Me.cClose.Text = "Close"
        '
        'sviw_Database_Fields
        '
        Me.sviw_Database_Fields.DomainChanged = False
        Me.sviw_Database_Fields.FilterCriteria = Nothing
        Me.sviw_Database_Fields.IgnoreIListServerRequests = False
        Me.sviw_Database_Fields.IsDataNavigatorFilter = False
        Me.sviw_Database_Fields.IsGridFilter = False
        Me.sviw_Database_Fields.LinkFields = New Braletix.Win.Data.Utils.MasterChild(-1) {}
        Me.sviw_Database_Fields.MasterDataSource = Nothing
        Me.sviw_Database_Fields.Parent = Me
        Me.sviw_Database_Fields.RecordSource.DisableAutoLoad = False
        Me.sviw_Database_Fields.RecordSource.DistinctRows = False
        Me.sviw_Database_Fields.RecordSource.FilterString = ""
        Me.sviw_Database_Fields.RecordSource.IgnoreDesignTimeMaxRecords = False
        Me.sviw_Database_Fields.RecordSource.InitMode = False
        Me.sviw_Database_Fields.RecordSource.MasterChildCriteria = CType(resources.GetObject("resource.MasterChildCriteria"), System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, Object)))
        Me.sviw_Database_Fields.RecordSource.MaxRecords = 0
        Me.sviw_Database_Fields.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Database_Fields.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns1"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Database_Fields.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns2"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Database_Fields.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns3"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Database_Fields.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns4"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Database_Fields.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns5"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Database_Fields.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns6"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Database_Fields.RecordSource.UniqueTable = "stbl_Database_Fields"
        Me.sviw_Database_Fields.RecordSource.ViewName = "sviw_Database_Fields"
        Me.sviw_Database_Fields.RecordSource.WhereClause = ""
        Me.sviw_Database_Fields.RecordSourceXML = resources.GetString("sviw_Database_Fields.RecordSourceXML")
        Me.sviw_Database_Fields.TabPage = Nothing
        '
        'cFieldsListGrid
        '
        Me.cFieldsListGrid.AllowIncrementalSearch = False
        Me.cFieldsListGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cFieldsListGrid.ColumnFilterBehaviour = Braletix.Win.Controls.Utils.afGrid.afGridColumnFilterBehaviour.Contains
        Me.cFieldsListGrid.DataSource = Me.sviw_Database_Fields
        Me.cFieldsListGrid.Location = New System.Drawing.Point(-2, 3)
        Me.cFieldsListGrid.MainView = Me.cFieldsListGridView
        Me.cFieldsListGrid.Name = "cFieldsListGrid"
        Me.cFieldsListGrid.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.cRepositoryItemRecordSourceBuilder, Me.cRepositoryItemRecordSourceEditor})
        Me.cFieldsListGrid.Size = New System.Drawing.Size(859, 418)
        Me.cFieldsListGrid.TabIndex = 5
        Me.cFieldsListGrid.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.cFieldsListGridView})
        '
        'cFieldsListGridView
        '
        Me.cFieldsListGridView.afContextMenu = Nothing
        Me.cFieldsListGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colFieldName, Me.colDataType, Me.colValueListRecordSource, Me.colValueListValueMember, Me.colExcludeFromFilter})
        Me.cFieldsListGridView.GridControl = Me.cFieldsListGrid
        Me.cFieldsListGridView.Name = "cFieldsListGridView"
        Me.cFieldsListGridView.OptionsBehavior.EditorShowMode = DevExpress.Utils.EditorShowMode.MouseDown
        Me.cFieldsListGridView.OptionsNavigation.EnterMoveNextColumn = True
        Me.cFieldsListGridView.OptionsSelection.MultiSelect = True
        Me.cFieldsListGridView.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CellSelect
        Me.cFieldsListGridView.OptionsView.ShowAutoFilterRow = True
        Me.cFieldsListGridView.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        Me.cFieldsListGridView.OptionsView.ShowGroupPanel = False
        Me.cFieldsListGridView.SelectedRow = 0
        '
        'colFieldName
        '
        Me.colFieldName.AppearanceCell.Options.UseTextOptions = True
        Me.colFieldName.AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
        Me.colFieldName.ColVAlign = DevExpress.Utils.VertAlignment.Top
        Me.colFieldName.FieldName = "FieldName"
        Me.colFieldName.Name = "colFieldName"
        Me.colFieldName.OptionsColumn.AllowEdit = False
        Me.colFieldName.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.colFieldName.Visible = True
        Me.colFieldName.VisibleIndex = 0
        Me.colFieldName.Width = 193
        '
        'colDataType
        '
        Me.colDataType.AppearanceCell.Options.UseTextOptions = True
        Me.colDataType.AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
        Me.colDataType.ColVAlign = DevExpress.Utils.VertAlignment.Top
        Me.colDataType.FieldName = "DataType"
        Me.colDataType.Name = "colDataType"
        Me.colDataType.OptionsColumn.AllowEdit = False
        Me.colDataType.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.colDataType.Visible = True
        Me.colDataType.VisibleIndex = 1
        Me.colDataType.Width = 94
        '
        'colValueListRecordSource
        '
        Me.colValueListRecordSource.AppearanceCell.Options.UseTextOptions = True
        Me.colValueListRecordSource.AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
        Me.colValueListRecordSource.ColumnEdit = Me.cRepositoryItemRecordSourceBuilder
        Me.colValueListRecordSource.ColVAlign = DevExpress.Utils.VertAlignment.Top
        Me.colValueListRecordSource.FieldName = "ValueListRecordSource"
        Me.colValueListRecordSource.Name = "colValueListRecordSource"
        Me.colValueListRecordSource.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.colValueListRecordSource.Visible = True
        Me.colValueListRecordSource.VisibleIndex = 2
        Me.colValueListRecordSource.Width = 181
        '
        'cRepositoryItemRecordSourceBuilder
        '
        Me.cRepositoryItemRecordSourceBuilder.AutoHeight = False
        Me.cRepositoryItemRecordSourceBuilder.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "Build", -1, True, True, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject1, "", Nothing, Nothing, True)})
        Me.cRepositoryItemRecordSourceBuilder.Name = "cRepositoryItemRecordSourceBuilder"
        Me.cRepositoryItemRecordSourceBuilder.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'colValueListValueMember
        '
        Me.colValueListValueMember.AppearanceCell.Options.UseTextOptions = True
        Me.colValueListValueMember.AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
        Me.colValueListValueMember.ColVAlign = DevExpress.Utils.VertAlignment.Top
        Me.colValueListValueMember.FieldName = "ValueListValueMember"
        Me.colValueListValueMember.Name = "colValueListValueMember"
        Me.colValueListValueMember.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.colValueListValueMember.Visible = True
        Me.colValueListValueMember.VisibleIndex = 3
        Me.colValueListValueMember.Width = 252
        '
        'colExcludeFromFilter
        '
        Me.colExcludeFromFilter.AppearanceCell.Options.UseTextOptions = True
        Me.colExcludeFromFilter.AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
        Me.colExcludeFromFilter.ColVAlign = DevExpress.Utils.VertAlignment.Top
        Me.colExcludeFromFilter.FieldName = "ExcludeFromFilter"
        Me.colExcludeFromFilter.Name = "colExcludeFromFilter"
        Me.colExcludeFromFilter.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.colExcludeFromFilter.Visible = True
        Me.colExcludeFromFilter.VisibleIndex = 4
        Me.colExcludeFromFilter.Width = 118
        '
        'cRepositoryItemRecordSourceEditor
        '
        Me.cRepositoryItemRecordSourceEditor.AutoHeight = False
        Me.cRepositoryItemRecordSourceEditor.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "Edit", -1, True, True, False, DevExpress.XtraEditors.ImageLocation.MiddleCenter, Nothing, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject2, "", Nothing, Nothing, True)})
        Me.cRepositoryItemRecordSourceEditor.Name = "cRepositoryItemRecordSourceEditor"
        Me.cRepositoryItemRecordSourceEditor.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'afConfigureFilterListDlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(855, 474)
        Me.Controls.Add(Me.cFieldsListGrid)
        Me.Controls.Add(Me.cClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "afConfigureFilterListDlg"
        Me.Text = "Filter List Configuration"
        Me.Controls.SetChildIndex(Me.cClose, 0)
        Me.Controls.SetChildIndex(Me.cFieldsListGrid, 0)
        CType(Me.sviw_Database_Fields, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cFieldsListGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cFieldsListGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cRepositoryItemRecordSourceBuilder, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cRepositoryItemRecordSourceEditor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sviw_Database_Fields As Braletix.Win.Data.afDataObject
    Friend WithEvents cFieldsListGrid As Braletix.Win.Controls.afGrid
    Friend WithEvents cFieldsListGridView As Braletix.Win.Controls.Utils.afGrid.afGridView
    Friend WithEvents colFieldName As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents colDataType As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents colValueListRecordSource As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents colValueListValueMember As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents colExcludeFromFilter As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents cRepositoryItemRecordSourceBuilder As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
    Friend WithEvents cRepositoryItemRecordSourceEditor As DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
End Class
End Namespace
