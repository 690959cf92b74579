Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class afDataNavigatorControl

    'System.Windows.Forms.UserControl overrides dispose to clean up the component list.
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
	Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(afDataNavigatorControl))
	Me.cDataNavigator = New DevExpress.XtraEditors.DataNavigator
	Me.cIconsColl = New DevExpress.Utils.ImageCollection(Me.components)
	Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl
	Me.cSearch = New DevExpress.XtraEditors.TextEdit
	Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl
	Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
	Me.cFilterSQL = New DevExpress.XtraEditors.LabelControl
	Me.cCustomFilterText = New DevExpress.XtraEditors.LabelControl
	Me.PanelControl3 = New DevExpress.XtraEditors.PanelControl
	Me.PanelControl5 = New DevExpress.XtraEditors.PanelControl
	Me.cRemoveFilter = New System.Windows.Forms.PictureBox
	Me.PanelControl4 = New DevExpress.XtraEditors.PanelControl
	Me.cMySavedFilters = New DevExpress.XtraEditors.LookUpEdit
	CType(Me.cIconsColl, System.ComponentModel.ISupportInitialize).BeginInit()
	CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
	Me.PanelControl1.SuspendLayout()
	CType(Me.cSearch.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
	CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).BeginInit()
	Me.PanelControl2.SuspendLayout()
	Me.TableLayoutPanel1.SuspendLayout()
	CType(Me.PanelControl3, System.ComponentModel.ISupportInitialize).BeginInit()
	Me.PanelControl3.SuspendLayout()
	CType(Me.PanelControl5, System.ComponentModel.ISupportInitialize).BeginInit()
	Me.PanelControl5.SuspendLayout()
	CType(Me.cRemoveFilter, System.ComponentModel.ISupportInitialize).BeginInit()
	CType(Me.PanelControl4, System.ComponentModel.ISupportInitialize).BeginInit()
	Me.PanelControl4.SuspendLayout()
	CType(Me.cMySavedFilters.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
	Me.SuspendLayout()
	'
	'cDataNavigator
	'
	Me.cDataNavigator.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
	Me.cDataNavigator.Buttons.Append.Hint = "Add New"
	Me.cDataNavigator.Buttons.Append.ImageIndex = 15
	Me.cDataNavigator.Buttons.CancelEdit.ImageIndex = 7
	Me.cDataNavigator.Buttons.CancelEdit.Visible = False
	Me.cDataNavigator.Buttons.EndEdit.Hint = "Save"
	Me.cDataNavigator.Buttons.EndEdit.ImageIndex = 16
	Me.cDataNavigator.Buttons.First.ImageIndex = 1
	Me.cDataNavigator.Buttons.ImageList = Me.cIconsColl
	Me.cDataNavigator.Buttons.Last.ImageIndex = 4
	Me.cDataNavigator.Buttons.Next.ImageIndex = 2
	Me.cDataNavigator.Buttons.NextPage.Visible = False
	Me.cDataNavigator.Buttons.Prev.ImageIndex = 3
	Me.cDataNavigator.Buttons.PrevPage.Visible = False
	Me.cDataNavigator.Buttons.Remove.ImageIndex = 17
	Me.cDataNavigator.CustomButtons.AddRange(New DevExpress.XtraEditors.NavigatorCustomButton() {New DevExpress.XtraEditors.NavigatorCustomButton(-1, 0, True, True, "Set the Maximum Record Count", "SetMaxRecords"), New DevExpress.XtraEditors.NavigatorCustomButton(-1, 8, True, True, "Edit Filter", "EditFilter"), New DevExpress.XtraEditors.NavigatorCustomButton(-1, 10, True, True, "Set Sort Order", "SetSortOrder"), New DevExpress.XtraEditors.NavigatorCustomButton(-1, 18, True, True, "Reload Data", "Reload"), New DevExpress.XtraEditors.NavigatorCustomButton(-1, 20, True, True, "Record Information", "Info"), New DevExpress.XtraEditors.NavigatorCustomButton(-1, 19, True, True, "Set Default Filter", "SetDefaultFilter")})
	Me.cDataNavigator.Dock = System.Windows.Forms.DockStyle.Left
	Me.cDataNavigator.Location = New System.Drawing.Point(2, 2)
	Me.cDataNavigator.Name = "cDataNavigator"
	Me.cDataNavigator.ShowToolTips = True
	Me.cDataNavigator.Size = New System.Drawing.Size(373, 24)
	Me.cDataNavigator.TabIndex = 2
	Me.cDataNavigator.Text = "DataNavigator1"
	Me.cDataNavigator.TextLocation = DevExpress.XtraEditors.NavigatorButtonsTextLocation.Center
	Me.cDataNavigator.ToolTip = "Test"
	Me.cDataNavigator.ToolTipTitle = "Test"
	'
	'cIconsColl
	'
	Me.cIconsColl.ImageStream = CType(resources.GetObject("cIconsColl.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
	Me.cIconsColl.Images.SetKeyName(19, "0462.ico")
	Me.cIconsColl.Images.SetKeyName(20, "0883.ico")
	'
	'PanelControl1
	'
	Me.PanelControl1.Appearance.BackColor = System.Drawing.SystemColors.Control
	Me.PanelControl1.Appearance.Options.UseBackColor = True
	Me.PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
	Me.PanelControl1.Controls.Add(Me.cSearch)
	Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Left
	Me.PanelControl1.Location = New System.Drawing.Point(375, 2)
	Me.PanelControl1.Margin = New System.Windows.Forms.Padding(1)
	Me.PanelControl1.Name = "PanelControl1"
	Me.PanelControl1.Padding = New System.Windows.Forms.Padding(2)
	Me.PanelControl1.Size = New System.Drawing.Size(106, 24)
	Me.PanelControl1.TabIndex = 18
	'
	'cSearch
	'
	Me.cSearch.Dock = System.Windows.Forms.DockStyle.Fill
	Me.cSearch.Location = New System.Drawing.Point(2, 2)
	Me.cSearch.Name = "cSearch"
	Me.cSearch.Size = New System.Drawing.Size(102, 20)
	Me.cSearch.TabIndex = 18
	Me.cSearch.TabStop = False
	'
	'PanelControl2
	'
	Me.PanelControl2.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
	Me.PanelControl2.Controls.Add(Me.TableLayoutPanel1)
	Me.PanelControl2.Dock = System.Windows.Forms.DockStyle.Fill
	Me.PanelControl2.Location = New System.Drawing.Point(609, 2)
	Me.PanelControl2.Margin = New System.Windows.Forms.Padding(0, 1, 1, 1)
	Me.PanelControl2.Name = "PanelControl2"
	Me.PanelControl2.Padding = New System.Windows.Forms.Padding(0, 2, 2, 2)
	Me.PanelControl2.Size = New System.Drawing.Size(105, 24)
	Me.PanelControl2.TabIndex = 19
	'
	'TableLayoutPanel1
	'
	Me.TableLayoutPanel1.ColumnCount = 2
	Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
	Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
	Me.TableLayoutPanel1.Controls.Add(Me.cFilterSQL, 0, 0)
	Me.TableLayoutPanel1.Controls.Add(Me.cCustomFilterText, 1, 0)
	Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
	Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 2)
	Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
	Me.TableLayoutPanel1.RowCount = 1
	Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
	Me.TableLayoutPanel1.Size = New System.Drawing.Size(103, 20)
	Me.TableLayoutPanel1.TabIndex = 21
	'
	'cFilterSQL
	'
	Me.cFilterSQL.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
	Me.cFilterSQL.Dock = System.Windows.Forms.DockStyle.Fill
	Me.cFilterSQL.Location = New System.Drawing.Point(3, 3)
	Me.cFilterSQL.Name = "cFilterSQL"
	Me.cFilterSQL.Padding = New System.Windows.Forms.Padding(5, 0, 0, 0)
	Me.cFilterSQL.Size = New System.Drawing.Size(91, 14)
	Me.cFilterSQL.TabIndex = 20
	'
	'cCustomFilterText
	'
	Me.cCustomFilterText.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
	Me.cCustomFilterText.Dock = System.Windows.Forms.DockStyle.Fill
	Me.cCustomFilterText.Location = New System.Drawing.Point(100, 3)
	Me.cCustomFilterText.Name = "cCustomFilterText"
	Me.cCustomFilterText.Size = New System.Drawing.Size(0, 13)
	Me.cCustomFilterText.TabIndex = 21
	'
	'PanelControl3
	'
	Me.PanelControl3.Controls.Add(Me.PanelControl2)
	Me.PanelControl3.Controls.Add(Me.PanelControl5)
	Me.PanelControl3.Controls.Add(Me.PanelControl4)
	Me.PanelControl3.Controls.Add(Me.PanelControl1)
	Me.PanelControl3.Controls.Add(Me.cDataNavigator)
	Me.PanelControl3.Dock = System.Windows.Forms.DockStyle.Fill
	Me.PanelControl3.Location = New System.Drawing.Point(0, 0)
	Me.PanelControl3.Margin = New System.Windows.Forms.Padding(1)
	Me.PanelControl3.Name = "PanelControl3"
	Me.PanelControl3.Size = New System.Drawing.Size(716, 28)
	Me.PanelControl3.TabIndex = 20
	'
	'PanelControl5
	'
	Me.PanelControl5.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
	Me.PanelControl5.Controls.Add(Me.cRemoveFilter)
	Me.PanelControl5.Dock = System.Windows.Forms.DockStyle.Left
	Me.PanelControl5.Location = New System.Drawing.Point(587, 2)
	Me.PanelControl5.Margin = New System.Windows.Forms.Padding(3, 2, 0, 1)
	Me.PanelControl5.Name = "PanelControl5"
	Me.PanelControl5.Padding = New System.Windows.Forms.Padding(2, 2, 0, 2)
	Me.PanelControl5.Size = New System.Drawing.Size(22, 24)
	Me.PanelControl5.TabIndex = 2
	'
	'cRemoveFilter
	'
	Me.cRemoveFilter.Dock = System.Windows.Forms.DockStyle.Fill
	Me.cRemoveFilter.Image = Global.Braletix.Win.My.Resources.Resources.RemoveFilter2
	Me.cRemoveFilter.Location = New System.Drawing.Point(2, 2)
	Me.cRemoveFilter.Margin = New System.Windows.Forms.Padding(5, 4, 3, 3)
	Me.cRemoveFilter.Name = "cRemoveFilter"
	Me.cRemoveFilter.Padding = New System.Windows.Forms.Padding(2, 2, 0, 0)
	Me.cRemoveFilter.Size = New System.Drawing.Size(20, 20)
	Me.cRemoveFilter.TabIndex = 0
	Me.cRemoveFilter.TabStop = False
	Me.cRemoveFilter.Visible = False
	'
	'PanelControl4
	'
	Me.PanelControl4.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
	Me.PanelControl4.Controls.Add(Me.cMySavedFilters)
	Me.PanelControl4.Dock = System.Windows.Forms.DockStyle.Left
	Me.PanelControl4.Location = New System.Drawing.Point(481, 2)
	Me.PanelControl4.Margin = New System.Windows.Forms.Padding(1)
	Me.PanelControl4.Name = "PanelControl4"
	Me.PanelControl4.Padding = New System.Windows.Forms.Padding(2)
	Me.PanelControl4.Size = New System.Drawing.Size(106, 24)
	Me.PanelControl4.TabIndex = 21
	'
	'cMySavedFilters
	'
	Me.cMySavedFilters.Dock = System.Windows.Forms.DockStyle.Fill
	Me.cMySavedFilters.Location = New System.Drawing.Point(2, 2)
	Me.cMySavedFilters.Name = "cMySavedFilters"
	Me.cMySavedFilters.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
	Me.cMySavedFilters.Properties.DisplayMember = "FilterName"
	Me.cMySavedFilters.Properties.NullText = ""
	Me.cMySavedFilters.Properties.NullValuePrompt = "Filters"
	Me.cMySavedFilters.Properties.ShowHeader = False
	Me.cMySavedFilters.Properties.ValueMember = "FilterName"
	Me.cMySavedFilters.Size = New System.Drawing.Size(102, 20)
	Me.cMySavedFilters.TabIndex = 1
	Me.cMySavedFilters.TabStop = False
	'
	'afDataNavigatorControl
	'
	Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
	Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
	Me.Controls.Add(Me.PanelControl3)
	Me.Name = "afDataNavigatorControl"
	Me.Size = New System.Drawing.Size(716, 28)
	CType(Me.cIconsColl, System.ComponentModel.ISupportInitialize).EndInit()
	CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
	Me.PanelControl1.ResumeLayout(False)
	CType(Me.cSearch.Properties, System.ComponentModel.ISupportInitialize).EndInit()
	CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).EndInit()
	Me.PanelControl2.ResumeLayout(False)
	Me.TableLayoutPanel1.ResumeLayout(False)
	Me.TableLayoutPanel1.PerformLayout()
	CType(Me.PanelControl3, System.ComponentModel.ISupportInitialize).EndInit()
	Me.PanelControl3.ResumeLayout(False)
	CType(Me.PanelControl5, System.ComponentModel.ISupportInitialize).EndInit()
	Me.PanelControl5.ResumeLayout(False)
	CType(Me.cRemoveFilter, System.ComponentModel.ISupportInitialize).EndInit()
	CType(Me.PanelControl4, System.ComponentModel.ISupportInitialize).EndInit()
	Me.PanelControl4.ResumeLayout(False)
	CType(Me.cMySavedFilters.Properties, System.ComponentModel.ISupportInitialize).EndInit()
	Me.ResumeLayout(False)

End Sub
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents PanelControl2 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents PanelControl3 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cFilterSQL As DevExpress.XtraEditors.LabelControl
    Protected Friend WithEvents cIcons1 As System.Windows.Forms.ImageList
    Protected Friend WithEvents cIcons As System.Windows.Forms.ImageList
    Protected Friend WithEvents cIconCollection_II1 As System.Windows.Forms.ImageList
    Protected Friend WithEvents cIconCollection_II As System.Windows.Forms.ImageList
    Friend WithEvents cIconsColl As DevExpress.Utils.ImageCollection
    Friend WithEvents PanelControl4 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cMySavedFilters As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents PanelControl5 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cRemoveFilter As System.Windows.Forms.PictureBox
    Public WithEvents cDataNavigator As DevExpress.XtraEditors.DataNavigator
    Public WithEvents cSearch As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Public WithEvents cCustomFilterText As DevExpress.XtraEditors.LabelControl

End Class
End Namespace
