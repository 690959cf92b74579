<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Sharing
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Sharing))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.cDone_Button = New DevExpress.XtraEditors.SimpleButton
        Me.sviw_System_GroupsLookup = New Braletix.Win.Data.afDataObject(Me.components)
        Me.cAddAsUser = New DevExpress.XtraEditors.SimpleButton
        Me.cAddAsManager = New DevExpress.XtraEditors.SimpleButton
        Me.cGroups = New Braletix.Win.Controls.afGrid
        Me.AfGridView1 = New Braletix.Win.Controls.Utils.afGrid.afGridView
        Me.colName = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.colLogin = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.AfGrid1 = New Braletix.Win.Controls.afGrid
        Me.sviw_Database_FiltersPermissions = New Braletix.Win.Data.afDataObject(Me.components)
        Me.AfGridView2 = New Braletix.Win.Controls.Utils.afGrid.afGridView
        Me.colName1 = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.colLogin1 = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.colAccessLevel = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.sviw_System_GroupsLookup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cGroups, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AfGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AfGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sviw_Database_FiltersPermissions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AfGridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.cDone_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(277, 406)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'cDone_Button
        '
        Me.cDone_Button.Location = New System.Drawing.Point(76, 3)
        Me.cDone_Button.Name = "cDone_Button"
        Me.cDone_Button.Size = New System.Drawing.Size(67, 23)
        Me.cDone_Button.TabIndex = 2
        Me.cDone_Button.Text = "Done"
        '
        'sviw_System_GroupsLookup
        '
        Me.sviw_System_GroupsLookup.DomainChanged = False
        Me.sviw_System_GroupsLookup.FilterCriteria = Nothing
        Me.sviw_System_GroupsLookup.IgnoreIListServerRequests = False
        Me.sviw_System_GroupsLookup.IsDataNavigatorFilter = False
        Me.sviw_System_GroupsLookup.IsGridFilter = False
        Me.sviw_System_GroupsLookup.LinkFields = New Braletix.Win.Data.Utils.MasterChild(-1) {}
        Me.sviw_System_GroupsLookup.MasterDataSource = Nothing
        Me.sviw_System_GroupsLookup.Parent = Me
        Me.sviw_System_GroupsLookup.RecordSource.DisableAutoLoad = False
        Me.sviw_System_GroupsLookup.RecordSource.DistinctRows = False
        Me.sviw_System_GroupsLookup.RecordSource.FilterString = ""
        Me.sviw_System_GroupsLookup.RecordSource.IgnoreDesignTimeMaxRecords = False
        Me.sviw_System_GroupsLookup.RecordSource.InitMode = False
        Me.sviw_System_GroupsLookup.RecordSource.MasterChildCriteria = CType(resources.GetObject("resource.MasterChildCriteria1"), System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, Object)))
        Me.sviw_System_GroupsLookup.RecordSource.MaxRecords = 0
        Me.sviw_System_GroupsLookup.RecordSource.OrderByColumns.Add(CType(resources.GetObject("resource.OrderByColumns2"), Braletix.Common.Data.Columns.afOrderByColumn))
        Me.sviw_System_GroupsLookup.RecordSource.OrderByColumns.Add(CType(resources.GetObject("resource.OrderByColumns3"), Braletix.Common.Data.Columns.afOrderByColumn))
        Me.sviw_System_GroupsLookup.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns6"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_System_GroupsLookup.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns7"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_System_GroupsLookup.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns8"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_System_GroupsLookup.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns9"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_System_GroupsLookup.RecordSource.UniqueTable = "sviw_System_GroupsLookup"
        Me.sviw_System_GroupsLookup.RecordSource.ViewName = "sviw_System_GroupsLookup"
        Me.sviw_System_GroupsLookup.RecordSource.WhereClause = ""
        Me.sviw_System_GroupsLookup.RecordSourceXML = resources.GetString("sviw_System_GroupsLookup.RecordSourceXML")
        Me.sviw_System_GroupsLookup.TabPage = Nothing
        '
        'cAddAsUser
        '
        Me.cAddAsUser.Location = New System.Drawing.Point(99, 192)
        Me.cAddAsUser.Name = "cAddAsUser"
        Me.cAddAsUser.Size = New System.Drawing.Size(102, 22)
        Me.cAddAsUser.TabIndex = 6
        Me.cAddAsUser.Text = "Add as User"
        '
        'cAddAsManager
        '
        Me.cAddAsManager.Location = New System.Drawing.Point(207, 192)
        Me.cAddAsManager.Name = "cAddAsManager"
        Me.cAddAsManager.Size = New System.Drawing.Size(102, 22)
        Me.cAddAsManager.TabIndex = 7
        Me.cAddAsManager.Text = "Add as Manager"
        '
        'cGroups
        '
        Me.cGroups.AllowIncrementalSearch = False
        Me.cGroups.ColumnFilterBehaviour = Braletix.Win.Controls.Utils.afGrid.afGridColumnFilterBehaviour.Contains
        Me.cGroups.DataSource = Me.sviw_System_GroupsLookup
        Me.cGroups.Location = New System.Drawing.Point(8, 9)
        Me.cGroups.MainView = Me.AfGridView1
        Me.cGroups.Name = "cGroups"
        Me.cGroups.Size = New System.Drawing.Size(415, 177)
        Me.cGroups.TabIndex = 8
        Me.cGroups.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.AfGridView1})
        '
        'AfGridView1
        '
        Me.AfGridView1.afContextMenu = Nothing
        Me.AfGridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colName, Me.colLogin})
        Me.AfGridView1.CustomizationFormBounds = New System.Drawing.Rectangle(693, 421, 208, 191)
        Me.AfGridView1.GridControl = Me.cGroups
        Me.AfGridView1.Name = "AfGridView1"
        Me.AfGridView1.OptionsBehavior.Editable = False
        Me.AfGridView1.OptionsCustomization.AllowGroup = False
        Me.AfGridView1.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.AfGridView1.OptionsSelection.MultiSelect = True
        Me.AfGridView1.OptionsView.ShowAutoFilterRow = True
        Me.AfGridView1.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        Me.AfGridView1.OptionsView.ShowGroupPanel = False
        Me.AfGridView1.SelectedRow = 0
        '
        'colName
        '
        Me.colName.AppearanceCell.Options.UseTextOptions = True
        Me.colName.AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
        Me.colName.Caption = "Name"
        Me.colName.ColVAlign = DevExpress.Utils.VertAlignment.Top
        Me.colName.FieldName = "Name"
        Me.colName.Name = "colName"
        Me.colName.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.colName.Visible = True
        Me.colName.VisibleIndex = 0
        '
        'colLogin
        '
        Me.colLogin.AppearanceCell.Options.UseTextOptions = True
        Me.colLogin.AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
        Me.colLogin.Caption = "Login"
        Me.colLogin.ColVAlign = DevExpress.Utils.VertAlignment.Top
        Me.colLogin.FieldName = "Login"
        Me.colLogin.Name = "colLogin"
        Me.colLogin.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.colLogin.Visible = True
        Me.colLogin.VisibleIndex = 1
        '
        'AfGrid1
        '
        Me.AfGrid1.AllowIncrementalSearch = False
        Me.AfGrid1.ColumnFilterBehaviour = Braletix.Win.Controls.Utils.afGrid.afGridColumnFilterBehaviour.Contains
        Me.AfGrid1.DataSource = Me.sviw_Database_FiltersPermissions
        Me.AfGrid1.Location = New System.Drawing.Point(8, 220)
        Me.AfGrid1.MainView = Me.AfGridView2
        Me.AfGrid1.Name = "AfGrid1"
        Me.AfGrid1.Size = New System.Drawing.Size(415, 177)
        Me.AfGrid1.TabIndex = 9
        Me.AfGrid1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.AfGridView2})
        '
        'sviw_Database_FiltersPermissions
        '
        Me.sviw_Database_FiltersPermissions.DomainChanged = False
        Me.sviw_Database_FiltersPermissions.FilterCriteria = Nothing
        Me.sviw_Database_FiltersPermissions.IgnoreIListServerRequests = False
        Me.sviw_Database_FiltersPermissions.IsDataNavigatorFilter = False
        Me.sviw_Database_FiltersPermissions.IsGridFilter = False
        Me.sviw_Database_FiltersPermissions.LinkFields = New Braletix.Win.Data.Utils.MasterChild(-1) {}
        Me.sviw_Database_FiltersPermissions.MasterDataSource = Nothing
        Me.sviw_Database_FiltersPermissions.Parent = Me
        Me.sviw_Database_FiltersPermissions.RecordSource.DisableAutoLoad = False
        Me.sviw_Database_FiltersPermissions.RecordSource.DistinctRows = False
        Me.sviw_Database_FiltersPermissions.RecordSource.FilterString = ""
        Me.sviw_Database_FiltersPermissions.RecordSource.IgnoreDesignTimeMaxRecords = False
        Me.sviw_Database_FiltersPermissions.RecordSource.InitMode = False
        Me.sviw_Database_FiltersPermissions.RecordSource.MasterChildCriteria = CType(resources.GetObject("resource.MasterChildCriteria"), System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, Object)))
        Me.sviw_Database_FiltersPermissions.RecordSource.MaxRecords = 0
        Me.sviw_Database_FiltersPermissions.RecordSource.OrderByColumns.Add(CType(resources.GetObject("resource.OrderByColumns"), Braletix.Common.Data.Columns.afOrderByColumn))
        Me.sviw_Database_FiltersPermissions.RecordSource.OrderByColumns.Add(CType(resources.GetObject("resource.OrderByColumns1"), Braletix.Common.Data.Columns.afOrderByColumn))
        Me.sviw_Database_FiltersPermissions.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Database_FiltersPermissions.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns1"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Database_FiltersPermissions.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns2"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Database_FiltersPermissions.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns3"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Database_FiltersPermissions.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns4"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Database_FiltersPermissions.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns5"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Database_FiltersPermissions.RecordSource.UniqueTable = "stbv_Database_FiltersPermissions"
        Me.sviw_Database_FiltersPermissions.RecordSource.ViewName = "sviw_Database_FiltersPermissions"
        Me.sviw_Database_FiltersPermissions.RecordSource.WhereClause = "1=2"
        Me.sviw_Database_FiltersPermissions.RecordSourceXML = resources.GetString("sviw_Database_FiltersPermissions.RecordSourceXML")
        Me.sviw_Database_FiltersPermissions.TabPage = Nothing
        '
        'AfGridView2
        '
        Me.AfGridView2.afContextMenu = Nothing
        Me.AfGridView2.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colName1, Me.colLogin1, Me.colAccessLevel})
        Me.AfGridView2.CustomizationFormBounds = New System.Drawing.Rectangle(693, 421, 208, 191)
        Me.AfGridView2.GridControl = Me.AfGrid1
        Me.AfGridView2.Name = "AfGridView2"
        Me.AfGridView2.OptionsBehavior.Editable = False
        Me.AfGridView2.OptionsCustomization.AllowGroup = False
        Me.AfGridView2.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.AfGridView2.OptionsSelection.MultiSelect = True
        Me.AfGridView2.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        Me.AfGridView2.OptionsView.ShowGroupPanel = False
        Me.AfGridView2.SelectedRow = 0
        '
        'colName1
        '
        Me.colName1.AppearanceCell.Options.UseTextOptions = True
        Me.colName1.AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
        Me.colName1.Caption = "Name"
        Me.colName1.ColVAlign = DevExpress.Utils.VertAlignment.Top
        Me.colName1.FieldName = "Name"
        Me.colName1.Name = "colName1"
        Me.colName1.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.colName1.Visible = True
        Me.colName1.VisibleIndex = 0
        Me.colName1.Width = 172
        '
        'colLogin1
        '
        Me.colLogin1.AppearanceCell.Options.UseTextOptions = True
        Me.colLogin1.AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
        Me.colLogin1.Caption = "Login"
        Me.colLogin1.ColVAlign = DevExpress.Utils.VertAlignment.Top
        Me.colLogin1.FieldName = "Login"
        Me.colLogin1.Name = "colLogin1"
        Me.colLogin1.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.colLogin1.Visible = True
        Me.colLogin1.VisibleIndex = 1
        Me.colLogin1.Width = 125
        '
        'colAccessLevel
        '
        Me.colAccessLevel.AppearanceCell.Options.UseTextOptions = True
        Me.colAccessLevel.AppearanceCell.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
        Me.colAccessLevel.Caption = "Access Level"
        Me.colAccessLevel.ColVAlign = DevExpress.Utils.VertAlignment.Top
        Me.colAccessLevel.FieldName = "AccessLevel"
        Me.colAccessLevel.Name = "colAccessLevel"
        Me.colAccessLevel.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.colAccessLevel.Visible = True
        Me.colAccessLevel.VisibleIndex = 2
        Me.colAccessLevel.Width = 97
        '
        'Sharing
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(435, 447)
        Me.Controls.Add(Me.AfGrid1)
        Me.Controls.Add(Me.cGroups)
        Me.Controls.Add(Me.cAddAsManager)
        Me.Controls.Add(Me.cAddAsUser)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "Sharing"
        Me.Text = "Sharing"
        Me.TopMost = True
        Me.Controls.SetChildIndex(Me.TableLayoutPanel1, 0)
        Me.Controls.SetChildIndex(Me.cAddAsUser, 0)
        Me.Controls.SetChildIndex(Me.cAddAsManager, 0)
        Me.Controls.SetChildIndex(Me.cGroups, 0)
        Me.Controls.SetChildIndex(Me.AfGrid1, 0)
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.sviw_System_GroupsLookup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cGroups, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AfGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AfGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sviw_Database_FiltersPermissions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AfGridView2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cAddAsUser As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cAddAsManager As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sviw_System_GroupsLookup As Braletix.Win.Data.afDataObject
    Friend WithEvents cGroups As Braletix.Win.Controls.afGrid
    Friend WithEvents AfGridView1 As Braletix.Win.Controls.Utils.afGrid.afGridView
    Friend WithEvents AfGrid1 As Braletix.Win.Controls.afGrid
    Friend WithEvents AfGridView2 As Braletix.Win.Controls.Utils.afGrid.afGridView
    Friend WithEvents sviw_Database_FiltersPermissions As Braletix.Win.Data.afDataObject
    Friend WithEvents cDone_Button As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents colName As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents colLogin As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents colName1 As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents colLogin1 As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents colAccessLevel As Braletix.Win.Controls.Utils.afGrid.afGridColumn
End Class
