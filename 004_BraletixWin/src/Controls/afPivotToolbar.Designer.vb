Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class afPivotToolbar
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(afPivotToolbar))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.cLookupLayouts = New Braletix.Win.Controls.afGridLookupEdit()
        Me.sviw_WinClient_PivotsLayouts = New Braletix.Win.Data.afDataObject(Me.components)
        Me.cHyperLinkDelete = New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
        Me.cHyperLinkShare = New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
        Me.cHyperLinkEdit = New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
        Me.AfGridLookupEdit1View = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.colName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colShare = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colDelete = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colEdit = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.cButtonSaveLayoutAs = New DevExpress.XtraEditors.SimpleButton()
        Me.AfImageCollection1 = New Braletix.Win.Controls.afImageCollection()
        Me.cButtonSaveLayout = New DevExpress.XtraEditors.SimpleButton()
        Me.Panel1.SuspendLayout()
        CType(Me.cLookupLayouts.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sviw_WinClient_PivotsLayouts, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cHyperLinkDelete, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cHyperLinkShare, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cHyperLinkEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AfGridLookupEdit1View, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AfImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cLookupLayouts)
        Me.Panel1.Controls.Add(Me.cButtonSaveLayoutAs)
        Me.Panel1.Controls.Add(Me.cButtonSaveLayout)
        Me.Panel1.Controls.Add(Me.LabelControl1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(991, 34)
        Me.Panel1.TabIndex = 0
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(26, 10)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(30, 13)
        Me.LabelControl1.TabIndex = 1
        Me.LabelControl1.Text = "Show:"
        '
        'cLookupLayouts
        '
        Me.cLookupLayouts.Location = New System.Drawing.Point(62, 7)
        Me.cLookupLayouts.Name = "cLookupLayouts"
        Me.cLookupLayouts.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.DropDown)})
        Me.cLookupLayouts.Properties.DataSource = Me.sviw_WinClient_PivotsLayouts
        Me.cLookupLayouts.Properties.DisplayMember = "Name"
        Me.cLookupLayouts.Properties.NullText = ""
        Me.cLookupLayouts.Properties.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.cHyperLinkDelete, Me.cHyperLinkShare, Me.cHyperLinkEdit})
        Me.cLookupLayouts.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard
        Me.cLookupLayouts.Properties.ValueMember = "Name"
        Me.cLookupLayouts.Properties.View = Me.AfGridLookupEdit1View
        Me.cLookupLayouts.Size = New System.Drawing.Size(192, 20)
        Me.cLookupLayouts.TabIndex = 7
        '
        'sviw_WinClient_PivotsLayouts
        '
        Me.sviw_WinClient_PivotsLayouts.DomainChanged = False
        Me.sviw_WinClient_PivotsLayouts.FilterCriteria = Nothing
        Me.sviw_WinClient_PivotsLayouts.IgnoreIListServerRequests = False
        Me.sviw_WinClient_PivotsLayouts.IsDataNavigatorFilter = False
        Me.sviw_WinClient_PivotsLayouts.IsGridFilter = False
        Me.sviw_WinClient_PivotsLayouts.LinkFields = New Braletix.Win.Data.Utils.MasterChild(-1) {}
        Me.sviw_WinClient_PivotsLayouts.MasterDataSource = Nothing
        Me.sviw_WinClient_PivotsLayouts.Parent = Nothing
        Me.sviw_WinClient_PivotsLayouts.RecordSource.DisableAutoLoad = False
        Me.sviw_WinClient_PivotsLayouts.RecordSource.DistinctRows = False
        Me.sviw_WinClient_PivotsLayouts.RecordSource.FilterString = ""
        Me.sviw_WinClient_PivotsLayouts.RecordSource.IgnoreDesignTimeMaxRecords = False
        Me.sviw_WinClient_PivotsLayouts.RecordSource.InitMode = False
        Me.sviw_WinClient_PivotsLayouts.RecordSource.MasterChildCriteria = CType(resources.GetObject("resource.MasterChildCriteria"), System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, Object)))
        Me.sviw_WinClient_PivotsLayouts.RecordSource.MaxRecords = 0
        Me.sviw_WinClient_PivotsLayouts.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_WinClient_PivotsLayouts.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns1"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_WinClient_PivotsLayouts.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns2"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_WinClient_PivotsLayouts.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns3"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_WinClient_PivotsLayouts.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns4"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_WinClient_PivotsLayouts.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns5"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_WinClient_PivotsLayouts.RecordSource.UniqueTable = "sviw_WinClient_PivotsLayouts"
        Me.sviw_WinClient_PivotsLayouts.RecordSource.ViewName = "sviw_WinClient_PivotsLayouts"
        Me.sviw_WinClient_PivotsLayouts.RecordSource.WhereClause = "1=0"
        Me.sviw_WinClient_PivotsLayouts.RecordSourceXML = resources.GetString("sviw_WinClient_PivotsLayouts.RecordSourceXML")
        Me.sviw_WinClient_PivotsLayouts.TabPage = Nothing
        '
        'cHyperLinkDelete
        '
        Me.cHyperLinkDelete.AutoHeight = False
        Me.cHyperLinkDelete.Name = "cHyperLinkDelete"
        Me.cHyperLinkDelete.NullText = "delete"
        '
        'cHyperLinkShare
        '
        Me.cHyperLinkShare.AutoHeight = False
        Me.cHyperLinkShare.Name = "cHyperLinkShare"
        Me.cHyperLinkShare.NullText = "share"
        Me.cHyperLinkShare.SingleClick = True
        '
        'cHyperLinkEdit
        '
        Me.cHyperLinkEdit.AutoHeight = False
        Me.cHyperLinkEdit.Name = "cHyperLinkEdit"
        Me.cHyperLinkEdit.NullText = "edit"
        '
        'AfGridLookupEdit1View
        '
        Me.AfGridLookupEdit1View.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colName, Me.colShare, Me.colDelete, Me.colEdit})
        Me.AfGridLookupEdit1View.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus
        Me.AfGridLookupEdit1View.Name = "AfGridLookupEdit1View"
        Me.AfGridLookupEdit1View.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.AfGridLookupEdit1View.OptionsView.ShowGroupPanel = False
        Me.AfGridLookupEdit1View.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.colDelete, DevExpress.Data.ColumnSortOrder.Ascending)})
        '
        'colName
        '
        Me.colName.Caption = "Layout"
        Me.colName.FieldName = "Name"
        Me.colName.Name = "colName"
        Me.colName.Visible = True
        Me.colName.VisibleIndex = 0
        Me.colName.Width = 250
        '
        'colShare
        '
        Me.colShare.AppearanceCell.Options.UseTextOptions = True
        Me.colShare.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.colShare.Caption = " "
        Me.colShare.ColumnEdit = Me.cHyperLinkShare
        Me.colShare.FieldName = "ShareColumn"
        Me.colShare.Name = "colShare"
        Me.colShare.OptionsColumn.FixedWidth = True
        Me.colShare.Visible = True
        Me.colShare.VisibleIndex = 1
        Me.colShare.Width = 52
        '
        'colDelete
        '
        Me.colDelete.AppearanceCell.Options.UseTextOptions = True
        Me.colDelete.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.colDelete.Caption = " "
        Me.colDelete.ColumnEdit = Me.cHyperLinkDelete
        Me.colDelete.FieldName = "DeleteColumn"
        Me.colDelete.Name = "colDelete"
        Me.colDelete.OptionsColumn.FixedWidth = True
        Me.colDelete.Visible = True
        Me.colDelete.VisibleIndex = 3
        Me.colDelete.Width = 52
        '
        'colEdit
        '
        Me.colEdit.AppearanceCell.Options.UseTextOptions = True
        Me.colEdit.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.colEdit.Caption = " "
        Me.colEdit.ColumnEdit = Me.cHyperLinkEdit
        Me.colEdit.Name = "colEdit"
        Me.colEdit.OptionsColumn.FixedWidth = True
        Me.colEdit.Visible = True
        Me.colEdit.VisibleIndex = 2
        Me.colEdit.Width = 53
        '
        'cButtonSaveLayoutAs
        '
        Me.cButtonSaveLayoutAs.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.cButtonSaveLayoutAs.Appearance.Options.UseBackColor = True
        Me.cButtonSaveLayoutAs.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.cButtonSaveLayoutAs.ImageList = Me.AfImageCollection1
        Me.cButtonSaveLayoutAs.Location = New System.Drawing.Point(360, 5)
        Me.cButtonSaveLayoutAs.Name = "cButtonSaveLayoutAs"
        Me.cButtonSaveLayoutAs.Size = New System.Drawing.Size(94, 23)
        Me.cButtonSaveLayoutAs.TabIndex = 3
        Me.cButtonSaveLayoutAs.Text = "Save Layout As..."
        '
        'AfImageCollection1
        '
        Me.AfImageCollection1.ImageStream = CType(resources.GetObject("AfImageCollection1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.AfImageCollection1.Images.SetKeyName(0, "0591.ico")
        Me.AfImageCollection1.Images.SetKeyName(1, "0082.ico")
        Me.AfImageCollection1.Images.SetKeyName(2, "0461.ico")
        '
        'cButtonSaveLayout
        '
        Me.cButtonSaveLayout.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.cButtonSaveLayout.Appearance.Options.UseBackColor = True
        Me.cButtonSaveLayout.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.cButtonSaveLayout.ImageIndex = 0
        Me.cButtonSaveLayout.ImageList = Me.AfImageCollection1
        Me.cButtonSaveLayout.Location = New System.Drawing.Point(260, 5)
        Me.cButtonSaveLayout.Name = "cButtonSaveLayout"
        Me.cButtonSaveLayout.Size = New System.Drawing.Size(94, 23)
        Me.cButtonSaveLayout.TabIndex = 2
        Me.cButtonSaveLayout.Text = "Save Layout"
        '
        'afPivotToolbar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel1)
        Me.Name = "afPivotToolbar"
        Me.Size = New System.Drawing.Size(991, 34)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.cLookupLayouts.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sviw_WinClient_PivotsLayouts, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cHyperLinkDelete, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cHyperLinkShare, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cHyperLinkEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AfGridLookupEdit1View, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AfImageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cButtonSaveLayout As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents AfImageCollection1 As afImageCollection
    Friend WithEvents sviw_WinClient_PivotsLayouts As Braletix.Win.Data.afDataObject
    Friend WithEvents cButtonSaveLayoutAs As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cLookupLayouts As afGridLookupEdit
    Friend WithEvents AfGridLookupEdit1View As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents colName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colDelete As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents cHyperLinkDelete As DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
    Friend WithEvents cHyperLinkShare As DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
    Friend WithEvents colShare As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents cHyperLinkEdit As DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
    Friend WithEvents colEdit As DevExpress.XtraGrid.Columns.GridColumn

End Class
End Namespace
