Namespace Common.Mail
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AddressPicker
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AddressPicker))
        Me.cCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.cOk = New DevExpress.XtraEditors.SimpleButton()
        Me.stbx_Mail_Contacts = New Braletix.Win.Data.afDataObject(Me.components)
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.cContactsSearch = New System.Windows.Forms.LinkLabel()
        Me.cContactsFilterForTxt = New DevExpress.XtraEditors.TextEdit()
        Me.cContactsMembersGrid = New Braletix.Win.Controls.afGrid()
        Me.AfGridView1 = New Braletix.Win.Controls.Utils.afGrid.afGridView()
        Me.colFirstName = New Braletix.Win.Controls.Utils.afGrid.afGridColumn()
        Me.colLastName = New Braletix.Win.Controls.Utils.afGrid.afGridColumn()
        Me.colEMailAddress = New Braletix.Win.Controls.Utils.afGrid.afGridColumn()
        Me.colCompany = New Braletix.Win.Controls.Utils.afGrid.afGridColumn()
        Me.colDomain = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.colDomain1 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.colDomain2 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.colDomainGroup = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.colDomain3 = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.AfGridView3 = New Braletix.Win.Controls.Utils.afGrid.afGridView()
        Me.AfGridColumn1 = New Braletix.Win.Controls.Utils.afGrid.afGridColumn()
        Me.AfGridColumn2 = New Braletix.Win.Controls.Utils.afGrid.afGridColumn()
        Me.AfGridColumn3 = New Braletix.Win.Controls.Utils.afGrid.afGridColumn()
        CType(Me.stbx_Mail_Contacts, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.cContactsFilterForTxt.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cContactsMembersGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AfGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AfGridView3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cCancel
        '
        Me.cCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cCancel.Location = New System.Drawing.Point(514, 569)
        Me.cCancel.Name = "cCancel"
        Me.cCancel.Size = New System.Drawing.Size(75, 23)
        Me.cCancel.TabIndex = 4
        Me.cCancel.Text = "Cancel"
        '
        'cOk
        '
        Me.cOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cOk.Location = New System.Drawing.Point(430, 569)
        Me.cOk.Name = "cOk"
        Me.cOk.Size = New System.Drawing.Size(75, 23)
        Me.cOk.TabIndex = 3
        Me.cOk.Text = "OK"
        '
        'stbx_Mail_Contacts
        '
        Me.stbx_Mail_Contacts.DomainChanged = False
        Me.stbx_Mail_Contacts.FilterCriteria = Nothing
        Me.stbx_Mail_Contacts.IgnoreIListServerRequests = False
        Me.stbx_Mail_Contacts.IsDataNavigatorFilter = False
        Me.stbx_Mail_Contacts.IsGridFilter = False
        Me.stbx_Mail_Contacts.LinkFields = New Braletix.Win.Data.Utils.MasterChild(-1) {}
        Me.stbx_Mail_Contacts.MasterDataSource = Nothing
        Me.stbx_Mail_Contacts.Parent = Me
        Me.stbx_Mail_Contacts.RecordSource.DisableAutoLoad = False
        Me.stbx_Mail_Contacts.RecordSource.DistinctRows = True
        Me.stbx_Mail_Contacts.RecordSource.FilterString = ""
        Me.stbx_Mail_Contacts.RecordSource.IgnoreDesignTimeMaxRecords = False
        Me.stbx_Mail_Contacts.RecordSource.InitMode = False
        Me.stbx_Mail_Contacts.RecordSource.MasterChildCriteria = CType(resources.GetObject("resource.MasterChildCriteria"), System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, Object)))
        Me.stbx_Mail_Contacts.RecordSource.MaxRecords = 0
        Me.stbx_Mail_Contacts.RecordSource.OrderByColumns.Add(CType(resources.GetObject("resource.OrderByColumns"), Braletix.Common.Data.Columns.afOrderByColumn))
        Me.stbx_Mail_Contacts.RecordSource.OrderByColumns.Add(CType(resources.GetObject("resource.OrderByColumns1"), Braletix.Common.Data.Columns.afOrderByColumn))
        Me.stbx_Mail_Contacts.RecordSource.OrderByColumns.Add(CType(resources.GetObject("resource.OrderByColumns2"), Braletix.Common.Data.Columns.afOrderByColumn))
        Me.stbx_Mail_Contacts.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.stbx_Mail_Contacts.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns1"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.stbx_Mail_Contacts.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns2"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.stbx_Mail_Contacts.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns3"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.stbx_Mail_Contacts.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns4"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.stbx_Mail_Contacts.RecordSource.UniqueTable = "stbx_Mail_Contacts"
        Me.stbx_Mail_Contacts.RecordSource.ViewName = "stbx_Mail_Contacts"
        Me.stbx_Mail_Contacts.RecordSource.WhereClause = "1=0"
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.TableLayoutPanel1)
        Me.PanelControl1.Controls.Add(Me.cContactsMembersGrid)
        Me.PanelControl1.Controls.Add(Me.cCancel)
        Me.PanelControl1.Controls.Add(Me.cOk)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(604, 599)
        Me.PanelControl1.TabIndex = 8
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.LabelControl1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.cContactsSearch, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.cContactsFilterForTxt, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(4, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(595, 26)
        Me.TableLayoutPanel1.TabIndex = 26
        '
        'LabelControl1
        '
        Me.LabelControl1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LabelControl1.Location = New System.Drawing.Point(3, 6)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(47, 13)
        Me.LabelControl1.TabIndex = 25
        Me.LabelControl1.Text = "Filter For:"
        '
        'cContactsSearch
        '
        Me.cContactsSearch.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cContactsSearch.AutoSize = True
        Me.cContactsSearch.Location = New System.Drawing.Point(305, 6)
        Me.cContactsSearch.Name = "cContactsSearch"
        Me.cContactsSearch.Size = New System.Drawing.Size(61, 13)
        Me.cContactsSearch.TabIndex = 1
        Me.cContactsSearch.TabStop = True
        Me.cContactsSearch.Text = "Apply Filter"
        '
        'cContactsFilterForTxt
        '
        Me.cContactsFilterForTxt.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cContactsFilterForTxt.Location = New System.Drawing.Point(56, 3)
        Me.cContactsFilterForTxt.Name = "cContactsFilterForTxt"
        Me.cContactsFilterForTxt.Size = New System.Drawing.Size(243, 20)
        Me.cContactsFilterForTxt.TabIndex = 0
        '
        'cContactsMembersGrid
        '
        Me.cContactsMembersGrid.afGridBarManager = Nothing
        Me.cContactsMembersGrid.afGridPopupMenu = Nothing
        Me.cContactsMembersGrid.AllowIncrementalSearch = False
        Me.cContactsMembersGrid.ColumnFilterBehaviour = Braletix.Win.Controls.Utils.afGrid.afGridColumnFilterBehaviour.[Contains]
        Me.cContactsMembersGrid.DataSource = Me.stbx_Mail_Contacts
        Me.cContactsMembersGrid.Location = New System.Drawing.Point(4, 31)
        Me.cContactsMembersGrid.MainView = Me.AfGridView1
        Me.cContactsMembersGrid.Name = "cContactsMembersGrid"
        Me.cContactsMembersGrid.Size = New System.Drawing.Size(595, 532)
        Me.cContactsMembersGrid.TabIndex = 2
        Me.cContactsMembersGrid.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.AfGridView1})
        '
        'AfGridView1
        '
        Me.AfGridView1.afContextMenu = Nothing
        Me.AfGridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colFirstName, Me.colLastName, Me.colEMailAddress, Me.colCompany})
        Me.AfGridView1.GridControl = Me.cContactsMembersGrid
        Me.AfGridView1.Name = "AfGridView1"
        Me.AfGridView1.OptionsBehavior.Editable = False
        Me.AfGridView1.OptionsCustomization.AllowGroup = False
        Me.AfGridView1.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.AfGridView1.OptionsSelection.MultiSelect = True
        Me.AfGridView1.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        Me.AfGridView1.OptionsView.ShowGroupPanel = False
        Me.AfGridView1.SelectedRow = 0
        '
        'colFirstName
        '
        Me.colFirstName.Caption = "FirstName"
        Me.colFirstName.FieldName = "FirstName"
        Me.colFirstName.Name = "colFirstName"
        Me.colFirstName.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.colFirstName.Visible = True
        Me.colFirstName.VisibleIndex = 0
        '
        'colLastName
        '
        Me.colLastName.Caption = "LastName"
        Me.colLastName.FieldName = "LastName"
        Me.colLastName.Name = "colLastName"
        Me.colLastName.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.colLastName.Visible = True
        Me.colLastName.VisibleIndex = 1
        '
        'colEMailAddress
        '
        Me.colEMailAddress.Caption = "EMailAddress"
        Me.colEMailAddress.FieldName = "EMailAddress"
        Me.colEMailAddress.Name = "colEMailAddress"
        Me.colEMailAddress.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.colEMailAddress.Visible = True
        Me.colEMailAddress.VisibleIndex = 2
        '
        'colCompany
        '
        Me.colCompany.Caption = "Company"
        Me.colCompany.FieldName = "Company"
        Me.colCompany.Name = "colCompany"
        Me.colCompany.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.colCompany.Visible = True
        Me.colCompany.VisibleIndex = 3
        '
        'colDomain
        '
        Me.colDomain.Caption = "Domain"
        Me.colDomain.FieldName = "Domain"
        Me.colDomain.Name = "colDomain"
        Me.colDomain.Visible = True
        Me.colDomain.VisibleIndex = 0
        Me.colDomain.Width = 125
        '
        'colDomain1
        '
        Me.colDomain1.Caption = "Domain"
        Me.colDomain1.FieldName = "Domain"
        Me.colDomain1.Name = "colDomain1"
        Me.colDomain1.Visible = True
        Me.colDomain1.VisibleIndex = 0
        Me.colDomain1.Width = 125
        '
        'colDomain2
        '
        Me.colDomain2.Caption = "DistributionLists"
        Me.colDomain2.FieldName = "DomainGroup"
        Me.colDomain2.MinWidth = 38
        Me.colDomain2.Name = "colDomain2"
        Me.colDomain2.Visible = True
        Me.colDomain2.VisibleIndex = 0
        Me.colDomain2.Width = 134
        '
        'colDomainGroup
        '
        Me.colDomainGroup.Caption = "DomainGroup"
        Me.colDomainGroup.FieldName = "DomainGroup"
        Me.colDomainGroup.Name = "colDomainGroup"
        Me.colDomainGroup.Visible = True
        Me.colDomainGroup.VisibleIndex = 0
        Me.colDomainGroup.Width = 101
        '
        'colDomain3
        '
        Me.colDomain3.Caption = "Domain"
        Me.colDomain3.FieldName = "Domain"
        Me.colDomain3.Name = "colDomain3"
        Me.colDomain3.Visible = True
        Me.colDomain3.VisibleIndex = 0
        Me.colDomain3.Width = 125
        '
        'AfGridView3
        '
        Me.AfGridView3.afContextMenu = Nothing
        Me.AfGridView3.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.AfGridColumn1, Me.AfGridColumn2, Me.AfGridColumn3})
        Me.AfGridView3.Name = "AfGridView3"
        Me.AfGridView3.OptionsBehavior.Editable = False
        Me.AfGridView3.OptionsCustomization.AllowGroup = False
        Me.AfGridView3.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.AfGridView3.OptionsSelection.MultiSelect = True
        Me.AfGridView3.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        Me.AfGridView3.OptionsView.ShowGroupPanel = False
        Me.AfGridView3.SelectedRow = 0
        '
        'AfGridColumn1
        '
        Me.AfGridColumn1.Caption = "FirstName"
        Me.AfGridColumn1.FieldName = "FirstName"
        Me.AfGridColumn1.Name = "AfGridColumn1"
        Me.AfGridColumn1.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.AfGridColumn1.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
        Me.AfGridColumn1.Visible = True
        Me.AfGridColumn1.VisibleIndex = 1
        '
        'AfGridColumn2
        '
        Me.AfGridColumn2.Caption = "LastName"
        Me.AfGridColumn2.FieldName = "LastName"
        Me.AfGridColumn2.Name = "AfGridColumn2"
        Me.AfGridColumn2.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.AfGridColumn2.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
        Me.AfGridColumn2.Visible = True
        Me.AfGridColumn2.VisibleIndex = 0
        '
        'AfGridColumn3
        '
        Me.AfGridColumn3.Caption = "EMailAddress"
        Me.AfGridColumn3.FieldName = "EMailAddress"
        Me.AfGridColumn3.Name = "AfGridColumn3"
        Me.AfGridColumn3.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.AfGridColumn3.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
        Me.AfGridColumn3.Visible = True
        Me.AfGridColumn3.VisibleIndex = 2
        '
        'AddressPicker
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cCancel
        Me.ClientSize = New System.Drawing.Size(604, 599)
        Me.Controls.Add(Me.PanelControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "AddressPicker"
        Me.Text = "Select Recipient"
        CType(Me.stbx_Mail_Contacts, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.cContactsFilterForTxt.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cContactsMembersGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AfGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AfGridView3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents colDomain As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents colDomain1 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents colDomain2 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents colDomainGroup As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents colDomain3 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents stbx_Mail_Contacts As Braletix.Win.Data.afDataObject
    Friend WithEvents AfGridView3 As Braletix.Win.Controls.Utils.afGrid.afGridView
    Friend WithEvents AfGridColumn1 As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents AfGridColumn2 As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents AfGridColumn3 As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents cContactsSearch As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cContactsMembersGrid As Braletix.Win.Controls.afGrid
    Friend WithEvents AfGridView1 As Braletix.Win.Controls.Utils.afGrid.afGridView
    Friend WithEvents cContactsFilterForTxt As DevExpress.XtraEditors.TextEdit
    Friend WithEvents colFirstName As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents colLastName As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents colEMailAddress As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents colCompany As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
End Class
End Namespace
