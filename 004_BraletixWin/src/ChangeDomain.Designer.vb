<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChangeDomain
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Cancel_Button = New DevExpress.XtraEditors.SimpleButton()
        Me.OK_Button = New DevExpress.XtraEditors.SimpleButton()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.cDefaultDomain = New DevExpress.XtraEditors.CheckEdit()
        Me.PanelControl3 = New DevExpress.XtraEditors.PanelControl()
        Me.cCloseFormsBehaviour = New DevExpress.XtraEditors.RadioGroup()
        Me.cDomainsGrid = New DevExpress.XtraGrid.GridControl()
        Me.cDomainsGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.cColDomain = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ccolDomainName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.cSearch = New DevExpress.XtraEditors.TextEdit()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.cDefaultDomain.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl3.SuspendLayout()
        CType(Me.cCloseFormsBehaviour.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cDomainsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cDomainsGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl2.SuspendLayout()
        CType(Me.cSearch.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(249, 115)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 2
        Me.Cancel_Button.Text = "Cancel"
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'PanelControl1
        '
        Me.PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.PanelControl1.Controls.Add(Me.LabelControl2)
        Me.PanelControl1.Controls.Add(Me.cDefaultDomain)
        Me.PanelControl1.Controls.Add(Me.PanelControl3)
        Me.PanelControl1.Controls.Add(Me.TableLayoutPanel1)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelControl1.Location = New System.Drawing.Point(0, 390)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(400, 156)
        Me.PanelControl1.TabIndex = 1
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(7, 93)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(361, 13)
        Me.LabelControl2.TabIndex = 7
        Me.LabelControl2.Text = "(NB: Changing the default domain may affect currently opened web pages)"
        '
        'cDefaultDomain
        '
        Me.cDefaultDomain.Location = New System.Drawing.Point(5, 68)
        Me.cDefaultDomain.Name = "cDefaultDomain"
        Me.cDefaultDomain.Properties.Caption = "Set as Default Domain"
        Me.cDefaultDomain.Size = New System.Drawing.Size(182, 19)
        Me.cDefaultDomain.TabIndex = 6
        '
        'PanelControl3
        '
        Me.PanelControl3.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PanelControl3.Controls.Add(Me.cCloseFormsBehaviour)
        Me.PanelControl3.Location = New System.Drawing.Point(5, 6)
        Me.PanelControl3.Name = "PanelControl3"
        Me.PanelControl3.Size = New System.Drawing.Size(390, 56)
        Me.PanelControl3.TabIndex = 5
        '
        'cCloseFormsBehaviour
        '
        Me.cCloseFormsBehaviour.Dock = System.Windows.Forms.DockStyle.Top
        Me.cCloseFormsBehaviour.EditValue = 0
        Me.cCloseFormsBehaviour.Location = New System.Drawing.Point(0, 0)
        Me.cCloseFormsBehaviour.Name = "cCloseFormsBehaviour"
        Me.cCloseFormsBehaviour.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.cCloseFormsBehaviour.Properties.Appearance.Options.UseBackColor = True
        Me.cCloseFormsBehaviour.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.cCloseFormsBehaviour.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(0, "Close all domain dependent forms"), New DevExpress.XtraEditors.Controls.RadioGroupItem(1, "Keep forms open and reload data for new domain")})
        Me.cCloseFormsBehaviour.Size = New System.Drawing.Size(390, 53)
        Me.cCloseFormsBehaviour.TabIndex = 0
        '
        'cDomainsGrid
        '
        Me.cDomainsGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cDomainsGrid.Location = New System.Drawing.Point(0, 41)
        Me.cDomainsGrid.MainView = Me.cDomainsGridView
        Me.cDomainsGrid.Name = "cDomainsGrid"
        Me.cDomainsGrid.Size = New System.Drawing.Size(400, 349)
        Me.cDomainsGrid.TabIndex = 0
        Me.cDomainsGrid.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.cDomainsGridView})
        '
        'cDomainsGridView
        '
        Me.cDomainsGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.cColDomain, Me.ccolDomainName})
        Me.cDomainsGridView.GridControl = Me.cDomainsGrid
        Me.cDomainsGridView.Name = "cDomainsGridView"
        Me.cDomainsGridView.OptionsView.ShowGroupPanel = False
        '
        'cColDomain
        '
        Me.cColDomain.Caption = "Domain"
        Me.cColDomain.Name = "cColDomain"
        Me.cColDomain.OptionsColumn.AllowFocus = False
        Me.cColDomain.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.cColDomain.Visible = True
        Me.cColDomain.VisibleIndex = 0
        Me.cColDomain.Width = 123
        '
        'ccolDomainName
        '
        Me.ccolDomainName.Caption = "Domain Name"
        Me.ccolDomainName.Name = "ccolDomainName"
        Me.ccolDomainName.OptionsColumn.AllowFocus = False
        Me.ccolDomainName.OptionsFilter.ImmediateUpdateAutoFilter = False
        Me.ccolDomainName.Visible = True
        Me.ccolDomainName.VisibleIndex = 1
        Me.ccolDomainName.Width = 203
        '
        'PanelControl2
        '
        Me.PanelControl2.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PanelControl2.Controls.Add(Me.LabelControl1)
        Me.PanelControl2.Controls.Add(Me.cSearch)
        Me.PanelControl2.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControl2.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl2.Name = "PanelControl2"
        Me.PanelControl2.Size = New System.Drawing.Size(400, 41)
        Me.PanelControl2.TabIndex = 4
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(15, 15)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(37, 13)
        Me.LabelControl1.TabIndex = 0
        Me.LabelControl1.Text = "Search:"
        '
        'cSearch
        '
        Me.cSearch.Location = New System.Drawing.Point(59, 12)
        Me.cSearch.Name = "cSearch"
        Me.cSearch.Size = New System.Drawing.Size(171, 20)
        Me.cSearch.TabIndex = 1
        '
        'ChangeDomain
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(400, 546)
        Me.Controls.Add(Me.cDomainsGrid)
        Me.Controls.Add(Me.PanelControl2)
        Me.Controls.Add(Me.PanelControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "ChangeDomain"
        Me.Text = "Change Domain"
        Me.Controls.SetChildIndex(Me.PanelControl1, 0)
        Me.Controls.SetChildIndex(Me.PanelControl2, 0)
        Me.Controls.SetChildIndex(Me.cDomainsGrid, 0)
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.PanelControl1.PerformLayout()
        CType(Me.cDefaultDomain.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl3.ResumeLayout(False)
        CType(Me.cCloseFormsBehaviour.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cDomainsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cDomainsGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl2.ResumeLayout(False)
        Me.PanelControl2.PerformLayout()
        CType(Me.cSearch.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cDomainsGrid As DevExpress.XtraGrid.GridControl
    Friend WithEvents cDomainsGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents cColDomain As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ccolDomainName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents cCloseFormsBehaviour As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents OK_Button As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents Cancel_Button As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents PanelControl2 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cSearch As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cDefaultDomain As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents PanelControl3 As DevExpress.XtraEditors.PanelControl

End Class
