Namespace Controls.Utils.afGridLookup
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class afGridLookupContainer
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(afGridLookupContainer))
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.cSearch = New DevExpress.XtraEditors.TextEdit()
        Me.afGrid1 = New DevExpress.XtraGrid.GridControl()
        Me.afGridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.cRefreshBttn = New DevExpress.XtraEditors.PictureEdit()
        CType(Me.cSearch.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.afGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.afGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cRefreshBttn.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(22, 6)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(37, 13)
        Me.LabelControl1.TabIndex = 0
        Me.LabelControl1.Text = "&Search:"
        '
        'cSearch
        '
        Me.cSearch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cSearch.Location = New System.Drawing.Point(65, 3)
        Me.cSearch.Name = "cSearch"
        Me.cSearch.Size = New System.Drawing.Size(275, 20)
        Me.cSearch.TabIndex = 1
        '
        'afGrid1
        '
        Me.afGrid1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.afGrid1.Location = New System.Drawing.Point(0, 29)
        Me.afGrid1.MainView = Me.afGridView1
        Me.afGrid1.Name = "afGrid1"
        Me.afGrid1.Size = New System.Drawing.Size(381, 226)
        Me.afGrid1.TabIndex = 2
        Me.afGrid1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.afGridView1})
        '
        'afGridView1
        '
        Me.afGridView1.GridControl = Me.afGrid1
        Me.afGridView1.Name = "afGridView1"
        Me.afGridView1.OptionsBehavior.Editable = False
        Me.afGridView1.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.afGridView1.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
        Me.afGridView1.OptionsView.ShowGroupPanel = False
        '
        'cRefreshBttn
        '
        Me.cRefreshBttn.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cRefreshBttn.EditValue = resources.GetObject("cRefreshBttn.EditValue")
        Me.cRefreshBttn.Location = New System.Drawing.Point(346, 3)
        Me.cRefreshBttn.Name = "cRefreshBttn"
        Me.cRefreshBttn.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.cRefreshBttn.Properties.Appearance.Options.UseBackColor = True
        Me.cRefreshBttn.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.cRefreshBttn.Properties.ShowMenu = False
        Me.cRefreshBttn.Size = New System.Drawing.Size(27, 20)
        Me.cRefreshBttn.TabIndex = 6
        '
        'afGridLookupContainer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cRefreshBttn)
        Me.Controls.Add(Me.afGrid1)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.cSearch)
        Me.Name = "afGridLookupContainer"
        Me.Size = New System.Drawing.Size(384, 258)
        CType(Me.cSearch.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.afGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.afGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cRefreshBttn.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cSearch As DevExpress.XtraEditors.TextEdit
    Friend WithEvents afGrid1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents afGridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents cRefreshBttn As DevExpress.XtraEditors.PictureEdit

End Class
End Namespace
