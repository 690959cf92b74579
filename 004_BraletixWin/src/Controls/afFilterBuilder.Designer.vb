Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class afFilterBuilder
    Inherits System.Windows.Forms.UserControl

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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(afFilterBuilder))
        Me.PanelControl3 = New DevExpress.XtraEditors.PanelControl
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl
        Me.cSavedFilters = New DevExpress.XtraEditors.ListBoxControl
        Me.sviw_Database_MyFilters = New Braletix.Win.Data.afDataObject(Me.components)
        Me.PanelControl5 = New DevExpress.XtraEditors.PanelControl
        Me.cLblSavedFilters = New DevExpress.XtraEditors.LabelControl
        Me.PanelControl4 = New DevExpress.XtraEditors.PanelControl
        Me.cCheck = New DevExpress.XtraEditors.CheckEdit
        Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl
        Me.cEdit = New DevExpress.XtraEditors.SimpleButton
        Me.cSharing = New DevExpress.XtraEditors.SimpleButton
        Me.cSaveAs = New DevExpress.XtraEditors.SimpleButton
        Me.cSave = New DevExpress.XtraEditors.SimpleButton
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.cTabControl = New DevExpress.XtraTab.XtraTabControl
        Me.cTabPageFilterBuilder = New DevExpress.XtraTab.XtraTabPage
        Me.cFilterControl = New DevExpress.XtraEditors.FilterControl
        Me.cPanelParameter = New DevExpress.XtraEditors.PanelControl
        Me.cTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl
        Me.cTabPageAdvanced = New DevExpress.XtraTab.XtraTabPage
        Me.cFilterString = New DevExpress.XtraEditors.MemoEdit
        Me.cHeaderPanel = New System.Windows.Forms.Panel
        Me.cHideFilterString = New DevExpress.XtraEditors.CheckEdit
        Me.cOptionalHeaderText = New DevExpress.XtraEditors.MemoEdit
        Me.cOptionalHeaderTextLabel = New DevExpress.XtraEditors.LabelControl
        Me.cCommentsPanel = New System.Windows.Forms.Panel
        Me.cOptionalComment = New DevExpress.XtraEditors.MemoEdit
        Me.cOptionalCommentLabel = New DevExpress.XtraEditors.LabelControl
        CType(Me.PanelControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl3.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.cSavedFilters, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sviw_Database_MyFilters, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl5.SuspendLayout()
        CType(Me.PanelControl4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl4.SuspendLayout()
        CType(Me.cCheck.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.cTabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cTabControl.SuspendLayout()
        Me.cTabPageFilterBuilder.SuspendLayout()
        CType(Me.cPanelParameter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cPanelParameter.SuspendLayout()
        Me.cTableLayoutPanel.SuspendLayout()
        Me.cTabPageAdvanced.SuspendLayout()
        CType(Me.cFilterString.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cHeaderPanel.SuspendLayout()
        CType(Me.cHideFilterString.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cOptionalHeaderText.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cCommentsPanel.SuspendLayout()
        CType(Me.cOptionalComment.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControl3
        '
        Me.PanelControl3.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PanelControl3.Controls.Add(Me.SplitContainer1)
        Me.PanelControl3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl3.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl3.Name = "PanelControl3"
        Me.PanelControl3.Size = New System.Drawing.Size(836, 515)
        Me.PanelControl3.TabIndex = 4
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.AutoScroll = True
        Me.SplitContainer1.Panel1.Controls.Add(Me.PanelControl1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.PanelControl2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.cHeaderPanel)
        Me.SplitContainer1.Panel2.Controls.Add(Me.cCommentsPanel)
        Me.SplitContainer1.Size = New System.Drawing.Size(836, 515)
        Me.SplitContainer1.SplitterDistance = 290
        Me.SplitContainer1.TabIndex = 6
        '
        'PanelControl1
        '
        Me.PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PanelControl1.Controls.Add(Me.cSavedFilters)
        Me.PanelControl1.Controls.Add(Me.PanelControl5)
        Me.PanelControl1.Controls.Add(Me.PanelControl4)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(290, 486)
        Me.PanelControl1.TabIndex = 7
        '
        'cSavedFilters
        '
        Me.cSavedFilters.DataSource = Me.sviw_Database_MyFilters
        Me.cSavedFilters.DisplayMember = "FilterName"
        Me.cSavedFilters.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cSavedFilters.Location = New System.Drawing.Point(0, 21)
        Me.cSavedFilters.Name = "cSavedFilters"
        Me.cSavedFilters.Padding = New System.Windows.Forms.Padding(1, 1, 0, 0)
        Me.cSavedFilters.SelectionMode = System.Windows.Forms.SelectionMode.None
        Me.cSavedFilters.Size = New System.Drawing.Size(290, 446)
        Me.cSavedFilters.TabIndex = 2
        Me.cSavedFilters.TabStop = False
        Me.cSavedFilters.ValueMember = "FilterCriteria"
        '
        'sviw_Database_MyFilters
        '
        Me.sviw_Database_MyFilters.DomainChanged = False
        Me.sviw_Database_MyFilters.FilterCriteria = Nothing
        Me.sviw_Database_MyFilters.IgnoreChanges = True
        Me.sviw_Database_MyFilters.IgnoreIListServerRequests = False
        Me.sviw_Database_MyFilters.IsDataNavigatorFilter = False
        Me.sviw_Database_MyFilters.IsGridFilter = False
        Me.sviw_Database_MyFilters.LinkFields = New Braletix.Win.Data.Utils.MasterChild(-1) {}
        Me.sviw_Database_MyFilters.MasterDataSource = Nothing
        Me.sviw_Database_MyFilters.Parent = Nothing
        Me.sviw_Database_MyFilters.Position = 0
        Me.sviw_Database_MyFilters.RecordSource.DisableAutoLoad = False
        Me.sviw_Database_MyFilters.RecordSource.DistinctRows = False
        Me.sviw_Database_MyFilters.RecordSource.FilterString = ""
        Me.sviw_Database_MyFilters.RecordSource.IgnoreDesignTimeMaxRecords = False
        Me.sviw_Database_MyFilters.RecordSource.InitMode = False
        Me.sviw_Database_MyFilters.RecordSource.MasterChildCriteria = CType(resources.GetObject("resource.MasterChildCriteria"), System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, Object)))
        Me.sviw_Database_MyFilters.RecordSource.MaxRecords = 0
        Me.sviw_Database_MyFilters.RecordSource.OrderByColumns.Add(CType(resources.GetObject("resource.OrderByColumns"), Braletix.Common.Data.Columns.afOrderByColumn))
        Me.sviw_Database_MyFilters.RecordSource.OrderByColumns.Add(CType(resources.GetObject("resource.OrderByColumns1"), Braletix.Common.Data.Columns.afOrderByColumn))
        Me.sviw_Database_MyFilters.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Database_MyFilters.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns1"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Database_MyFilters.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns2"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Database_MyFilters.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns3"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Database_MyFilters.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns4"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Database_MyFilters.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns5"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Database_MyFilters.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns6"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Database_MyFilters.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns7"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Database_MyFilters.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns8"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Database_MyFilters.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns9"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Database_MyFilters.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns10"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Database_MyFilters.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns11"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Database_MyFilters.RecordSource.UniqueTable = "sviw_Database_MyFilters"
        Me.sviw_Database_MyFilters.RecordSource.ViewName = "sviw_Database_MyFilters"
        Me.sviw_Database_MyFilters.RecordSource.WhereClause = ""
        Me.sviw_Database_MyFilters.RecordSourceXML = resources.GetString("sviw_Database_MyFilters.RecordSourceXML")
        Me.sviw_Database_MyFilters.TabPage = Nothing
        '
        'PanelControl5
        '
        Me.PanelControl5.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PanelControl5.Controls.Add(Me.cLblSavedFilters)
        Me.PanelControl5.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControl5.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl5.Name = "PanelControl5"
        Me.PanelControl5.Size = New System.Drawing.Size(290, 21)
        Me.PanelControl5.TabIndex = 10
        '
        'cLblSavedFilters
        '
        Me.cLblSavedFilters.Location = New System.Drawing.Point(4, 4)
        Me.cLblSavedFilters.Name = "cLblSavedFilters"
        Me.cLblSavedFilters.Size = New System.Drawing.Size(66, 13)
        Me.cLblSavedFilters.TabIndex = 9
        Me.cLblSavedFilters.Text = "Saved Filters:"
        '
        'PanelControl4
        '
        Me.PanelControl4.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PanelControl4.Controls.Add(Me.cCheck)
        Me.PanelControl4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelControl4.Location = New System.Drawing.Point(0, 467)
        Me.PanelControl4.Name = "PanelControl4"
        Me.PanelControl4.Size = New System.Drawing.Size(290, 19)
        Me.PanelControl4.TabIndex = 9
        '
        'cCheck
        '
        Me.cCheck.Enabled = False
        Me.cCheck.Location = New System.Drawing.Point(4, 1)
        Me.cCheck.Name = "cCheck"
        Me.cCheck.Properties.Caption = "Available in All Domains"
        Me.cCheck.Size = New System.Drawing.Size(167, 19)
        Me.cCheck.TabIndex = 10
        '
        'PanelControl2
        '
        Me.PanelControl2.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PanelControl2.Controls.Add(Me.cEdit)
        Me.PanelControl2.Controls.Add(Me.cSharing)
        Me.PanelControl2.Controls.Add(Me.cSaveAs)
        Me.PanelControl2.Controls.Add(Me.cSave)
        Me.PanelControl2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelControl2.Location = New System.Drawing.Point(0, 486)
        Me.PanelControl2.Name = "PanelControl2"
        Me.PanelControl2.Size = New System.Drawing.Size(290, 29)
        Me.PanelControl2.TabIndex = 4
        '
        'cEdit
        '
        Me.cEdit.Location = New System.Drawing.Point(213, 3)
        Me.cEdit.Name = "cEdit"
        Me.cEdit.Size = New System.Drawing.Size(63, 23)
        Me.cEdit.TabIndex = 5
        Me.cEdit.Text = "Edit"
        '
        'cSharing
        '
        Me.cSharing.Location = New System.Drawing.Point(6, 3)
        Me.cSharing.Name = "cSharing"
        Me.cSharing.Size = New System.Drawing.Size(63, 23)
        Me.cSharing.TabIndex = 4
        Me.cSharing.Text = "Sharing..."
        '
        'cSaveAs
        '
        Me.cSaveAs.Location = New System.Drawing.Point(75, 3)
        Me.cSaveAs.Name = "cSaveAs"
        Me.cSaveAs.Size = New System.Drawing.Size(63, 23)
        Me.cSaveAs.TabIndex = 3
        Me.cSaveAs.Text = "Save As..."
        '
        'cSave
        '
        Me.cSave.Location = New System.Drawing.Point(144, 3)
        Me.cSave.Name = "cSave"
        Me.cSave.Size = New System.Drawing.Size(63, 23)
        Me.cSave.TabIndex = 2
        Me.cSave.Text = "Save"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cTabControl)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(542, 327)
        Me.Panel1.TabIndex = 3
        '
        'cTabControl
        '
        Me.cTabControl.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.cTabControl.Appearance.Options.UseBackColor = True
        Me.cTabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cTabControl.Location = New System.Drawing.Point(0, 0)
        Me.cTabControl.Margin = New System.Windows.Forms.Padding(0)
        Me.cTabControl.Name = "cTabControl"
        Me.cTabControl.SelectedTabPage = Me.cTabPageFilterBuilder
        Me.cTabControl.Size = New System.Drawing.Size(542, 327)
        Me.cTabControl.TabIndex = 1
        Me.cTabControl.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.cTabPageFilterBuilder, Me.cTabPageAdvanced})
        '
        'cTabPageFilterBuilder
        '
        Me.cTabPageFilterBuilder.Controls.Add(Me.cFilterControl)
        Me.cTabPageFilterBuilder.Controls.Add(Me.cPanelParameter)
        Me.cTabPageFilterBuilder.Margin = New System.Windows.Forms.Padding(0)
        Me.cTabPageFilterBuilder.Name = "cTabPageFilterBuilder"
        Me.cTabPageFilterBuilder.Size = New System.Drawing.Size(535, 298)
        Me.cTabPageFilterBuilder.Text = "Filter Builder"
        '
        'cFilterControl
        '
        Me.cFilterControl.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.cFilterControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cFilterControl.Location = New System.Drawing.Point(0, 89)
        Me.cFilterControl.Margin = New System.Windows.Forms.Padding(0)
        Me.cFilterControl.Name = "cFilterControl"
        Me.cFilterControl.Size = New System.Drawing.Size(535, 209)
        Me.cFilterControl.TabIndex = 0
        Me.cFilterControl.Text = "FilterControl1"
        '
        'cPanelParameter
        '
        Me.cPanelParameter.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.cPanelParameter.Controls.Add(Me.cTableLayoutPanel)
        Me.cPanelParameter.Dock = System.Windows.Forms.DockStyle.Top
        Me.cPanelParameter.Location = New System.Drawing.Point(0, 0)
        Me.cPanelParameter.Name = "cPanelParameter"
        Me.cPanelParameter.Size = New System.Drawing.Size(535, 89)
        Me.cPanelParameter.TabIndex = 1
        Me.cPanelParameter.Visible = False
        '
        'cTableLayoutPanel
        '
        Me.cTableLayoutPanel.ColumnCount = 2
        Me.cTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.cTableLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.cTableLayoutPanel.Controls.Add(Me.LabelControl1, 1, 0)
        Me.cTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cTableLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.cTableLayoutPanel.Name = "cTableLayoutPanel"
        Me.cTableLayoutPanel.Padding = New System.Windows.Forms.Padding(10, 0, 10, 10)
        Me.cTableLayoutPanel.RowCount = 1
        Me.cTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 297.0!))
        Me.cTableLayoutPanel.Size = New System.Drawing.Size(535, 89)
        Me.cTableLayoutPanel.TabIndex = 4
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(13, 3)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(66, 13)
        Me.LabelControl1.TabIndex = 0
        Me.LabelControl1.Text = "LabelControl1"
        Me.LabelControl1.Visible = False
        '
        'cTabPageAdvanced
        '
        Me.cTabPageAdvanced.Controls.Add(Me.cFilterString)
        Me.cTabPageAdvanced.Margin = New System.Windows.Forms.Padding(0)
        Me.cTabPageAdvanced.Name = "cTabPageAdvanced"
        Me.cTabPageAdvanced.Size = New System.Drawing.Size(535, 298)
        Me.cTabPageAdvanced.Text = "Advanced"
        '
        'cFilterString
        '
        Me.cFilterString.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cFilterString.Location = New System.Drawing.Point(0, 0)
        Me.cFilterString.Margin = New System.Windows.Forms.Padding(0)
        Me.cFilterString.Name = "cFilterString"
        Me.cFilterString.Size = New System.Drawing.Size(535, 298)
        Me.cFilterString.TabIndex = 0
        '
        'cHeaderPanel
        '
        Me.cHeaderPanel.Controls.Add(Me.cHideFilterString)
        Me.cHeaderPanel.Controls.Add(Me.cOptionalHeaderText)
        Me.cHeaderPanel.Controls.Add(Me.cOptionalHeaderTextLabel)
        Me.cHeaderPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.cHeaderPanel.Location = New System.Drawing.Point(0, 327)
        Me.cHeaderPanel.Name = "cHeaderPanel"
        Me.cHeaderPanel.Size = New System.Drawing.Size(542, 61)
        Me.cHeaderPanel.TabIndex = 4
        '
        'cHideFilterString
        '
        Me.cHideFilterString.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cHideFilterString.Location = New System.Drawing.Point(348, 2)
        Me.cHideFilterString.Name = "cHideFilterString"
        Me.cHideFilterString.Properties.Caption = "Do not show filter criteria in header"
        Me.cHideFilterString.Size = New System.Drawing.Size(190, 19)
        Me.cHideFilterString.TabIndex = 11
        '
        'cOptionalHeaderText
        '
        Me.cOptionalHeaderText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cOptionalHeaderText.Location = New System.Drawing.Point(1, 22)
        Me.cOptionalHeaderText.Name = "cOptionalHeaderText"
        Me.cOptionalHeaderText.Properties.MaxLength = 500
        Me.cOptionalHeaderText.Size = New System.Drawing.Size(541, 31)
        Me.cOptionalHeaderText.TabIndex = 1
        '
        'cOptionalHeaderTextLabel
        '
        Me.cOptionalHeaderTextLabel.Location = New System.Drawing.Point(3, 5)
        Me.cOptionalHeaderTextLabel.Name = "cOptionalHeaderTextLabel"
        Me.cOptionalHeaderTextLabel.Size = New System.Drawing.Size(212, 13)
        Me.cOptionalHeaderTextLabel.TabIndex = 0
        Me.cOptionalHeaderTextLabel.Text = "Optional header text (on top of each page):"
        '
        'cCommentsPanel
        '
        Me.cCommentsPanel.Controls.Add(Me.cOptionalComment)
        Me.cCommentsPanel.Controls.Add(Me.cOptionalCommentLabel)
        Me.cCommentsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.cCommentsPanel.Location = New System.Drawing.Point(0, 388)
        Me.cCommentsPanel.Name = "cCommentsPanel"
        Me.cCommentsPanel.Size = New System.Drawing.Size(542, 127)
        Me.cCommentsPanel.TabIndex = 2
        '
        'cOptionalComment
        '
        Me.cOptionalComment.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cOptionalComment.Location = New System.Drawing.Point(1, 23)
        Me.cOptionalComment.Name = "cOptionalComment"
        Me.cOptionalComment.Properties.MaxLength = 500
        Me.cOptionalComment.Size = New System.Drawing.Size(541, 101)
        Me.cOptionalComment.TabIndex = 3
        '
        'cOptionalCommentLabel
        '
        Me.cOptionalCommentLabel.Location = New System.Drawing.Point(3, 6)
        Me.cOptionalCommentLabel.Name = "cOptionalCommentLabel"
        Me.cOptionalCommentLabel.Size = New System.Drawing.Size(216, 13)
        Me.cOptionalCommentLabel.TabIndex = 2
        Me.cOptionalCommentLabel.Text = "Optional comment (at the end of the report):"
        '
        'afFilterBuilder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.PanelControl3)
        Me.Name = "afFilterBuilder"
        Me.Size = New System.Drawing.Size(836, 515)
        CType(Me.PanelControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl3.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.cSavedFilters, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sviw_Database_MyFilters, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl5.ResumeLayout(False)
        Me.PanelControl5.PerformLayout()
        CType(Me.PanelControl4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl4.ResumeLayout(False)
        CType(Me.cCheck.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.cTabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cTabControl.ResumeLayout(False)
        Me.cTabPageFilterBuilder.ResumeLayout(False)
        CType(Me.cPanelParameter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cPanelParameter.ResumeLayout(False)
        Me.cTableLayoutPanel.ResumeLayout(False)
        Me.cTableLayoutPanel.PerformLayout()
        Me.cTabPageAdvanced.ResumeLayout(False)
        CType(Me.cFilterString.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cHeaderPanel.ResumeLayout(False)
        Me.cHeaderPanel.PerformLayout()
        CType(Me.cHideFilterString.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cOptionalHeaderText.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cCommentsPanel.ResumeLayout(False)
        Me.cCommentsPanel.PerformLayout()
        CType(Me.cOptionalComment.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents sviw_Database_MyFilters As Braletix.Win.Data.afDataObject
    Friend WithEvents PanelControl3 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents PanelControl2 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cSharing As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cSaveAs As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents cEdit As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Public WithEvents cSavedFilters As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents PanelControl4 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents PanelControl5 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cLblSavedFilters As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cCheck As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cCommentsPanel As System.Windows.Forms.Panel
    Friend WithEvents cOptionalComment As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents cOptionalCommentLabel As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cOptionalHeaderText As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents cOptionalHeaderTextLabel As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cTabControl As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents cTabPageFilterBuilder As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents cFilterControl As DevExpress.XtraEditors.FilterControl
    Friend WithEvents cTabPageAdvanced As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents cFilterString As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cHideFilterString As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cHeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents cPanelParameter As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl

End Class
End Namespace
