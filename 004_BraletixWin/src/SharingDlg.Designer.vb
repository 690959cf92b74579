<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SharingDlg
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SharingDlg))
        Me.AfGrid1 = New Braletix.Win.Controls.afGrid
        Me.sviw_WinClient_PivotsPermissions = New Braletix.Win.Data.afDataObject(Me.components)
        Me.AfGridView2 = New Braletix.Win.Controls.Utils.afGrid.afGridView
        Me.colName1 = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.colLogin1 = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.colAccessLevel = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.cGroups = New Braletix.Win.Controls.afGrid
        Me.sviw_System_GroupsLookup = New Braletix.Win.Data.afDataObject(Me.components)
        Me.AfGridView1 = New Braletix.Win.Controls.Utils.afGrid.afGridView
        Me.colName = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.colLogin = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.cAddAsManager = New DevExpress.XtraEditors.SimpleButton
        Me.cAddAsUser = New DevExpress.XtraEditors.SimpleButton
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.cDone_Button = New DevExpress.XtraEditors.SimpleButton
        CType(Me.AfGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sviw_WinClient_PivotsPermissions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AfGridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cGroups, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sviw_System_GroupsLookup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AfGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'AfGrid1
        '
        Me.AfGrid1.AllowIncrementalSearch = False
        Me.AfGrid1.ColumnFilterBehaviour = Braletix.Win.Controls.Utils.afGrid.afGridColumnFilterBehaviour.Contains
        Me.AfGrid1.DataSource = Me.sviw_WinClient_PivotsPermissions
        Me.AfGrid1.Location = New System.Drawing.Point(12, 223)
        Me.AfGrid1.MainView = Me.AfGridView2
        Me.AfGrid1.Name = "AfGrid1"
        Me.AfGrid1.Size = New System.Drawing.Size(415, 177)
        Me.AfGrid1.TabIndex = 14
        Me.AfGrid1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.AfGridView2})
        '
        'sviw_WinClient_PivotsPermissions
        '
        Me.sviw_WinClient_PivotsPermissions.DomainChanged = False
        Me.sviw_WinClient_PivotsPermissions.FilterCriteria = Nothing
        Me.sviw_WinClient_PivotsPermissions.IgnoreIListServerRequests = False
        Me.sviw_WinClient_PivotsPermissions.IsDataNavigatorFilter = False
        Me.sviw_WinClient_PivotsPermissions.IsGridFilter = False
        Me.sviw_WinClient_PivotsPermissions.LinkFields = New Braletix.Win.Data.Utils.MasterChild(-1) {}
        Me.sviw_WinClient_PivotsPermissions.MasterDataSource = Nothing
        Me.sviw_WinClient_PivotsPermissions.Parent = Me
        Me.sviw_WinClient_PivotsPermissions.Position = 0
        Me.sviw_WinClient_PivotsPermissions.RecordSource.DisableAutoLoad = False
        Me.sviw_WinClient_PivotsPermissions.RecordSource.DistinctRows = False
        Me.sviw_WinClient_PivotsPermissions.RecordSource.FilterString = ""
        Me.sviw_WinClient_PivotsPermissions.RecordSource.IgnoreDesignTimeMaxRecords = False
        Me.sviw_WinClient_PivotsPermissions.RecordSource.InitMode = False
        Me.sviw_WinClient_PivotsPermissions.RecordSource.MasterChildCriteria = CType(resources.GetObject("resource.MasterChildCriteria1"), System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, Object)))
        Me.sviw_WinClient_PivotsPermissions.RecordSource.MaxRecords = 0
        Me.sviw_WinClient_PivotsPermissions.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns4"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_WinClient_PivotsPermissions.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns5"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_WinClient_PivotsPermissions.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns6"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_WinClient_PivotsPermissions.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns7"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_WinClient_PivotsPermissions.RecordSource.UniqueTable = "stbl_WinClient_PivotsPermissions"
        Me.sviw_WinClient_PivotsPermissions.RecordSource.ViewName = "sviw_WinClient_PivotsPermissions"
        Me.sviw_WinClient_PivotsPermissions.RecordSource.WhereClause = ""
        Me.sviw_WinClient_PivotsPermissions.RecordSourceXML = resources.GetString("sviw_WinClient_PivotsPermissions.RecordSourceXML")
        Me.sviw_WinClient_PivotsPermissions.TabPage = Nothing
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
        'cGroups
        '
        Me.cGroups.AllowIncrementalSearch = False
        Me.cGroups.ColumnFilterBehaviour = Braletix.Win.Controls.Utils.afGrid.afGridColumnFilterBehaviour.Contains
        Me.cGroups.DataSource = Me.sviw_System_GroupsLookup
        Me.cGroups.Location = New System.Drawing.Point(12, 12)
        Me.cGroups.MainView = Me.AfGridView1
        Me.cGroups.Name = "cGroups"
        Me.cGroups.Size = New System.Drawing.Size(415, 177)
        Me.cGroups.TabIndex = 13
        Me.cGroups.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.AfGridView1})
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
        Me.sviw_System_GroupsLookup.RecordSource.MasterChildCriteria = CType(resources.GetObject("resource.MasterChildCriteria"), System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, Object)))
        Me.sviw_System_GroupsLookup.RecordSource.MaxRecords = 0
        Me.sviw_System_GroupsLookup.RecordSource.OrderByColumns.Add(CType(resources.GetObject("resource.OrderByColumns"), Braletix.Common.Data.Columns.afOrderByColumn))
        Me.sviw_System_GroupsLookup.RecordSource.OrderByColumns.Add(CType(resources.GetObject("resource.OrderByColumns1"), Braletix.Common.Data.Columns.afOrderByColumn))
        Me.sviw_System_GroupsLookup.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_System_GroupsLookup.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns1"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_System_GroupsLookup.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns2"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_System_GroupsLookup.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns3"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_System_GroupsLookup.RecordSource.UniqueTable = "sviw_System_GroupsLookup"
        Me.sviw_System_GroupsLookup.RecordSource.ViewName = "sviw_System_GroupsLookup"
        Me.sviw_System_GroupsLookup.RecordSource.WhereClause = ""
        Me.sviw_System_GroupsLookup.RecordSourceXML = resources.GetString("sviw_System_GroupsLookup.RecordSourceXML")
        Me.sviw_System_GroupsLookup.TabPage = Nothing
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
        'cAddAsManager
        '
        Me.cAddAsManager.Location = New System.Drawing.Point(211, 195)
        Me.cAddAsManager.Name = "cAddAsManager"
        Me.cAddAsManager.Size = New System.Drawing.Size(102, 22)
        Me.cAddAsManager.TabIndex = 12
        Me.cAddAsManager.Text = "Add as Manager"
        '
        'cAddAsUser
        '
        Me.cAddAsUser.Location = New System.Drawing.Point(103, 195)
        Me.cAddAsUser.Name = "cAddAsUser"
        Me.cAddAsUser.Size = New System.Drawing.Size(102, 22)
        Me.cAddAsUser.TabIndex = 11
        Me.cAddAsUser.Text = "Add as Editor"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.cDone_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(281, 419)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 10
        '
        'cDone_Button
        '
        Me.cDone_Button.Location = New System.Drawing.Point(76, 3)
        Me.cDone_Button.Name = "cDone_Button"
        Me.cDone_Button.Size = New System.Drawing.Size(67, 23)
        Me.cDone_Button.TabIndex = 2
        Me.cDone_Button.Text = "Done"
        '
        'SharingDlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(439, 460)
        Me.Controls.Add(Me.AfGrid1)
        Me.Controls.Add(Me.cGroups)
        Me.Controls.Add(Me.cAddAsManager)
        Me.Controls.Add(Me.cAddAsUser)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "SharingDlg"
        Me.Text = "Share with"
        Me.Controls.SetChildIndex(Me.TableLayoutPanel1, 0)
        Me.Controls.SetChildIndex(Me.cAddAsUser, 0)
        Me.Controls.SetChildIndex(Me.cAddAsManager, 0)
        Me.Controls.SetChildIndex(Me.cGroups, 0)
        Me.Controls.SetChildIndex(Me.AfGrid1, 0)
        CType(Me.AfGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sviw_WinClient_PivotsPermissions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AfGridView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cGroups, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sviw_System_GroupsLookup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AfGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents AfGrid1 As Braletix.Win.Controls.afGrid
    Friend WithEvents AfGridView2 As Braletix.Win.Controls.Utils.afGrid.afGridView
    Friend WithEvents colName1 As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents colLogin1 As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents colAccessLevel As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents cGroups As Braletix.Win.Controls.afGrid
    Friend WithEvents AfGridView1 As Braletix.Win.Controls.Utils.afGrid.afGridView
    Friend WithEvents colName As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents colLogin As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents cAddAsManager As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cAddAsUser As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cDone_Button As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sviw_System_GroupsLookup As Braletix.Win.Data.afDataObject
    Friend WithEvents sviw_WinClient_PivotsPermissions As Braletix.Win.Data.afDataObject
End Class
