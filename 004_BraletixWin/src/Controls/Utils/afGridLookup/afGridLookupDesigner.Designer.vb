Namespace Controls.Utils.afGridLookup
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class afGridLookupDesigner
    Inherits System.Windows.Forms.Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(afGridLookupDesigner))
        Me.cOk = New System.Windows.Forms.Button
        Me.cCancel = New System.Windows.Forms.Button
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl
        Me.cDropdownRowsLabel = New DevExpress.XtraEditors.LabelControl
        Me.cRows = New DevExpress.XtraEditors.TextEdit
        Me.cDropdownWidthLabel = New DevExpress.XtraEditors.LabelControl
        Me.cPopupWidth = New DevExpress.XtraEditors.TextEdit
        Me.cValueMember = New DevExpress.XtraEditors.ComboBoxEdit
        Me.cDataMember = New DevExpress.XtraEditors.ComboBoxEdit
        Me.cDataMemeberLabel = New DevExpress.XtraEditors.LabelControl
        Me.cDataSource = New DevExpress.XtraEditors.ComboBoxEdit
        Me.cDataSourceLabel = New DevExpress.XtraEditors.LabelControl
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl
        Me.cForceReload = New DevExpress.XtraEditors.CheckEdit
        Me.cNameLabel = New DevExpress.XtraEditors.LabelControl
        Me.cName = New DevExpress.XtraEditors.TextEdit
        Me.cWhatsStoredInTheDatabase = New DevExpress.XtraEditors.LabelControl
        Me.afRecordSourceControl = New afRecordSourceDesigner
        Me.GroupControl3 = New DevExpress.XtraEditors.GroupControl
        Me.cTabControl = New DevExpress.XtraTab.XtraTabControl
        Me.XtraTabPage1 = New DevExpress.XtraTab.XtraTabPage
        Me.XtraTabPage2 = New DevExpress.XtraTab.XtraTabPage
        Me.GroupControl4 = New DevExpress.XtraEditors.GroupControl
        Me.SplitContainerControl1 = New DevExpress.XtraEditors.SplitContainerControl
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl
        Me.cHidden = New System.Windows.Forms.CheckBox
        Me.cFormatString = New DevExpress.XtraEditors.ComboBoxEdit
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl
        Me.cFormatType = New DevExpress.XtraEditors.ComboBoxEdit
        Me.RadioGroup1 = New DevExpress.XtraEditors.RadioGroup
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl
        Me.cColumnsWidth = New DevExpress.XtraGrid.GridControl
        Me.AfGridView1 = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.GroupControl2 = New DevExpress.XtraEditors.GroupControl
        CType(Me.cRows.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cPopupWidth.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cValueMember.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cDataMember.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cDataSource.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.cForceReload.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl3.SuspendLayout()
        CType(Me.cTabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cTabControl.SuspendLayout()
        Me.XtraTabPage1.SuspendLayout()
        Me.XtraTabPage2.SuspendLayout()
        CType(Me.GroupControl4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl4.SuspendLayout()
        CType(Me.SplitContainerControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerControl1.SuspendLayout()
        CType(Me.cFormatString.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cFormatType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RadioGroup1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cColumnsWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AfGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl2.SuspendLayout()
        Me.SuspendLayout()
        '
        'cOk
        '
        Me.cOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cOk.Location = New System.Drawing.Point(608, 612)
        Me.cOk.Name = "cOk"
        Me.cOk.Size = New System.Drawing.Size(83, 23)
        Me.cOk.TabIndex = 1
        Me.cOk.Text = "Ok"
        Me.cOk.UseVisualStyleBackColor = True
        '
        'cCancel
        '
        Me.cCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cCancel.Location = New System.Drawing.Point(699, 612)
        Me.cCancel.Name = "cCancel"
        Me.cCancel.Size = New System.Drawing.Size(83, 23)
        Me.cCancel.TabIndex = 2
        Me.cCancel.Text = "Cancel"
        Me.cCancel.UseVisualStyleBackColor = True
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(17, 31)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(71, 13)
        Me.LabelControl2.TabIndex = 6
        Me.LabelControl2.Text = "Value Member:"
        '
        'cDropdownRowsLabel
        '
        Me.cDropdownRowsLabel.Location = New System.Drawing.Point(20, 29)
        Me.cDropdownRowsLabel.Name = "cDropdownRowsLabel"
        Me.cDropdownRowsLabel.Size = New System.Drawing.Size(68, 13)
        Me.cDropdownRowsLabel.TabIndex = 8
        Me.cDropdownRowsLabel.Text = "Popup Height:"
        '
        'cRows
        '
        Me.cRows.Location = New System.Drawing.Point(97, 26)
        Me.cRows.Name = "cRows"
        Me.cRows.Size = New System.Drawing.Size(51, 20)
        Me.cRows.TabIndex = 7
        '
        'cDropdownWidthLabel
        '
        Me.cDropdownWidthLabel.Location = New System.Drawing.Point(186, 29)
        Me.cDropdownWidthLabel.Name = "cDropdownWidthLabel"
        Me.cDropdownWidthLabel.Size = New System.Drawing.Size(65, 13)
        Me.cDropdownWidthLabel.TabIndex = 10
        Me.cDropdownWidthLabel.Text = "Popup Width:"
        '
        'cPopupWidth
        '
        Me.cPopupWidth.Location = New System.Drawing.Point(263, 26)
        Me.cPopupWidth.Name = "cPopupWidth"
        Me.cPopupWidth.Size = New System.Drawing.Size(47, 20)
        Me.cPopupWidth.TabIndex = 9
        '
        'cValueMember
        '
        Me.cValueMember.Location = New System.Drawing.Point(94, 28)
        Me.cValueMember.Name = "cValueMember"
        Me.cValueMember.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cValueMember.Size = New System.Drawing.Size(185, 20)
        Me.cValueMember.TabIndex = 20
        '
        'cDataMember
        '
        Me.cDataMember.Location = New System.Drawing.Point(94, 53)
        Me.cDataMember.Name = "cDataMember"
        Me.cDataMember.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cDataMember.Size = New System.Drawing.Size(185, 20)
        Me.cDataMember.TabIndex = 22
        '
        'cDataMemeberLabel
        '
        Me.cDataMemeberLabel.Location = New System.Drawing.Point(20, 56)
        Me.cDataMemeberLabel.Name = "cDataMemeberLabel"
        Me.cDataMemeberLabel.Size = New System.Drawing.Size(68, 13)
        Me.cDataMemeberLabel.TabIndex = 21
        Me.cDataMemeberLabel.Text = "Data Member:"
        '
        'cDataSource
        '
        Me.cDataSource.Location = New System.Drawing.Point(94, 27)
        Me.cDataSource.Name = "cDataSource"
        Me.cDataSource.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cDataSource.Size = New System.Drawing.Size(342, 20)
        Me.cDataSource.TabIndex = 24
        '
        'cDataSourceLabel
        '
        Me.cDataSourceLabel.Location = New System.Drawing.Point(25, 30)
        Me.cDataSourceLabel.Name = "cDataSourceLabel"
        Me.cDataSourceLabel.Size = New System.Drawing.Size(63, 13)
        Me.cDataSourceLabel.TabIndex = 23
        Me.cDataSourceLabel.Text = "Data Source:"
        '
        'GroupControl1
        '
        Me.GroupControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupControl1.Appearance.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.GroupControl1.Appearance.Options.UseBackColor = True
        Me.GroupControl1.Controls.Add(Me.cForceReload)
        Me.GroupControl1.Controls.Add(Me.cNameLabel)
        Me.GroupControl1.Controls.Add(Me.cName)
        Me.GroupControl1.Controls.Add(Me.cDataSource)
        Me.GroupControl1.Controls.Add(Me.cDataMember)
        Me.GroupControl1.Controls.Add(Me.cDataSourceLabel)
        Me.GroupControl1.Controls.Add(Me.cDataMemeberLabel)
        Me.GroupControl1.Location = New System.Drawing.Point(3, 63)
        Me.GroupControl1.MinimumSize = New System.Drawing.Size(500, 0)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(775, 130)
        Me.GroupControl1.TabIndex = 26
        Me.GroupControl1.Text = "Control (Textbox) Properties"
        '
        'cForceReload
        '
        Me.cForceReload.Location = New System.Drawing.Point(92, 105)
        Me.cForceReload.Name = "cForceReload"
        Me.cForceReload.Properties.Caption = "Force Popup-reload"
        Me.cForceReload.Size = New System.Drawing.Size(127, 19)
        Me.cForceReload.TabIndex = 27
        '
        'cNameLabel
        '
        Me.cNameLabel.Location = New System.Drawing.Point(57, 82)
        Me.cNameLabel.Name = "cNameLabel"
        Me.cNameLabel.Size = New System.Drawing.Size(31, 13)
        Me.cNameLabel.TabIndex = 26
        Me.cNameLabel.Text = "Name:"
        '
        'cName
        '
        Me.cName.Location = New System.Drawing.Point(94, 79)
        Me.cName.Name = "cName"
        Me.cName.Size = New System.Drawing.Size(185, 20)
        Me.cName.TabIndex = 25
        '
        'cWhatsStoredInTheDatabase
        '
        Me.cWhatsStoredInTheDatabase.Location = New System.Drawing.Point(97, 56)
        Me.cWhatsStoredInTheDatabase.Name = "cWhatsStoredInTheDatabase"
        Me.cWhatsStoredInTheDatabase.Size = New System.Drawing.Size(412, 13)
        Me.cWhatsStoredInTheDatabase.TabIndex = 28
        Me.cWhatsStoredInTheDatabase.Text = "Column/value copied from popup to textbox when a selection is made in the popup l" & _
            "ist"
        '
        'afRecordSourceControl
        '
        Me.afRecordSourceControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.afRecordSourceControl.Location = New System.Drawing.Point(0, 0)
        Me.afRecordSourceControl.Name = "afRecordSourceControl"
        Me.afRecordSourceControl.RecordSource = CType(resources.GetObject("afRecordSourceControl.RecordSource"), Braletix.Common.Data.afRecordSource)
        Me.afRecordSourceControl.Size = New System.Drawing.Size(780, 574)
        Me.afRecordSourceControl.TabIndex = 25
        '
        'GroupControl3
        '
        Me.GroupControl3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupControl3.Appearance.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.GroupControl3.Appearance.Options.UseBackColor = True
        Me.GroupControl3.Controls.Add(Me.cPopupWidth)
        Me.GroupControl3.Controls.Add(Me.cRows)
        Me.GroupControl3.Controls.Add(Me.cDropdownRowsLabel)
        Me.GroupControl3.Controls.Add(Me.cDropdownWidthLabel)
        Me.GroupControl3.Location = New System.Drawing.Point(3, 3)
        Me.GroupControl3.MinimumSize = New System.Drawing.Size(500, 0)
        Me.GroupControl3.Name = "GroupControl3"
        Me.GroupControl3.Size = New System.Drawing.Size(772, 54)
        Me.GroupControl3.TabIndex = 29
        Me.GroupControl3.Text = "Initial Size of Popup Window"
        '
        'cTabControl
        '
        Me.cTabControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cTabControl.Location = New System.Drawing.Point(4, 3)
        Me.cTabControl.Name = "cTabControl"
        Me.cTabControl.SelectedTabPage = Me.XtraTabPage1
        Me.cTabControl.Size = New System.Drawing.Size(787, 603)
        Me.cTabControl.TabIndex = 31
        Me.cTabControl.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.XtraTabPage1, Me.XtraTabPage2})
        '
        'XtraTabPage1
        '
        Me.XtraTabPage1.Controls.Add(Me.afRecordSourceControl)
        Me.XtraTabPage1.Name = "XtraTabPage1"
        Me.XtraTabPage1.Size = New System.Drawing.Size(780, 574)
        Me.XtraTabPage1.Text = "RecordSource for Popup Window"
        '
        'XtraTabPage2
        '
        Me.XtraTabPage2.Controls.Add(Me.GroupControl4)
        Me.XtraTabPage2.Controls.Add(Me.GroupControl2)
        Me.XtraTabPage2.Controls.Add(Me.GroupControl1)
        Me.XtraTabPage2.Controls.Add(Me.GroupControl3)
        Me.XtraTabPage2.Name = "XtraTabPage2"
        Me.XtraTabPage2.Size = New System.Drawing.Size(780, 574)
        Me.XtraTabPage2.Text = "Popup Size, Textbox and Binding Properties"
        '
        'GroupControl4
        '
        Me.GroupControl4.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupControl4.Appearance.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.GroupControl4.Appearance.Options.UseBackColor = True
        Me.GroupControl4.Controls.Add(Me.SplitContainerControl1)
        Me.GroupControl4.Location = New System.Drawing.Point(3, 285)
        Me.GroupControl4.MinimumSize = New System.Drawing.Size(500, 0)
        Me.GroupControl4.Name = "GroupControl4"
        Me.GroupControl4.Size = New System.Drawing.Size(775, 284)
        Me.GroupControl4.TabIndex = 30
        Me.GroupControl4.Text = "Column Properties on Selected Columns (drag and drop columns to re-arrange orders" & _
            " of fields)"
        '
        'SplitContainerControl1
        '
        Me.SplitContainerControl1.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.SplitContainerControl1.Appearance.Options.UseBackColor = True
        Me.SplitContainerControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerControl1.Location = New System.Drawing.Point(2, 22)
        Me.SplitContainerControl1.Name = "SplitContainerControl1"
        '
        'SplitContainerControl1.Panel1
        '
        Me.SplitContainerControl1.Panel1.Controls.Add(Me.LabelControl1)
        Me.SplitContainerControl1.Panel1.Controls.Add(Me.cHidden)
        Me.SplitContainerControl1.Panel1.Controls.Add(Me.cFormatString)
        Me.SplitContainerControl1.Panel1.Controls.Add(Me.LabelControl5)
        Me.SplitContainerControl1.Panel1.Controls.Add(Me.cFormatType)
        Me.SplitContainerControl1.Panel1.Controls.Add(Me.RadioGroup1)
        Me.SplitContainerControl1.Panel1.Controls.Add(Me.LabelControl4)
        Me.SplitContainerControl1.Panel1.Controls.Add(Me.LabelControl3)
        Me.SplitContainerControl1.Panel1.Controls.Add(Me.cColumnsWidth)
        Me.SplitContainerControl1.Panel1.Text = "Panel1"
        '
        'SplitContainerControl1.Panel2
        '
        Me.SplitContainerControl1.Panel2.Text = "Panel2"
        Me.SplitContainerControl1.Size = New System.Drawing.Size(771, 260)
        Me.SplitContainerControl1.SplitterPosition = 618
        Me.SplitContainerControl1.TabIndex = 1
        Me.SplitContainerControl1.Text = "SplitContainerControl1"
        '
        'LabelControl1
        '
        Me.LabelControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelControl1.Location = New System.Drawing.Point(46, 235)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(37, 13)
        Me.LabelControl1.TabIndex = 9
        Me.LabelControl1.Text = "Hidden:"
        '
        'cHidden
        '
        Me.cHidden.AutoSize = True
        Me.cHidden.Location = New System.Drawing.Point(98, 236)
        Me.cHidden.Name = "cHidden"
        Me.cHidden.Size = New System.Drawing.Size(15, 14)
        Me.cHidden.TabIndex = 8
        Me.cHidden.UseVisualStyleBackColor = True
        '
        'cFormatString
        '
        Me.cFormatString.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cFormatString.EditValue = ""
        Me.cFormatString.Location = New System.Drawing.Point(97, 210)
        Me.cFormatString.Name = "cFormatString"
        Me.cFormatString.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cFormatString.Properties.DropDownRows = 4
        Me.cFormatString.Properties.Items.AddRange(New Object() {"n0", "n1", "n2", "p0"})
        Me.cFormatString.Properties.PopupFormMinSize = New System.Drawing.Size(136, 100)
        Me.cFormatString.Size = New System.Drawing.Size(136, 20)
        Me.cFormatString.TabIndex = 7
        '
        'LabelControl5
        '
        Me.LabelControl5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelControl5.Location = New System.Drawing.Point(15, 213)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(69, 13)
        Me.LabelControl5.TabIndex = 6
        Me.LabelControl5.Text = "Format String:"
        '
        'cFormatType
        '
        Me.cFormatType.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cFormatType.EditValue = ""
        Me.cFormatType.Location = New System.Drawing.Point(97, 183)
        Me.cFormatType.Name = "cFormatType"
        Me.cFormatType.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cFormatType.Properties.DropDownRows = 4
        Me.cFormatType.Properties.Items.AddRange(New Object() {"Numeric", "Date"})
        Me.cFormatType.Properties.PopupFormMinSize = New System.Drawing.Size(136, 100)
        Me.cFormatType.Size = New System.Drawing.Size(136, 20)
        Me.cFormatType.TabIndex = 5
        '
        'RadioGroup1
        '
        Me.RadioGroup1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RadioGroup1.Location = New System.Drawing.Point(97, 124)
        Me.RadioGroup1.Name = "RadioGroup1"
        Me.RadioGroup1.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.RadioGroup1.Properties.Appearance.Options.UseBackColor = True
        Me.RadioGroup1.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.RadioGroup1.Properties.Columns = 2
        Me.RadioGroup1.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(0, "Default"), New DevExpress.XtraEditors.Controls.RadioGroupItem(1, "Near"), New DevExpress.XtraEditors.Controls.RadioGroupItem(2, "Center"), New DevExpress.XtraEditors.Controls.RadioGroupItem(3, "Far")})
        Me.RadioGroup1.Size = New System.Drawing.Size(150, 56)
        Me.RadioGroup1.TabIndex = 3
        '
        'LabelControl4
        '
        Me.LabelControl4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelControl4.Location = New System.Drawing.Point(19, 183)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(65, 13)
        Me.LabelControl4.TabIndex = 2
        Me.LabelControl4.Text = "Format Type:"
        '
        'LabelControl3
        '
        Me.LabelControl3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelControl3.Location = New System.Drawing.Point(37, 133)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(51, 13)
        Me.LabelControl3.TabIndex = 1
        Me.LabelControl3.Text = "Alignment:"
        '
        'cColumnsWidth
        '
        Me.cColumnsWidth.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cColumnsWidth.Location = New System.Drawing.Point(0, 0)
        Me.cColumnsWidth.MainView = Me.AfGridView1
        Me.cColumnsWidth.Name = "cColumnsWidth"
        Me.cColumnsWidth.Size = New System.Drawing.Size(614, 122)
        Me.cColumnsWidth.TabIndex = 0
        Me.cColumnsWidth.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.AfGridView1})
        '
        'AfGridView1
        '
        Me.AfGridView1.GridControl = Me.cColumnsWidth
        Me.AfGridView1.Name = "AfGridView1"
        Me.AfGridView1.OptionsBehavior.Editable = False
        Me.AfGridView1.OptionsCustomization.AllowFilter = False
        Me.AfGridView1.OptionsCustomization.AllowGroup = False
        Me.AfGridView1.OptionsCustomization.AllowSort = False
        Me.AfGridView1.OptionsSelection.MultiSelect = True
        Me.AfGridView1.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        Me.AfGridView1.OptionsView.ShowGroupPanel = False
        '
        'GroupControl2
        '
        Me.GroupControl2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupControl2.Appearance.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.GroupControl2.Appearance.Options.UseBackColor = True
        Me.GroupControl2.Controls.Add(Me.cWhatsStoredInTheDatabase)
        Me.GroupControl2.Controls.Add(Me.LabelControl2)
        Me.GroupControl2.Controls.Add(Me.cValueMember)
        Me.GroupControl2.Location = New System.Drawing.Point(3, 199)
        Me.GroupControl2.MinimumSize = New System.Drawing.Size(500, 0)
        Me.GroupControl2.Name = "GroupControl2"
        Me.GroupControl2.Size = New System.Drawing.Size(775, 80)
        Me.GroupControl2.TabIndex = 29
        Me.GroupControl2.Text = "Binding between Popup and Textbox"
        '
        'afGridLookupDesigner
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(794, 648)
        Me.Controls.Add(Me.cTabControl)
        Me.Controls.Add(Me.cCancel)
        Me.Controls.Add(Me.cOk)
        Me.MinimumSize = New System.Drawing.Size(560, 500)
        Me.Name = "afGridLookupDesigner"
        Me.Text = "Lookup / Grid Lookup Designer"
        CType(Me.cRows.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cPopupWidth.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cValueMember.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cDataMember.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cDataSource.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        Me.GroupControl1.PerformLayout()
        CType(Me.cForceReload.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl3.ResumeLayout(False)
        Me.GroupControl3.PerformLayout()
        CType(Me.cTabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cTabControl.ResumeLayout(False)
        Me.XtraTabPage1.ResumeLayout(False)
        Me.XtraTabPage2.ResumeLayout(False)
        CType(Me.GroupControl4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl4.ResumeLayout(False)
        CType(Me.SplitContainerControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerControl1.ResumeLayout(False)
        CType(Me.cFormatString.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cFormatType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RadioGroup1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cColumnsWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AfGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl2.ResumeLayout(False)
        Me.GroupControl2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cOk As System.Windows.Forms.Button
    Friend WithEvents cCancel As System.Windows.Forms.Button
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cDropdownRowsLabel As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cRows As DevExpress.XtraEditors.TextEdit
    Friend WithEvents cDropdownWidthLabel As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cPopupWidth As DevExpress.XtraEditors.TextEdit
    Friend WithEvents cValueMember As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cDataMember As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cDataMemeberLabel As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cDataSource As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cDataSourceLabel As DevExpress.XtraEditors.LabelControl
    Friend WithEvents afRecordSourceControl As afRecordSourceDesigner
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents cNameLabel As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents cWhatsStoredInTheDatabase As DevExpress.XtraEditors.LabelControl
    Friend WithEvents GroupControl3 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents cTabControl As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents XtraTabPage1 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage2 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents GroupControl2 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents GroupControl4 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents cColumnsWidth As DevExpress.XtraGrid.GridControl
    Friend WithEvents AfGridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents SplitContainerControl1 As DevExpress.XtraEditors.SplitContainerControl
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents RadioGroup1 As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents cFormatType As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cFormatString As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cForceReload As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cHidden As System.Windows.Forms.CheckBox
End Class
End Namespace
