Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class afDataFormWithNavGrid
    Inherits Braletix.Win.Forms.afDataForm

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
        Me.SplitContainer = New System.Windows.Forms.SplitContainer
        Me.NavSplitContainer = New DevExpress.XtraEditors.SplitContainerControl
        Me.NavGrid = New Braletix.Win.Controls.afGrid
        Me.NavGridView = New Braletix.Win.Controls.Utils.afGrid.afGridView
        Me.NavTreeList = New DevExpress.XtraTreeList.TreeList
        Me.TreeListColumn1 = New DevExpress.XtraTreeList.Columns.TreeListColumn
        Me.TreeListColumn2 = New DevExpress.XtraTreeList.Columns.TreeListColumn
        Me.NavPanelFilterByTree = New DevExpress.XtraEditors.PanelControl
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl
        CType(Me.BarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer.Panel2.SuspendLayout()
        Me.SplitContainer.SuspendLayout()
        CType(Me.NavSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavSplitContainer.SuspendLayout()
        CType(Me.NavGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NavGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NavTreeList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NavPanelFilterByTree, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavPanelFilterByTree.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataNavigator
        '
        Me.DataNavigator.Location = New System.Drawing.Point(0, 650)
        Me.DataNavigator.Size = New System.Drawing.Size(1101, 28)
        '
        'BarManager
        '
        Me.BarManager.MaxItemId = 1
        '
        'ToolBar
        '
        Me.ToolBar.OptionsBar.AllowRename = True
        '
        'MainBar
        '
        Me.MainBar.OptionsBar.MultiLine = True
        Me.MainBar.OptionsBar.UseWholeRow = True
        '
        'SplitContainer
        '
        Me.SplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer.Location = New System.Drawing.Point(0, 49)
        Me.SplitContainer.Name = "SplitContainer"
        '
        'SplitContainer.Panel2
        '
        Me.SplitContainer.Panel2.Controls.Add(Me.NavSplitContainer)
        Me.SplitContainer.Size = New System.Drawing.Size(1101, 601)
        Me.SplitContainer.SplitterDistance = 924
        Me.SplitContainer.TabIndex = 7
        '
        'NavSplitContainer
        '
        Me.NavSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NavSplitContainer.Horizontal = False
        Me.NavSplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.NavSplitContainer.Name = "NavSplitContainer"
        '
        'NavSplitContainer.Panel1
        '
        Me.NavSplitContainer.Panel1.Controls.Add(Me.NavGrid)
        Me.NavSplitContainer.Panel1.Text = "Panel1"
        '
        'NavSplitContainer.Panel2
        '
        Me.NavSplitContainer.Panel2.Controls.Add(Me.NavTreeList)
        Me.NavSplitContainer.Panel2.Controls.Add(Me.NavPanelFilterByTree)
        Me.NavSplitContainer.Panel2.Text = "Panel2"
        Me.NavSplitContainer.Size = New System.Drawing.Size(173, 601)
        Me.NavSplitContainer.SplitterPosition = 455
        Me.NavSplitContainer.TabIndex = 0
        Me.NavSplitContainer.Text = "SplitContainerControl1"
        '
        'NavGrid
        '
        Me.NavGrid.afGridBarManager = Me.BarManager
        Me.NavGrid.AllowIncrementalSearch = False
        Me.NavGrid.ColumnFilterBehaviour = Braletix.Win.Controls.Utils.afGrid.afGridColumnFilterBehaviour.Contains
        Me.NavGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NavGrid.Location = New System.Drawing.Point(0, 0)
        Me.NavGrid.MainView = Me.NavGridView
        Me.NavGrid.MenuManager = Me.BarManager
        Me.NavGrid.Name = "NavGrid"
        Me.NavGrid.Size = New System.Drawing.Size(173, 455)
        Me.NavGrid.TabIndex = 7
        Me.NavGrid.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.NavGridView})
        '
        'NavGridView
        '
        Me.NavGridView.afContextMenu = Nothing
        Me.NavGridView.GridControl = Me.NavGrid
        Me.NavGridView.Name = "NavGridView"
        Me.NavGridView.OptionsBehavior.AllowIncrementalSearch = True
        Me.NavGridView.OptionsBehavior.Editable = False
        Me.NavGridView.OptionsCustomization.AllowGroup = False
        Me.NavGridView.OptionsLayout.StoreDataSettings = False
        Me.NavGridView.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.NavGridView.OptionsView.ShowAutoFilterRow = True
        Me.NavGridView.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        Me.NavGridView.OptionsView.ShowGroupPanel = False
        Me.NavGridView.SelectedRow = 0
        '
        'NavTreeList
        '
        Me.NavTreeList.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.TreeListColumn1, Me.TreeListColumn2})
        Me.NavTreeList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NavTreeList.Location = New System.Drawing.Point(0, 21)
        Me.NavTreeList.Name = "NavTreeList"
        Me.NavTreeList.OptionsBehavior.Editable = False
        Me.NavTreeList.OptionsSelection.InvertSelection = True
        Me.NavTreeList.OptionsView.ShowColumns = False
        Me.NavTreeList.OptionsView.ShowHorzLines = False
        Me.NavTreeList.OptionsView.ShowIndicator = False
        Me.NavTreeList.OptionsView.ShowVertLines = False
        Me.NavTreeList.Size = New System.Drawing.Size(173, 119)
        Me.NavTreeList.TabIndex = 0
        '
        'TreeListColumn1
        '
        Me.TreeListColumn1.Caption = "TreeListColumn1"
        Me.TreeListColumn1.FieldName = "DisplayMember"
        Me.TreeListColumn1.Name = "TreeListColumn1"
        Me.TreeListColumn1.Visible = True
        Me.TreeListColumn1.VisibleIndex = 0
        '
        'TreeListColumn2
        '
        Me.TreeListColumn2.Caption = "TreeListColumn2"
        Me.TreeListColumn2.FieldName = "ValueMember"
        Me.TreeListColumn2.Name = "TreeListColumn2"
        '
        'NavPanelFilterByTree
        '
        Me.NavPanelFilterByTree.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.NavPanelFilterByTree.Controls.Add(Me.LabelControl1)
        Me.NavPanelFilterByTree.Dock = System.Windows.Forms.DockStyle.Top
        Me.NavPanelFilterByTree.Location = New System.Drawing.Point(0, 0)
        Me.NavPanelFilterByTree.Name = "NavPanelFilterByTree"
        Me.NavPanelFilterByTree.Size = New System.Drawing.Size(173, 21)
        Me.NavPanelFilterByTree.TabIndex = 1
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(4, 4)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(39, 13)
        Me.LabelControl1.TabIndex = 0
        Me.LabelControl1.Text = "Filter By"
        '
        'afDataFormWithNavGrid
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1101, 678)
        Me.Controls.Add(Me.SplitContainer)
        Me.KeyPreview = True
        Me.Name = "afDataFormWithNavGrid"
        Me.Text = "afDataFormWithNavGrid"
        Me.Controls.SetChildIndex(Me.barDockControlTop, 0)
        Me.Controls.SetChildIndex(Me.barDockControlBottom, 0)
        Me.Controls.SetChildIndex(Me.barDockControlRight, 0)
        Me.Controls.SetChildIndex(Me.barDockControlLeft, 0)
        Me.Controls.SetChildIndex(Me.DataNavigator, 0)
        Me.Controls.SetChildIndex(Me.SplitContainer, 0)
        CType(Me.BarManager, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer.Panel2.ResumeLayout(False)
        Me.SplitContainer.ResumeLayout(False)
        CType(Me.NavSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavSplitContainer.ResumeLayout(False)
        CType(Me.NavGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NavGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NavTreeList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NavPanelFilterByTree, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavPanelFilterByTree.ResumeLayout(False)
        Me.NavPanelFilterByTree.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Protected Friend WithEvents SplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents NavSplitContainer As DevExpress.XtraEditors.SplitContainerControl
    Protected Friend WithEvents NavGrid As Braletix.Win.Controls.afGrid
    Protected Friend WithEvents NavGridView As Braletix.Win.Controls.Utils.afGrid.afGridView
    Friend WithEvents NavTreeList As DevExpress.XtraTreeList.TreeList
    Friend WithEvents TreeListColumn1 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents TreeListColumn2 As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents NavPanelFilterByTree As DevExpress.XtraEditors.PanelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
End Class
End Namespace
