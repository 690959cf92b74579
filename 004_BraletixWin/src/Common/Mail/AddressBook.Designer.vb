Namespace Common.Mail
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AddressBook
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AddressBook))
        Dim MasterChild1 As Braletix.Win.Data.Utils.MasterChild = New Braletix.Win.Data.Utils.MasterChild
        Dim MasterChild2 As Braletix.Win.Data.Utils.MasterChild = New Braletix.Win.Data.Utils.MasterChild
        Me.cBcc = New DevExpress.XtraEditors.ListBoxControl
        Me.cCc = New DevExpress.XtraEditors.ListBoxControl
        Me.cTo = New DevExpress.XtraEditors.ListBoxControl
        Me.cBccButton = New DevExpress.XtraEditors.SimpleButton
        Me.cCcButton = New DevExpress.XtraEditors.SimpleButton
        Me.cToButton = New DevExpress.XtraEditors.SimpleButton
        Me.cCancel = New DevExpress.XtraEditors.SimpleButton
        Me.cOk = New DevExpress.XtraEditors.SimpleButton
        Me.cTabControl = New DevExpress.XtraTab.XtraTabControl
        Me.cPersonsTabPage0 = New DevExpress.XtraTab.XtraTabPage
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl
        Me.cPersonsFilterFor = New DevExpress.XtraEditors.TextEdit
        Me.cPersonsSelectAll = New System.Windows.Forms.LinkLabel
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl
        Me.cPersonsEditFiltersBtn = New DevExpress.XtraEditors.SimpleButton
        Me.cPersonsGrid = New Braletix.Win.Controls.afGrid
        Me.AfGridView2 = New Braletix.Win.Controls.Utils.afGrid.afGridView
        Me.colLastName1 = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.colFirstName1 = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.colEMailAddress = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.cPersonsListBox = New DevExpress.XtraEditors.ListBoxControl
        Me.sviw_Database_MyFilters = New Braletix.Win.Data.afDataObject(Me.components)
        Me.cContactsTabPage1 = New DevExpress.XtraTab.XtraTabPage
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.cContactsSearch = New System.Windows.Forms.LinkLabel
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl
        Me.cContactsFilterForTxt = New DevExpress.XtraEditors.TextEdit
        Me.cContactsMembersGrid = New Braletix.Win.Controls.afGrid
        Me.stbx_Mail_Contacts = New Braletix.Win.Data.afDataObject(Me.components)
        Me.AfGridView1 = New Braletix.Win.Controls.Utils.afGrid.afGridView
        Me.colFirstName = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.colLastName = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.colPCode = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.colCity = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.colPhoneMob = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.colEMailAddress1 = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.cTDCLTabPage2 = New DevExpress.XtraTab.XtraTabPage
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl
        Me.cTDContactListsLB = New DevExpress.XtraEditors.ListBoxControl
        Me.sviw_TeamDoc_ContactLists = New Braletix.Win.Data.afDataObject(Me.components)
        Me.cTDCLContactsGrid = New Braletix.Win.Controls.afGrid
        Me.sviw_TeamDoc_ContactListsMembers = New Braletix.Win.Data.afDataObject(Me.components)
        Me.cTDCLContactsGridView = New Braletix.Win.Controls.Utils.afGrid.afGridView
        Me.colLastName3 = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.colFirstName3 = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.colEMail = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.colMobileNo = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.colPrimKey = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.colCreatedBy = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.cTDsWithContactsCmbx = New Braletix.Win.Controls.afComboBox
        Me.cGroupsTabPage3 = New DevExpress.XtraTab.XtraTabPage
        Me.cGroupsGrid = New Braletix.Win.Controls.afGrid
        Me.sviw_Security_GroupsExclPersonal = New Braletix.Win.Data.afDataObject(Me.components)
        Me.cGroupsGridView = New Braletix.Win.Controls.Utils.afGrid.afGridView
        Me.colDomain4 = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.colGroupID = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl
        Me.cGroupsMembersGrid = New Braletix.Win.Controls.afGrid
        Me.sviw_System_GroupsMembersContacts = New Braletix.Win.Data.afDataObject(Me.components)
        Me.cGroupsMembersGridView = New Braletix.Win.Controls.Utils.afGrid.afGridView
        Me.colLastName2 = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.colFirstName2 = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.colEmailAddress2 = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl
        Me.colDomain = New DevExpress.XtraTreeList.Columns.TreeListColumn
        Me.colDomain1 = New DevExpress.XtraTreeList.Columns.TreeListColumn
        Me.colDomain2 = New DevExpress.XtraTreeList.Columns.TreeListColumn
        Me.colDomainGroup = New DevExpress.XtraTreeList.Columns.TreeListColumn
        Me.colDomain3 = New DevExpress.XtraTreeList.Columns.TreeListColumn
        Me.AfGridView3 = New Braletix.Win.Controls.Utils.afGrid.afGridView
        Me.AfGridColumn1 = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.AfGridColumn2 = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        Me.AfGridColumn3 = New Braletix.Win.Controls.Utils.afGrid.afGridColumn
        CType(Me.cBcc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cCc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cTo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cTabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cTabControl.SuspendLayout()
        Me.cPersonsTabPage0.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.cPersonsFilterFor.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cPersonsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AfGridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cPersonsListBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sviw_Database_MyFilters, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cContactsTabPage1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.cContactsFilterForTxt.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cContactsMembersGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.stbx_Mail_Contacts, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AfGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cTDCLTabPage2.SuspendLayout()
        CType(Me.cTDContactListsLB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sviw_TeamDoc_ContactLists, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cTDCLContactsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sviw_TeamDoc_ContactListsMembers, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cTDCLContactsGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cTDsWithContactsCmbx.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cGroupsTabPage3.SuspendLayout()
        CType(Me.cGroupsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sviw_Security_GroupsExclPersonal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cGroupsGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cGroupsMembersGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sviw_System_GroupsMembersContacts, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cGroupsMembersGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.AfGridView3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cBcc
        '
        Me.cBcc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cBcc.Location = New System.Drawing.Point(631, 390)
        Me.cBcc.Name = "cBcc"
        Me.cBcc.Size = New System.Drawing.Size(280, 173)
        Me.cBcc.TabIndex = 8
        '
        'cCc
        '
        Me.cCc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cCc.Location = New System.Drawing.Point(322, 390)
        Me.cCc.Name = "cCc"
        Me.cCc.Size = New System.Drawing.Size(280, 173)
        Me.cCc.TabIndex = 7
        '
        'cTo
        '
        Me.cTo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cTo.Location = New System.Drawing.Point(13, 390)
        Me.cTo.Name = "cTo"
        Me.cTo.Size = New System.Drawing.Size(280, 173)
        Me.cTo.TabIndex = 6
        '
        'cBccButton
        '
        Me.cBccButton.Location = New System.Drawing.Point(631, 366)
        Me.cBccButton.Name = "cBccButton"
        Me.cBccButton.Size = New System.Drawing.Size(114, 23)
        Me.cBccButton.TabIndex = 2
        Me.cBccButton.Text = "Bcc ->"
        '
        'cCcButton
        '
        Me.cCcButton.Location = New System.Drawing.Point(322, 366)
        Me.cCcButton.Name = "cCcButton"
        Me.cCcButton.Size = New System.Drawing.Size(114, 23)
        Me.cCcButton.TabIndex = 1
        Me.cCcButton.Text = "Cc ->"
        '
        'cToButton
        '
        Me.cToButton.Location = New System.Drawing.Point(13, 366)
        Me.cToButton.Name = "cToButton"
        Me.cToButton.Size = New System.Drawing.Size(114, 23)
        Me.cToButton.TabIndex = 0
        Me.cToButton.Text = "To ->"
        '
        'cCancel
        '
        Me.cCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cCancel.Location = New System.Drawing.Point(839, 569)
        Me.cCancel.Name = "cCancel"
        Me.cCancel.Size = New System.Drawing.Size(75, 23)
        Me.cCancel.TabIndex = 3
        Me.cCancel.Text = "Cancel"
        '
        'cOk
        '
        Me.cOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cOk.Location = New System.Drawing.Point(755, 569)
        Me.cOk.Name = "cOk"
        Me.cOk.Size = New System.Drawing.Size(75, 23)
        Me.cOk.TabIndex = 6
        Me.cOk.Text = "OK"
        '
        'cTabControl
        '
        Me.cTabControl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cTabControl.Location = New System.Drawing.Point(13, 10)
        Me.cTabControl.Name = "cTabControl"
        Me.cTabControl.SelectedTabPage = Me.cPersonsTabPage0
        Me.cTabControl.Size = New System.Drawing.Size(904, 343)
        Me.cTabControl.TabIndex = 7
        Me.cTabControl.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.cPersonsTabPage0, Me.cContactsTabPage1, Me.cTDCLTabPage2, Me.cGroupsTabPage3})
        '
        'cPersonsTabPage0
        '
        Me.cPersonsTabPage0.Controls.Add(Me.TableLayoutPanel1)
        Me.cPersonsTabPage0.Controls.Add(Me.LabelControl2)
        Me.cPersonsTabPage0.Controls.Add(Me.cPersonsEditFiltersBtn)
        Me.cPersonsTabPage0.Controls.Add(Me.cPersonsGrid)
        Me.cPersonsTabPage0.Controls.Add(Me.cPersonsListBox)
        Me.cPersonsTabPage0.Name = "cPersonsTabPage0"
        Me.cPersonsTabPage0.Size = New System.Drawing.Size(897, 314)
        Me.cPersonsTabPage0.Text = "Persons (CRM)"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelControl3, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.cPersonsFilterFor, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.cPersonsSelectAll, 2, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(253, -1)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(639, 25)
        Me.TableLayoutPanel1.TabIndex = 18
        '
        'LabelControl3
        '
        Me.LabelControl3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelControl3.Location = New System.Drawing.Point(3, 9)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(47, 13)
        Me.LabelControl3.TabIndex = 16
        Me.LabelControl3.Text = "Filter For:"
        '
        'cPersonsFilterFor
        '
        Me.cPersonsFilterFor.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cPersonsFilterFor.Location = New System.Drawing.Point(56, 3)
        Me.cPersonsFilterFor.Name = "cPersonsFilterFor"
        Me.cPersonsFilterFor.Size = New System.Drawing.Size(183, 20)
        Me.cPersonsFilterFor.TabIndex = 15
        '
        'cPersonsSelectAll
        '
        Me.cPersonsSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cPersonsSelectAll.AutoSize = True
        Me.cPersonsSelectAll.Location = New System.Drawing.Point(245, 12)
        Me.cPersonsSelectAll.Name = "cPersonsSelectAll"
        Me.cPersonsSelectAll.Size = New System.Drawing.Size(50, 13)
        Me.cPersonsSelectAll.TabIndex = 17
        Me.cPersonsSelectAll.TabStop = True
        Me.cPersonsSelectAll.Text = "Select All"
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(4, 8)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(66, 13)
        Me.LabelControl2.TabIndex = 10
        Me.LabelControl2.Text = "Saved Filters:"
        '
        'cPersonsEditFiltersBtn
        '
        Me.cPersonsEditFiltersBtn.Location = New System.Drawing.Point(104, 284)
        Me.cPersonsEditFiltersBtn.Name = "cPersonsEditFiltersBtn"
        Me.cPersonsEditFiltersBtn.Size = New System.Drawing.Size(142, 23)
        Me.cPersonsEditFiltersBtn.TabIndex = 9
        Me.cPersonsEditFiltersBtn.Text = "Edit Filters"
        '
        'cPersonsGrid
        '
        Me.cPersonsGrid.AllowIncrementalSearch = False
        Me.cPersonsGrid.ColumnFilterBehaviour = Braletix.Win.Controls.Utils.afGrid.afGridColumnFilterBehaviour.Contains
        Me.cPersonsGrid.Location = New System.Drawing.Point(252, 24)
        Me.cPersonsGrid.MainView = Me.AfGridView2
        Me.cPersonsGrid.Name = "cPersonsGrid"
        Me.cPersonsGrid.Size = New System.Drawing.Size(643, 285)
        Me.cPersonsGrid.TabIndex = 1
        Me.cPersonsGrid.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.AfGridView2})
        '
        'AfGridView2
        '
        Me.AfGridView2.afContextMenu = Nothing
        Me.AfGridView2.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colLastName1, Me.colFirstName1, Me.colEMailAddress})
        Me.AfGridView2.GridControl = Me.cPersonsGrid
        Me.AfGridView2.Name = "AfGridView2"
        Me.AfGridView2.OptionsBehavior.Editable = False
        Me.AfGridView2.OptionsCustomization.AllowGroup = False
        Me.AfGridView2.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.AfGridView2.OptionsSelection.MultiSelect = True
        Me.AfGridView2.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        Me.AfGridView2.OptionsView.ShowGroupPanel = False
        Me.AfGridView2.SelectedRow = 0
        '
        'colLastName1
        '
        Me.colLastName1.Caption = "Last Name"
        Me.colLastName1.FieldName = "LastName"
        Me.colLastName1.Name = "colLastName1"
        Me.colLastName1.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.colLastName1.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
        Me.colLastName1.Visible = True
        Me.colLastName1.VisibleIndex = 0
        '
        'colFirstName1
        '
        Me.colFirstName1.Caption = "First Name"
        Me.colFirstName1.FieldName = "FirstName"
        Me.colFirstName1.Name = "colFirstName1"
        Me.colFirstName1.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.colFirstName1.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
        Me.colFirstName1.Visible = True
        Me.colFirstName1.VisibleIndex = 1
        '
        'colEMailAddress
        '
        Me.colEMailAddress.Caption = "EMail Address"
        Me.colEMailAddress.FieldName = "EMailAddress"
        Me.colEMailAddress.Name = "colEMailAddress"
        Me.colEMailAddress.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.colEMailAddress.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
        Me.colEMailAddress.Visible = True
        Me.colEMailAddress.VisibleIndex = 2
        '
        'cPersonsListBox
        '
        Me.cPersonsListBox.DataSource = Me.sviw_Database_MyFilters
        Me.cPersonsListBox.DisplayMember = "FilterName"
        Me.cPersonsListBox.Location = New System.Drawing.Point(3, 24)
        Me.cPersonsListBox.Name = "cPersonsListBox"
        Me.cPersonsListBox.Size = New System.Drawing.Size(243, 254)
        Me.cPersonsListBox.TabIndex = 0
        Me.cPersonsListBox.ValueMember = "FilterCriteria"
        '
        'sviw_Database_MyFilters
        '
        Me.sviw_Database_MyFilters.DomainChanged = False
        Me.sviw_Database_MyFilters.FilterCriteria = Nothing
        Me.sviw_Database_MyFilters.IgnoreIListServerRequests = False
        Me.sviw_Database_MyFilters.IsDataNavigatorFilter = False
        Me.sviw_Database_MyFilters.IsGridFilter = False
        Me.sviw_Database_MyFilters.LinkFields = New Braletix.Win.Data.Utils.MasterChild(-1) {}
        Me.sviw_Database_MyFilters.MasterDataSource = Nothing
        Me.sviw_Database_MyFilters.Parent = Me
        Me.sviw_Database_MyFilters.Position = 0
        Me.sviw_Database_MyFilters.RecordSource.DisableAutoLoad = False
        Me.sviw_Database_MyFilters.RecordSource.DistinctRows = False
        Me.sviw_Database_MyFilters.RecordSource.FilterString = ""
        Me.sviw_Database_MyFilters.RecordSource.IgnoreDesignTimeMaxRecords = False
        Me.sviw_Database_MyFilters.RecordSource.InitMode = False
        Me.sviw_Database_MyFilters.RecordSource.MasterChildCriteria = CType(resources.GetObject("resource.MasterChildCriteria"), System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, Object)))
        Me.sviw_Database_MyFilters.RecordSource.MaxRecords = 0
        Me.sviw_Database_MyFilters.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Database_MyFilters.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns1"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Database_MyFilters.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns2"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Database_MyFilters.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns3"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Database_MyFilters.RecordSource.UniqueTable = "sviw_Database_MyFilters"
        Me.sviw_Database_MyFilters.RecordSource.ViewName = "sviw_Database_MyFilters"
        Me.sviw_Database_MyFilters.RecordSource.WhereClause = "[DBObjectID] = 'aviw_CRM_PersonsMailContacts'"
        Me.sviw_Database_MyFilters.RecordSourceXML = resources.GetString("sviw_Database_MyFilters.RecordSourceXML")
        Me.sviw_Database_MyFilters.TabPage = Nothing
        '
        'cContactsTabPage1
        '
        Me.cContactsTabPage1.Controls.Add(Me.TableLayoutPanel2)
        Me.cContactsTabPage1.Controls.Add(Me.cContactsMembersGrid)
        Me.cContactsTabPage1.Name = "cContactsTabPage1"
        Me.cContactsTabPage1.Size = New System.Drawing.Size(897, 314)
        Me.cContactsTabPage1.Text = "Contacts"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel2.Controls.Add(Me.cContactsSearch, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.LabelControl1, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cContactsFilterForTxt, 1, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(1, -1)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(888, 25)
        Me.TableLayoutPanel2.TabIndex = 19
        '
        'cContactsSearch
        '
        Me.cContactsSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cContactsSearch.AutoSize = True
        Me.cContactsSearch.Location = New System.Drawing.Point(305, 12)
        Me.cContactsSearch.Name = "cContactsSearch"
        Me.cContactsSearch.Size = New System.Drawing.Size(61, 13)
        Me.cContactsSearch.TabIndex = 18
        Me.cContactsSearch.TabStop = True
        Me.cContactsSearch.Text = "Apply Filter"
        '
        'LabelControl1
        '
        Me.LabelControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelControl1.Location = New System.Drawing.Point(3, 9)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(47, 13)
        Me.LabelControl1.TabIndex = 14
        Me.LabelControl1.Text = "Filter For:"
        '
        'cContactsFilterForTxt
        '
        Me.cContactsFilterForTxt.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cContactsFilterForTxt.Location = New System.Drawing.Point(56, 3)
        Me.cContactsFilterForTxt.Name = "cContactsFilterForTxt"
        Me.cContactsFilterForTxt.Size = New System.Drawing.Size(243, 20)
        Me.cContactsFilterForTxt.TabIndex = 13
        '
        'cContactsMembersGrid
        '
        Me.cContactsMembersGrid.AllowIncrementalSearch = False
        Me.cContactsMembersGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cContactsMembersGrid.ColumnFilterBehaviour = Braletix.Win.Controls.Utils.afGrid.afGridColumnFilterBehaviour.Contains
        Me.cContactsMembersGrid.DataSource = Me.stbx_Mail_Contacts
        Me.cContactsMembersGrid.Location = New System.Drawing.Point(0, 24)
        Me.cContactsMembersGrid.MainView = Me.AfGridView1
        Me.cContactsMembersGrid.Name = "cContactsMembersGrid"
        Me.cContactsMembersGrid.Size = New System.Drawing.Size(895, 285)
        Me.cContactsMembersGrid.TabIndex = 11
        Me.cContactsMembersGrid.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.AfGridView1})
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
        Me.stbx_Mail_Contacts.RecordSource.MasterChildCriteria = CType(resources.GetObject("resource.MasterChildCriteria1"), System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, Object)))
        Me.stbx_Mail_Contacts.RecordSource.MaxRecords = 0
        Me.stbx_Mail_Contacts.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns4"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.stbx_Mail_Contacts.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns5"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.stbx_Mail_Contacts.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns6"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.stbx_Mail_Contacts.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns7"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.stbx_Mail_Contacts.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns8"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.stbx_Mail_Contacts.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns9"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.stbx_Mail_Contacts.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns10"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.stbx_Mail_Contacts.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns11"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.stbx_Mail_Contacts.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns12"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.stbx_Mail_Contacts.RecordSource.UniqueTable = "stbx_Mail_Contacts"
        Me.stbx_Mail_Contacts.RecordSource.ViewName = "stbx_Mail_Contacts"
        Me.stbx_Mail_Contacts.RecordSource.WhereClause = "1=0"
        Me.stbx_Mail_Contacts.RecordSourceXML = resources.GetString("stbx_Mail_Contacts.RecordSourceXML")
        Me.stbx_Mail_Contacts.TabPage = Nothing
        '
        'AfGridView1
        '
        Me.AfGridView1.afContextMenu = Nothing
        Me.AfGridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colFirstName, Me.colLastName, Me.colPCode, Me.colCity, Me.colPhoneMob, Me.colEMailAddress1})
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
        Me.colFirstName.Caption = "First Name"
        Me.colFirstName.FieldName = "FirstName"
        Me.colFirstName.Name = "colFirstName"
        Me.colFirstName.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.colFirstName.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
        Me.colFirstName.Visible = True
        Me.colFirstName.VisibleIndex = 1
        '
        'colLastName
        '
        Me.colLastName.Caption = "Last Name"
        Me.colLastName.FieldName = "LastName"
        Me.colLastName.Name = "colLastName"
        Me.colLastName.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.colLastName.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
        Me.colLastName.Visible = True
        Me.colLastName.VisibleIndex = 0
        '
        'colPCode
        '
        Me.colPCode.Caption = "P Code"
        Me.colPCode.FieldName = "PCode"
        Me.colPCode.Name = "colPCode"
        Me.colPCode.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.colPCode.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
        Me.colPCode.Visible = True
        Me.colPCode.VisibleIndex = 3
        '
        'colCity
        '
        Me.colCity.Caption = "City"
        Me.colCity.FieldName = "City"
        Me.colCity.Name = "colCity"
        Me.colCity.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.colCity.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
        Me.colCity.Visible = True
        Me.colCity.VisibleIndex = 4
        '
        'colPhoneMob
        '
        Me.colPhoneMob.Caption = "Phone Mob"
        Me.colPhoneMob.FieldName = "PhoneMob"
        Me.colPhoneMob.Name = "colPhoneMob"
        Me.colPhoneMob.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.colPhoneMob.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
        Me.colPhoneMob.Visible = True
        Me.colPhoneMob.VisibleIndex = 5
        '
        'colEMailAddress1
        '
        Me.colEMailAddress1.Caption = "EMail Address"
        Me.colEMailAddress1.FieldName = "EMailAddress"
        Me.colEMailAddress1.Name = "colEMailAddress1"
        Me.colEMailAddress1.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.colEMailAddress1.SortMode = DevExpress.XtraGrid.ColumnSortMode.Custom
        Me.colEMailAddress1.Visible = True
        Me.colEMailAddress1.VisibleIndex = 2
        '
        'cTDCLTabPage2
        '
        Me.cTDCLTabPage2.Controls.Add(Me.LabelControl5)
        Me.cTDCLTabPage2.Controls.Add(Me.LabelControl4)
        Me.cTDCLTabPage2.Controls.Add(Me.cTDContactListsLB)
        Me.cTDCLTabPage2.Controls.Add(Me.cTDCLContactsGrid)
        Me.cTDCLTabPage2.Controls.Add(Me.cTDsWithContactsCmbx)
        Me.cTDCLTabPage2.Name = "cTDCLTabPage2"
        Me.cTDCLTabPage2.Size = New System.Drawing.Size(897, 314)
        Me.cTDCLTabPage2.Text = "TD Contact Lists"
        '
        'LabelControl5
        '
        Me.LabelControl5.Location = New System.Drawing.Point(4, 50)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(83, 13)
        Me.LabelControl5.TabIndex = 12
        Me.LabelControl5.Text = "My Contact Lists:"
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(4, 8)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(75, 13)
        Me.LabelControl4.TabIndex = 11
        Me.LabelControl4.Text = "TeamDoc Filter:"
        '
        'cTDContactListsLB
        '
        Me.cTDContactListsLB.DataSource = Me.sviw_TeamDoc_ContactLists
        Me.cTDContactListsLB.DisplayMember = "Title"
        Me.cTDContactListsLB.Location = New System.Drawing.Point(3, 69)
        Me.cTDContactListsLB.Name = "cTDContactListsLB"
        Me.cTDContactListsLB.Size = New System.Drawing.Size(243, 240)
        Me.cTDContactListsLB.TabIndex = 3
        '
        'sviw_TeamDoc_ContactLists
        '
        Me.sviw_TeamDoc_ContactLists.DisableAutoLoad = True
        Me.sviw_TeamDoc_ContactLists.DomainChanged = False
        Me.sviw_TeamDoc_ContactLists.FilterCriteria = Nothing
        Me.sviw_TeamDoc_ContactLists.IgnoreIListServerRequests = False
        Me.sviw_TeamDoc_ContactLists.IsDataNavigatorFilter = False
        Me.sviw_TeamDoc_ContactLists.IsGridFilter = False
        Me.sviw_TeamDoc_ContactLists.LinkFields = New Braletix.Win.Data.Utils.MasterChild(-1) {}
        Me.sviw_TeamDoc_ContactLists.MasterDataSource = Nothing
        Me.sviw_TeamDoc_ContactLists.Parent = Me
        Me.sviw_TeamDoc_ContactLists.RecordSource.DisableAutoLoad = False
        Me.sviw_TeamDoc_ContactLists.RecordSource.DistinctRows = False
        Me.sviw_TeamDoc_ContactLists.RecordSource.FilterString = ""
        Me.sviw_TeamDoc_ContactLists.RecordSource.IgnoreDesignTimeMaxRecords = False
        Me.sviw_TeamDoc_ContactLists.RecordSource.InitMode = False
        Me.sviw_TeamDoc_ContactLists.RecordSource.MasterChildCriteria = CType(resources.GetObject("resource.MasterChildCriteria2"), System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, Object)))
        Me.sviw_TeamDoc_ContactLists.RecordSource.MaxRecords = 0
        Me.sviw_TeamDoc_ContactLists.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns13"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_TeamDoc_ContactLists.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns14"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_TeamDoc_ContactLists.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns15"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_TeamDoc_ContactLists.RecordSource.UniqueTable = "sviw_TeamDoc_ContactLists"
        Me.sviw_TeamDoc_ContactLists.RecordSource.ViewName = "sviw_TeamDoc_ContactLists"
        Me.sviw_TeamDoc_ContactLists.RecordSource.WhereClause = ""
        Me.sviw_TeamDoc_ContactLists.RecordSourceXML = resources.GetString("sviw_TeamDoc_ContactLists.RecordSourceXML")
        Me.sviw_TeamDoc_ContactLists.TabPage = Me.cTDCLTabPage2
        '
        'cTDCLContactsGrid
        '
        Me.cTDCLContactsGrid.AllowIncrementalSearch = False
        Me.cTDCLContactsGrid.ColumnFilterBehaviour = Braletix.Win.Controls.Utils.afGrid.afGridColumnFilterBehaviour.Contains
        Me.cTDCLContactsGrid.DataSource = Me.sviw_TeamDoc_ContactListsMembers
        Me.cTDCLContactsGrid.Location = New System.Drawing.Point(252, 24)
        Me.cTDCLContactsGrid.MainView = Me.cTDCLContactsGridView
        Me.cTDCLContactsGrid.Name = "cTDCLContactsGrid"
        Me.cTDCLContactsGrid.Size = New System.Drawing.Size(643, 285)
        Me.cTDCLContactsGrid.TabIndex = 2
        Me.cTDCLContactsGrid.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.cTDCLContactsGridView})
        '
        'sviw_TeamDoc_ContactListsMembers
        '
        Me.sviw_TeamDoc_ContactListsMembers.DomainChanged = False
        Me.sviw_TeamDoc_ContactListsMembers.FilterCriteria = Nothing
        Me.sviw_TeamDoc_ContactListsMembers.IgnoreIListServerRequests = False
        Me.sviw_TeamDoc_ContactListsMembers.IsDataNavigatorFilter = False
        Me.sviw_TeamDoc_ContactListsMembers.IsGridFilter = False
        MasterChild1.Child = "ContactListRef"
        MasterChild1.Master = "PrimKey"
        Me.sviw_TeamDoc_ContactListsMembers.LinkFields = New Braletix.Win.Data.Utils.MasterChild() {MasterChild1}
        Me.sviw_TeamDoc_ContactListsMembers.MasterDataSource = Me.sviw_TeamDoc_ContactLists
        Me.sviw_TeamDoc_ContactListsMembers.Parent = Me
        Me.sviw_TeamDoc_ContactListsMembers.RecordSource.DisableAutoLoad = False
        Me.sviw_TeamDoc_ContactListsMembers.RecordSource.DistinctRows = False
        Me.sviw_TeamDoc_ContactListsMembers.RecordSource.FilterString = ""
        Me.sviw_TeamDoc_ContactListsMembers.RecordSource.IgnoreDesignTimeMaxRecords = False
        Me.sviw_TeamDoc_ContactListsMembers.RecordSource.InitMode = False
        Me.sviw_TeamDoc_ContactListsMembers.RecordSource.MasterChildCriteria = CType(resources.GetObject("resource.MasterChildCriteria3"), System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, Object)))
        Me.sviw_TeamDoc_ContactListsMembers.RecordSource.MaxRecords = 0
        Me.sviw_TeamDoc_ContactListsMembers.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns16"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_TeamDoc_ContactListsMembers.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns17"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_TeamDoc_ContactListsMembers.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns18"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_TeamDoc_ContactListsMembers.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns19"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_TeamDoc_ContactListsMembers.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns20"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_TeamDoc_ContactListsMembers.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns21"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_TeamDoc_ContactListsMembers.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns22"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_TeamDoc_ContactListsMembers.RecordSource.UniqueTable = "stbl_TeamDoc_ContactListsMembers"
        Me.sviw_TeamDoc_ContactListsMembers.RecordSource.ViewName = "sviw_TeamDoc_ContactListsMembers"
        Me.sviw_TeamDoc_ContactListsMembers.RecordSource.WhereClause = ""
        Me.sviw_TeamDoc_ContactListsMembers.RecordSourceXML = resources.GetString("sviw_TeamDoc_ContactListsMembers.RecordSourceXML")
        Me.sviw_TeamDoc_ContactListsMembers.TabPage = Nothing
        '
        'cTDCLContactsGridView
        '
        Me.cTDCLContactsGridView.afContextMenu = Nothing
        Me.cTDCLContactsGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colLastName3, Me.colFirstName3, Me.colEMail, Me.colMobileNo, Me.colPrimKey, Me.colCreatedBy})
        Me.cTDCLContactsGridView.GridControl = Me.cTDCLContactsGrid
        Me.cTDCLContactsGridView.Name = "cTDCLContactsGridView"
        Me.cTDCLContactsGridView.OptionsNavigation.EnterMoveNextColumn = True
        Me.cTDCLContactsGridView.OptionsSelection.EnableAppearanceFocusedRow = False
        Me.cTDCLContactsGridView.OptionsSelection.MultiSelect = True
        Me.cTDCLContactsGridView.OptionsView.NewItemRowPosition = DevExpress.XtraGrid.Views.Grid.NewItemRowPosition.Bottom
        Me.cTDCLContactsGridView.OptionsView.ShowAutoFilterRow = True
        Me.cTDCLContactsGridView.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        Me.cTDCLContactsGridView.OptionsView.ShowGroupPanel = False
        Me.cTDCLContactsGridView.SelectedRow = 0
        '
        'colLastName3
        '
        Me.colLastName3.Caption = "Last Name"
        Me.colLastName3.FieldName = "LastName"
        Me.colLastName3.Name = "colLastName3"
        Me.colLastName3.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.colLastName3.Visible = True
        Me.colLastName3.VisibleIndex = 0
        Me.colLastName3.Width = 116
        '
        'colFirstName3
        '
        Me.colFirstName3.Caption = "First Name"
        Me.colFirstName3.FieldName = "FirstName"
        Me.colFirstName3.Name = "colFirstName3"
        Me.colFirstName3.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.colFirstName3.Visible = True
        Me.colFirstName3.VisibleIndex = 1
        Me.colFirstName3.Width = 121
        '
        'colEMail
        '
        Me.colEMail.Caption = "EMail"
        Me.colEMail.FieldName = "EMail"
        Me.colEMail.Name = "colEMail"
        Me.colEMail.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.colEMail.Visible = True
        Me.colEMail.VisibleIndex = 2
        Me.colEMail.Width = 273
        '
        'colMobileNo
        '
        Me.colMobileNo.Caption = "Mobile No"
        Me.colMobileNo.FieldName = "MobileNo"
        Me.colMobileNo.Name = "colMobileNo"
        Me.colMobileNo.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.colMobileNo.Visible = True
        Me.colMobileNo.VisibleIndex = 3
        Me.colMobileNo.Width = 112
        '
        'colPrimKey
        '
        Me.colPrimKey.Caption = "PrimKey"
        Me.colPrimKey.FieldName = "PrimKey"
        Me.colPrimKey.Name = "colPrimKey"
        Me.colPrimKey.OptionsFilter.ImmediateUpdateAutoFilter = False
        '
        'colCreatedBy
        '
        Me.colCreatedBy.Caption = "CreatedBy"
        Me.colCreatedBy.FieldName = "CreatedBy"
        Me.colCreatedBy.Name = "colCreatedBy"
        Me.colCreatedBy.OptionsFilter.ImmediateUpdateAutoFilter = False
        '
        'cTDsWithContactsCmbx
        '
        Me.cTDsWithContactsCmbx.EditValue = "<<All my Contact Lists>>"
        Me.cTDsWithContactsCmbx.Location = New System.Drawing.Point(3, 24)
        Me.cTDsWithContactsCmbx.Name = "cTDsWithContactsCmbx"
        Me.cTDsWithContactsCmbx.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cTDsWithContactsCmbx.Properties.DisplayMember = Nothing
        Me.cTDsWithContactsCmbx.Properties.ForceReloadPopup = False
        Me.cTDsWithContactsCmbx.Properties.PopupFormMinSize = New System.Drawing.Size(243, 240)
        Me.cTDsWithContactsCmbx.Properties.PopUpHeight = 240
        Me.cTDsWithContactsCmbx.Properties.PopUpWidth = 243
        Me.cTDsWithContactsCmbx.Properties.RecordSource.DisableAutoLoad = False
        Me.cTDsWithContactsCmbx.Properties.RecordSource.DistinctRows = False
        Me.cTDsWithContactsCmbx.Properties.RecordSource.FilterString = ""
        Me.cTDsWithContactsCmbx.Properties.RecordSource.IgnoreDesignTimeMaxRecords = False
        Me.cTDsWithContactsCmbx.Properties.RecordSource.InitMode = False
        Me.cTDsWithContactsCmbx.Properties.RecordSource.MasterChildCriteria = CType(resources.GetObject("resource.MasterChildCriteria4"), System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, Object)))
        Me.cTDsWithContactsCmbx.Properties.RecordSource.MaxRecords = 0
        Me.cTDsWithContactsCmbx.Properties.RecordSource.UniqueTable = ""
        Me.cTDsWithContactsCmbx.Properties.RecordSource.ViewName = ""
        Me.cTDsWithContactsCmbx.Properties.RecordSource.WhereClause = ""
        Me.cTDsWithContactsCmbx.Properties.RecordSourceXML = resources.GetString("cTDsWithContactsCmbx.Properties.RecordSourceXML")
        Me.cTDsWithContactsCmbx.Properties.ValueMember = Nothing
        Me.cTDsWithContactsCmbx.Size = New System.Drawing.Size(243, 20)
        Me.cTDsWithContactsCmbx.TabIndex = 1
        '
        'cGroupsTabPage3
        '
        Me.cGroupsTabPage3.Controls.Add(Me.cGroupsGrid)
        Me.cGroupsTabPage3.Controls.Add(Me.LabelControl6)
        Me.cGroupsTabPage3.Controls.Add(Me.cGroupsMembersGrid)
        Me.cGroupsTabPage3.Name = "cGroupsTabPage3"
        Me.cGroupsTabPage3.Size = New System.Drawing.Size(897, 314)
        Me.cGroupsTabPage3.Text = "Groups"
        '
        'cGroupsGrid
        '
        Me.cGroupsGrid.AllowIncrementalSearch = False
        Me.cGroupsGrid.ColumnFilterBehaviour = Braletix.Win.Controls.Utils.afGrid.afGridColumnFilterBehaviour.Contains
        Me.cGroupsGrid.DataSource = Me.sviw_Security_GroupsExclPersonal
        Me.cGroupsGrid.Location = New System.Drawing.Point(3, 24)
        Me.cGroupsGrid.MainView = Me.cGroupsGridView
        Me.cGroupsGrid.Name = "cGroupsGrid"
        Me.cGroupsGrid.Size = New System.Drawing.Size(243, 285)
        Me.cGroupsGrid.TabIndex = 13
        Me.cGroupsGrid.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.cGroupsGridView})
        '
        'sviw_Security_GroupsExclPersonal
        '
        Me.sviw_Security_GroupsExclPersonal.DisableAutoLoad = True
        Me.sviw_Security_GroupsExclPersonal.DomainChanged = False
        Me.sviw_Security_GroupsExclPersonal.FilterCriteria = Nothing
        Me.sviw_Security_GroupsExclPersonal.IgnoreIListServerRequests = False
        Me.sviw_Security_GroupsExclPersonal.IsDataNavigatorFilter = False
        Me.sviw_Security_GroupsExclPersonal.IsGridFilter = False
        Me.sviw_Security_GroupsExclPersonal.LinkFields = New Braletix.Win.Data.Utils.MasterChild(-1) {}
        Me.sviw_Security_GroupsExclPersonal.MasterDataSource = Nothing
        Me.sviw_Security_GroupsExclPersonal.Parent = Me
        Me.sviw_Security_GroupsExclPersonal.RecordSource.DisableAutoLoad = False
        Me.sviw_Security_GroupsExclPersonal.RecordSource.DistinctRows = False
        Me.sviw_Security_GroupsExclPersonal.RecordSource.FilterString = ""
        Me.sviw_Security_GroupsExclPersonal.RecordSource.IgnoreDesignTimeMaxRecords = False
        Me.sviw_Security_GroupsExclPersonal.RecordSource.InitMode = False
        Me.sviw_Security_GroupsExclPersonal.RecordSource.MasterChildCriteria = CType(resources.GetObject("resource.MasterChildCriteria5"), System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, Object)))
        Me.sviw_Security_GroupsExclPersonal.RecordSource.MaxRecords = 0
        Me.sviw_Security_GroupsExclPersonal.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns23"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Security_GroupsExclPersonal.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns24"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Security_GroupsExclPersonal.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns25"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Security_GroupsExclPersonal.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns26"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Security_GroupsExclPersonal.RecordSource.UniqueTable = "stbl_System_Groups"
        Me.sviw_Security_GroupsExclPersonal.RecordSource.ViewName = "sviw_Security_GroupsExclPersonal"
        Me.sviw_Security_GroupsExclPersonal.RecordSource.WhereClause = ""
        Me.sviw_Security_GroupsExclPersonal.RecordSourceXML = resources.GetString("sviw_Security_GroupsExclPersonal.RecordSourceXML")
        Me.sviw_Security_GroupsExclPersonal.TabPage = Me.cGroupsTabPage3
        '
        'cGroupsGridView
        '
        Me.cGroupsGridView.afContextMenu = Nothing
        Me.cGroupsGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colDomain4, Me.colGroupID})
        Me.cGroupsGridView.GridControl = Me.cGroupsGrid
        Me.cGroupsGridView.Name = "cGroupsGridView"
        Me.cGroupsGridView.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.cGroupsGridView.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.cGroupsGridView.OptionsBehavior.Editable = False
        Me.cGroupsGridView.OptionsCustomization.AllowGroup = False
        Me.cGroupsGridView.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.cGroupsGridView.OptionsSelection.MultiSelect = True
        Me.cGroupsGridView.OptionsView.ShowAutoFilterRow = True
        Me.cGroupsGridView.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        Me.cGroupsGridView.OptionsView.ShowGroupPanel = False
        Me.cGroupsGridView.SelectedRow = 0
        '
        'colDomain4
        '
        Me.colDomain4.Caption = "Domain"
        Me.colDomain4.FieldName = "Domain"
        Me.colDomain4.Name = "colDomain4"
        Me.colDomain4.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.colDomain4.Visible = True
        Me.colDomain4.VisibleIndex = 0
        '
        'colGroupID
        '
        Me.colGroupID.Caption = "Group ID"
        Me.colGroupID.FieldName = "GroupID"
        Me.colGroupID.Name = "colGroupID"
        Me.colGroupID.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.colGroupID.Visible = True
        Me.colGroupID.VisibleIndex = 1
        '
        'LabelControl6
        '
        Me.LabelControl6.Location = New System.Drawing.Point(4, 8)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(71, 13)
        Me.LabelControl6.TabIndex = 12
        Me.LabelControl6.Text = "Saved Groups:"
        '
        'cGroupsMembersGrid
        '
        Me.cGroupsMembersGrid.AllowIncrementalSearch = False
        Me.cGroupsMembersGrid.ColumnFilterBehaviour = Braletix.Win.Controls.Utils.afGrid.afGridColumnFilterBehaviour.Contains
        Me.cGroupsMembersGrid.DataSource = Me.sviw_System_GroupsMembersContacts
        Me.cGroupsMembersGrid.Location = New System.Drawing.Point(252, 24)
        Me.cGroupsMembersGrid.MainView = Me.cGroupsMembersGridView
        Me.cGroupsMembersGrid.Name = "cGroupsMembersGrid"
        Me.cGroupsMembersGrid.Size = New System.Drawing.Size(643, 285)
        Me.cGroupsMembersGrid.TabIndex = 2
        Me.cGroupsMembersGrid.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.cGroupsMembersGridView})
        '
        'sviw_System_GroupsMembersContacts
        '
        Me.sviw_System_GroupsMembersContacts.DomainChanged = False
        Me.sviw_System_GroupsMembersContacts.FilterCriteria = Nothing
        Me.sviw_System_GroupsMembersContacts.IgnoreIListServerRequests = False
        Me.sviw_System_GroupsMembersContacts.IsDataNavigatorFilter = False
        Me.sviw_System_GroupsMembersContacts.IsGridFilter = False
        MasterChild2.Child = "GroupRef"
        MasterChild2.Master = "PrimKey"
        Me.sviw_System_GroupsMembersContacts.LinkFields = New Braletix.Win.Data.Utils.MasterChild() {MasterChild2}
        Me.sviw_System_GroupsMembersContacts.MasterDataSource = Me.sviw_Security_GroupsExclPersonal
        Me.sviw_System_GroupsMembersContacts.Parent = Me
        Me.sviw_System_GroupsMembersContacts.RecordSource.DisableAutoLoad = False
        Me.sviw_System_GroupsMembersContacts.RecordSource.DistinctRows = False
        Me.sviw_System_GroupsMembersContacts.RecordSource.FilterString = ""
        Me.sviw_System_GroupsMembersContacts.RecordSource.IgnoreDesignTimeMaxRecords = False
        Me.sviw_System_GroupsMembersContacts.RecordSource.InitMode = False
        Me.sviw_System_GroupsMembersContacts.RecordSource.MasterChildCriteria = CType(resources.GetObject("resource.MasterChildCriteria6"), System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, Object)))
        Me.sviw_System_GroupsMembersContacts.RecordSource.MaxRecords = 0
        Me.sviw_System_GroupsMembersContacts.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns27"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_System_GroupsMembersContacts.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns28"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_System_GroupsMembersContacts.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns29"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_System_GroupsMembersContacts.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns30"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_System_GroupsMembersContacts.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns31"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_System_GroupsMembersContacts.RecordSource.UniqueTable = "sviw_System_GroupsMembersContacts"
        Me.sviw_System_GroupsMembersContacts.RecordSource.ViewName = "sviw_System_GroupsMembersContacts"
        Me.sviw_System_GroupsMembersContacts.RecordSource.WhereClause = "[EmailAddress] Is Not Null"
        Me.sviw_System_GroupsMembersContacts.RecordSourceXML = resources.GetString("sviw_System_GroupsMembersContacts.RecordSourceXML")
        Me.sviw_System_GroupsMembersContacts.TabPage = Nothing
        '
        'cGroupsMembersGridView
        '
        Me.cGroupsMembersGridView.afContextMenu = Nothing
        Me.cGroupsMembersGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colLastName2, Me.colFirstName2, Me.colEmailAddress2})
        Me.cGroupsMembersGridView.GridControl = Me.cGroupsMembersGrid
        Me.cGroupsMembersGridView.Name = "cGroupsMembersGridView"
        Me.cGroupsMembersGridView.OptionsBehavior.Editable = False
        Me.cGroupsMembersGridView.OptionsCustomization.AllowGroup = False
        Me.cGroupsMembersGridView.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.cGroupsMembersGridView.OptionsSelection.MultiSelect = True
        Me.cGroupsMembersGridView.OptionsView.ShowAutoFilterRow = True
        Me.cGroupsMembersGridView.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        Me.cGroupsMembersGridView.OptionsView.ShowGroupPanel = False
        Me.cGroupsMembersGridView.SelectedRow = 0
        '
        'colLastName2
        '
        Me.colLastName2.Caption = "Last Name"
        Me.colLastName2.FieldName = "LastName"
        Me.colLastName2.Name = "colLastName2"
        Me.colLastName2.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.colLastName2.Visible = True
        Me.colLastName2.VisibleIndex = 0
        '
        'colFirstName2
        '
        Me.colFirstName2.Caption = "First Name"
        Me.colFirstName2.FieldName = "FirstName"
        Me.colFirstName2.Name = "colFirstName2"
        Me.colFirstName2.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.colFirstName2.Visible = True
        Me.colFirstName2.VisibleIndex = 1
        '
        'colEmailAddress2
        '
        Me.colEmailAddress2.Caption = "EMail Address"
        Me.colEmailAddress2.FieldName = "EmailAddress"
        Me.colEmailAddress2.Name = "colEmailAddress2"
        Me.colEmailAddress2.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.colEmailAddress2.Visible = True
        Me.colEmailAddress2.VisibleIndex = 2
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.cBcc)
        Me.PanelControl1.Controls.Add(Me.cCancel)
        Me.PanelControl1.Controls.Add(Me.cCc)
        Me.PanelControl1.Controls.Add(Me.cOk)
        Me.PanelControl1.Controls.Add(Me.cTo)
        Me.PanelControl1.Controls.Add(Me.cTabControl)
        Me.PanelControl1.Controls.Add(Me.cBccButton)
        Me.PanelControl1.Controls.Add(Me.cToButton)
        Me.PanelControl1.Controls.Add(Me.cCcButton)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(929, 599)
        Me.PanelControl1.TabIndex = 8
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
        'AddressBook
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cCancel
        Me.ClientSize = New System.Drawing.Size(929, 599)
        Me.Controls.Add(Me.PanelControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "AddressBook"
        Me.Text = "Select Contacts"
        Me.Controls.SetChildIndex(Me.PanelControl1, 0)
        CType(Me.cBcc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cCc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cTo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cTabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cTabControl.ResumeLayout(False)
        Me.cPersonsTabPage0.ResumeLayout(False)
        Me.cPersonsTabPage0.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.cPersonsFilterFor.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cPersonsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AfGridView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cPersonsListBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sviw_Database_MyFilters, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cContactsTabPage1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        CType(Me.cContactsFilterForTxt.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cContactsMembersGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.stbx_Mail_Contacts, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AfGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cTDCLTabPage2.ResumeLayout(False)
        Me.cTDCLTabPage2.PerformLayout()
        CType(Me.cTDContactListsLB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sviw_TeamDoc_ContactLists, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cTDCLContactsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sviw_TeamDoc_ContactListsMembers, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cTDCLContactsGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cTDsWithContactsCmbx.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cGroupsTabPage3.ResumeLayout(False)
        Me.cGroupsTabPage3.PerformLayout()
        CType(Me.cGroupsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sviw_Security_GroupsExclPersonal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cGroupsGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cGroupsMembersGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sviw_System_GroupsMembersContacts, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cGroupsMembersGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.AfGridView3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cBccButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cCcButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cToButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cTabControl As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents cContactsTabPage1 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents cPersonsTabPage0 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents cTDCLTabPage2 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents cGroupsTabPage3 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cTo As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents cBcc As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents cCc As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents colDomain As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents colDomain1 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents colDomain2 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents colDomainGroup As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents colDomain3 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents cPersonsGrid As Braletix.Win.Controls.afGrid
    Friend WithEvents cPersonsListBox As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents cPersonsEditFiltersBtn As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents sviw_Database_MyFilters As Braletix.Win.Data.afDataObject
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cContactsMembersGrid As Braletix.Win.Controls.afGrid
    Friend WithEvents AfGridView1 As Braletix.Win.Controls.Utils.afGrid.afGridView
    Friend WithEvents cContactsFilterForTxt As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cPersonsFilterFor As DevExpress.XtraEditors.TextEdit
    Friend WithEvents AfGridView2 As Braletix.Win.Controls.Utils.afGrid.afGridView
    Friend WithEvents cPersonsSelectAll As System.Windows.Forms.LinkLabel
    Friend WithEvents stbx_Mail_Contacts As Braletix.Win.Data.afDataObject
    Friend WithEvents colFirstName1 As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents colLastName1 As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents colEMailAddress As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents colFirstName As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents colLastName As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents colPCode As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents colCity As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents colPhoneMob As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents colEMailAddress1 As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents cTDsWithContactsCmbx As Braletix.Win.Controls.afComboBox
    Friend WithEvents cTDCLContactsGrid As Braletix.Win.Controls.afGrid
    Friend WithEvents cTDCLContactsGridView As Braletix.Win.Controls.Utils.afGrid.afGridView
    Friend WithEvents cTDContactListsLB As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cGroupsMembersGrid As Braletix.Win.Controls.afGrid
    Friend WithEvents cGroupsMembersGridView As Braletix.Win.Controls.Utils.afGrid.afGridView
    Friend WithEvents AfGridView3 As Braletix.Win.Controls.Utils.afGrid.afGridView
    Friend WithEvents AfGridColumn1 As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents AfGridColumn2 As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents AfGridColumn3 As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents sviw_Security_GroupsExclPersonal As Braletix.Win.Data.afDataObject
    Friend WithEvents sviw_System_GroupsMembersContacts As Braletix.Win.Data.afDataObject
    Friend WithEvents colLastName2 As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents colFirstName2 As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents colEmailAddress2 As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents cGroupsGrid As Braletix.Win.Controls.afGrid
    Friend WithEvents cGroupsGridView As Braletix.Win.Controls.Utils.afGrid.afGridView
    Friend WithEvents colDomain4 As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents colGroupID As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents cContactsSearch As System.Windows.Forms.LinkLabel
    Friend WithEvents sviw_TeamDoc_ContactListsMembers As Braletix.Win.Data.afDataObject
    Friend WithEvents sviw_TeamDoc_ContactLists As Braletix.Win.Data.afDataObject
    Friend WithEvents colLastName3 As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents colFirstName3 As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents colMobileNo As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents colEMail As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents colPrimKey As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents colCreatedBy As Braletix.Win.Controls.Utils.afGrid.afGridColumn
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
End Class
End Namespace
