<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoadedAssemblies
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.cRefresh = New DevExpress.XtraEditors.SimpleButton
        Me.cAssemblyGrid = New DevExpress.XtraGrid.GridControl
        Me.cAssemblyGridView = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn
        Me.cMenu = New DevExpress.XtraBars.PopupMenu(Me.components)
        Me.cExcel = New DevExpress.XtraBars.BarButtonItem
        Me.cPDF = New DevExpress.XtraBars.BarButtonItem
        Me.cHTML = New DevExpress.XtraBars.BarButtonItem
        Me.cMHT = New DevExpress.XtraBars.BarButtonItem
        Me.cTXT = New DevExpress.XtraBars.BarButtonItem
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl
        CType(Me.cAssemblyGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cAssemblyGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cRefresh
        '
        Me.cRefresh.Location = New System.Drawing.Point(12, 12)
        Me.cRefresh.Name = "cRefresh"
        Me.cRefresh.Size = New System.Drawing.Size(75, 23)
        Me.cRefresh.TabIndex = 2
        Me.cRefresh.Text = "Refresh"
        '
        'cAssemblyGrid
        '
        Me.cAssemblyGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cAssemblyGrid.Location = New System.Drawing.Point(12, 52)
        Me.cAssemblyGrid.MainView = Me.cAssemblyGridView
        Me.cAssemblyGrid.Name = "cAssemblyGrid"
        Me.cAssemblyGrid.Size = New System.Drawing.Size(574, 450)
        Me.cAssemblyGrid.TabIndex = 3
        Me.cAssemblyGrid.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.cAssemblyGridView})
        '
        'cAssemblyGridView
        '
        Me.cAssemblyGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1, Me.GridColumn2})
        Me.cAssemblyGridView.GridControl = Me.cAssemblyGrid
        Me.cAssemblyGridView.GroupCount = 1
        Me.cAssemblyGridView.Name = "cAssemblyGridView"
        Me.cAssemblyGridView.OptionsBehavior.Editable = False
        Me.cAssemblyGridView.OptionsMenu.EnableColumnMenu = False
        Me.cAssemblyGridView.OptionsMenu.EnableFooterMenu = False
        Me.cAssemblyGridView.OptionsMenu.EnableGroupPanelMenu = False
        Me.cAssemblyGridView.OptionsView.ShowColumnHeaders = False
        Me.cAssemblyGridView.OptionsView.ShowGroupPanel = False
        Me.cAssemblyGridView.OptionsView.ShowIndicator = False
        Me.cAssemblyGridView.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.GridColumn1, DevExpress.Data.ColumnSortOrder.Ascending)})
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = " "
        Me.GridColumn1.FieldName = "Type"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 0
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = "Assembly"
        Me.GridColumn2.FieldName = "Assembly"
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 0
        '
        'cMenu
        '
        Me.cMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.cExcel), New DevExpress.XtraBars.LinkPersistInfo(Me.cPDF), New DevExpress.XtraBars.LinkPersistInfo(Me.cHTML), New DevExpress.XtraBars.LinkPersistInfo(Me.cMHT), New DevExpress.XtraBars.LinkPersistInfo(Me.cTXT)})
        Me.cMenu.Manager = Me.BarManager1
        Me.cMenu.Name = "cMenu"
        '
        'cExcel
        '
        Me.cExcel.Caption = "Export to Excel"
        Me.cExcel.Id = 0
        Me.cExcel.Name = "cExcel"
        '
        'cPDF
        '
        Me.cPDF.Caption = "Export to PDF"
        Me.cPDF.Id = 1
        Me.cPDF.Name = "cPDF"
        '
        'cHTML
        '
        Me.cHTML.Caption = "Export to HTML"
        Me.cHTML.Id = 2
        Me.cHTML.Name = "cHTML"
        '
        'cMHT
        '
        Me.cMHT.Caption = "Export to MHT"
        Me.cMHT.Id = 3
        Me.cMHT.Name = "cMHT"
        '
        'cTXT
        '
        Me.cTXT.Caption = "Export to TXT"
        Me.cTXT.Id = 4
        Me.cTXT.Name = "cTXT"
        '
        'BarManager1
        '
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.cExcel, Me.cPDF, Me.cHTML, Me.cMHT, Me.cTXT})
        Me.BarManager1.MaxItemId = 5
        '
        'LoadedAssemblies
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(598, 514)
        Me.Controls.Add(Me.cAssemblyGrid)
        Me.Controls.Add(Me.cRefresh)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Name = "LoadedAssemblies"
        Me.Text = "Loaded Assemblies"
        CType(Me.cAssemblyGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cAssemblyGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cRefresh As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cAssemblyGrid As DevExpress.XtraGrid.GridControl
    Friend WithEvents cAssemblyGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents cMenu As DevExpress.XtraBars.PopupMenu
    Friend WithEvents cExcel As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cPDF As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cHTML As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cMHT As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cTXT As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
End Class
