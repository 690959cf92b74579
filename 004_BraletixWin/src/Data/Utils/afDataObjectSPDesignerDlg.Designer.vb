Namespace Data.Utils
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class afDataObjectSPDesignerDlg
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(afDataObjectSPDesignerDlg))
        Me.cCancel = New System.Windows.Forms.Button
        Me.cOk = New System.Windows.Forms.Button
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl
        Me.cProcParametersGrid = New DevExpress.XtraGrid.GridControl
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.colParameter = New DevExpress.XtraGrid.Columns.GridColumn
        Me.colTypeName = New DevExpress.XtraGrid.Columns.GridColumn
        Me.colHasDefaultValue = New DevExpress.XtraGrid.Columns.GridColumn
        Me.RepositoryItemCheckEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
        Me.colDefaultValue = New DevExpress.XtraGrid.Columns.GridColumn
        Me.cIsVariable = New DevExpress.XtraGrid.Columns.GridColumn
        Me.colValue = New DevExpress.XtraGrid.Columns.GridColumn
        Me.cProcName = New DevExpress.XtraEditors.TextEdit
        Me.cStoredProcedure = New Braletix.Win.Controls.afGridLookup
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl
        Me.cGeneratedcode = New DevExpress.XtraEditors.MemoEdit
        CType(Me.cProcParametersGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cProcName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cStoredProcedure.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cGeneratedcode.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cCancel
        '
        Me.cCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cCancel.Location = New System.Drawing.Point(554, 567)
        Me.cCancel.Name = "cCancel"
        Me.cCancel.Size = New System.Drawing.Size(71, 21)
        Me.cCancel.TabIndex = 3
        Me.cCancel.Text = "Close"
        Me.cCancel.UseVisualStyleBackColor = True
        '
        'cOk
        '
        Me.cOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cOk.Location = New System.Drawing.Point(476, 567)
        Me.cOk.Name = "cOk"
        Me.cOk.Size = New System.Drawing.Size(72, 21)
        Me.cOk.TabIndex = 2
        Me.cOk.Text = "Generate"
        Me.cOk.UseVisualStyleBackColor = True
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.Options.UseTextOptions = True
        Me.LabelControl1.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl1.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.LabelControl1.Location = New System.Drawing.Point(30, 15)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(71, 13)
        Me.LabelControl1.TabIndex = 28
        Me.LabelControl1.Text = "Name:"
        '
        'LabelControl2
        '
        Me.LabelControl2.Appearance.Options.UseTextOptions = True
        Me.LabelControl2.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl2.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.LabelControl2.Location = New System.Drawing.Point(8, 42)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(93, 13)
        Me.LabelControl2.TabIndex = 29
        Me.LabelControl2.Text = "Stored Procedure:"
        '
        'cProcParametersGrid
        '
        Me.cProcParametersGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cProcParametersGrid.Location = New System.Drawing.Point(12, 64)
        Me.cProcParametersGrid.MainView = Me.GridView1
        Me.cProcParametersGrid.Name = "cProcParametersGrid"
        Me.cProcParametersGrid.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemCheckEdit1})
        Me.cProcParametersGrid.Size = New System.Drawing.Size(613, 280)
        Me.cProcParametersGrid.TabIndex = 31
        Me.cProcParametersGrid.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colParameter, Me.colTypeName, Me.colHasDefaultValue, Me.colDefaultValue, Me.cIsVariable, Me.colValue})
        Me.GridView1.GridControl = Me.cProcParametersGrid
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'colParameter
        '
        Me.colParameter.Caption = "Parameter"
        Me.colParameter.FieldName = "ParamName"
        Me.colParameter.Name = "colParameter"
        Me.colParameter.OptionsColumn.AllowEdit = False
        Me.colParameter.Visible = True
        Me.colParameter.VisibleIndex = 0
        Me.colParameter.Width = 111
        '
        'colTypeName
        '
        Me.colTypeName.Caption = "Type"
        Me.colTypeName.FieldName = "TypeName"
        Me.colTypeName.Name = "colTypeName"
        Me.colTypeName.OptionsColumn.AllowEdit = False
        Me.colTypeName.Visible = True
        Me.colTypeName.VisibleIndex = 1
        Me.colTypeName.Width = 95
        '
        'colHasDefaultValue
        '
        Me.colHasDefaultValue.Caption = "Default"
        Me.colHasDefaultValue.ColumnEdit = Me.RepositoryItemCheckEdit1
        Me.colHasDefaultValue.FieldName = "has_default_value"
        Me.colHasDefaultValue.Name = "colHasDefaultValue"
        Me.colHasDefaultValue.OptionsColumn.AllowEdit = False
        Me.colHasDefaultValue.Visible = True
        Me.colHasDefaultValue.VisibleIndex = 2
        Me.colHasDefaultValue.Width = 62
        '
        'RepositoryItemCheckEdit1
        '
        Me.RepositoryItemCheckEdit1.AutoHeight = False
        Me.RepositoryItemCheckEdit1.Name = "RepositoryItemCheckEdit1"
        Me.RepositoryItemCheckEdit1.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Unchecked
        '
        'colDefaultValue
        '
        Me.colDefaultValue.Caption = "Default Value"
        Me.colDefaultValue.Name = "colDefaultValue"
        Me.colDefaultValue.OptionsColumn.AllowEdit = False
        Me.colDefaultValue.Visible = True
        Me.colDefaultValue.VisibleIndex = 3
        Me.colDefaultValue.Width = 106
        '
        'cIsVariable
        '
        Me.cIsVariable.Caption = "Variable"
        Me.cIsVariable.ColumnEdit = Me.RepositoryItemCheckEdit1
        Me.cIsVariable.FieldName = "Variable"
        Me.cIsVariable.Name = "cIsVariable"
        Me.cIsVariable.Visible = True
        Me.cIsVariable.VisibleIndex = 4
        Me.cIsVariable.Width = 60
        '
        'colValue
        '
        Me.colValue.Caption = "Value"
        Me.colValue.FieldName = "Value"
        Me.colValue.Name = "colValue"
        Me.colValue.Visible = True
        Me.colValue.VisibleIndex = 5
        Me.colValue.Width = 158
        '
        'cProcName
        '
        Me.cProcName.Location = New System.Drawing.Point(107, 12)
        Me.cProcName.Name = "cProcName"
        Me.cProcName.Size = New System.Drawing.Size(445, 20)
        Me.cProcName.TabIndex = 33
        '
        'cStoredProcedure
        '
        Me.cStoredProcedure.DataBinding = Nothing
        Me.cStoredProcedure.EditValue = ""
        Me.cStoredProcedure.Location = New System.Drawing.Point(107, 38)
        Me.cStoredProcedure.Name = "cStoredProcedure"
        Me.cStoredProcedure.Properties.afGridLookupColWidthCollection = Nothing
        Me.cStoredProcedure.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cStoredProcedure.Properties.DisplayMember = Nothing
        Me.cStoredProcedure.Properties.ForceReloadPopup = False
        Me.cStoredProcedure.Properties.PopUpHeight = 350
        Me.cStoredProcedure.Properties.PopUpWidth = 450
        Me.cStoredProcedure.Properties.RecordSource.DisableAutoLoad = False
        Me.cStoredProcedure.Properties.RecordSource.DistinctRows = False
        Me.cStoredProcedure.Properties.RecordSource.FilterString = Nothing
        Me.cStoredProcedure.Properties.RecordSource.IgnoreDesignTimeMaxRecords = False
        Me.cStoredProcedure.Properties.RecordSource.InitMode = False
        Me.cStoredProcedure.Properties.RecordSource.MasterChildCriteria = CType(resources.GetObject("resource.MasterChildCriteria"), System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, Object)))
        Me.cStoredProcedure.Properties.RecordSource.MaxRecords = 0
        Me.cStoredProcedure.Properties.RecordSource.UniqueTable = Nothing
        Me.cStoredProcedure.Properties.RecordSource.ViewName = Nothing
        Me.cStoredProcedure.Properties.RecordSource.WhereClause = Nothing
        Me.cStoredProcedure.Properties.RecordSourceXML = Nothing
        Me.cStoredProcedure.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard
        Me.cStoredProcedure.Properties.ValueMember = Nothing
        Me.cStoredProcedure.Size = New System.Drawing.Size(445, 20)
        Me.cStoredProcedure.TabIndex = 34
        '
        'LabelControl3
        '
        Me.LabelControl3.Appearance.Options.UseTextOptions = True
        Me.LabelControl3.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.LabelControl3.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.LabelControl3.Location = New System.Drawing.Point(8, 365)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(110, 13)
        Me.LabelControl3.TabIndex = 35
        Me.LabelControl3.Text = "afProcedureCall code:"
        '
        'cGeneratedcode
        '
        Me.cGeneratedcode.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cGeneratedcode.Location = New System.Drawing.Point(12, 384)
        Me.cGeneratedcode.Name = "cGeneratedcode"
        Me.cGeneratedcode.Size = New System.Drawing.Size(613, 177)
        Me.cGeneratedcode.TabIndex = 36
        '
        'afDataObjectSPDesignerDlg
        '
        Me.AcceptButton = Me.cOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cCancel
        Me.ClientSize = New System.Drawing.Size(637, 596)
        Me.Controls.Add(Me.cGeneratedcode)
        Me.Controls.Add(Me.LabelControl3)
        Me.Controls.Add(Me.cStoredProcedure)
        Me.Controls.Add(Me.cProcName)
        Me.Controls.Add(Me.cProcParametersGrid)
        Me.Controls.Add(Me.LabelControl2)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.cOk)
        Me.Controls.Add(Me.cCancel)
        Me.MinimumSize = New System.Drawing.Size(645, 634)
        Me.Name = "afDataObjectSPDesignerDlg"
        Me.Text = "ProcedureCall Object Designer"
        CType(Me.cProcParametersGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cProcName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cStoredProcedure.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cGeneratedcode.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cCancel As System.Windows.Forms.Button
    Friend WithEvents cOk As System.Windows.Forms.Button
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Protected Friend WithEvents Icons As System.Windows.Forms.ImageList
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cProcParametersGrid As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents cProcName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents colParameter As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colHasDefaultValue As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colDefaultValue As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colTypeName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemCheckEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents cStoredProcedure As Braletix.Win.Controls.afGridLookup
    Friend WithEvents cIsVariable As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colValue As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cGeneratedcode As DevExpress.XtraEditors.MemoEdit
End Class
End Namespace
