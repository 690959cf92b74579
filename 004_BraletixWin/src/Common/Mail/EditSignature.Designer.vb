Option Strict Off
Option Explicit On
Namespace Common.Mail
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditSignature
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EditSignature))
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl
        Me.cMessageHTML = New Braletix.Win.Controls.afWebBrowser
        Me.cOk = New DevExpress.XtraEditors.SimpleButton
        Me.cCancel = New DevExpress.XtraEditors.SimpleButton
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl
        Me.cSenderEmail = New DevExpress.XtraEditors.LookUpEdit
        Me.sviw_Mail_GetSenderEmailAddresses = New Braletix.Win.Data.afDataObject(Me.components)
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.cSenderEmail.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sviw_Mail_GetSenderEmailAddresses, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControl1
        '
        Me.PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.PanelControl1.Controls.Add(Me.cMessageHTML)
        Me.PanelControl1.Location = New System.Drawing.Point(-2, 38)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(437, 255)
        Me.PanelControl1.TabIndex = 0
        '
        'cMessageHTML
        '
        Me.cMessageHTML.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cMessageHTML.DomainIndependant = False
        Me.cMessageHTML.Location = New System.Drawing.Point(2, 2)
        Me.cMessageHTML.MinimumSize = New System.Drawing.Size(20, 20)
        Me.cMessageHTML.Name = "cMessageHTML"
        Me.cMessageHTML.Size = New System.Drawing.Size(433, 251)
        Me.cMessageHTML.TabIndex = 1
        '
        'cOk
        '
        Me.cOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cOk.Location = New System.Drawing.Point(260, 299)
        Me.cOk.Name = "cOk"
        Me.cOk.Size = New System.Drawing.Size(75, 23)
        Me.cOk.TabIndex = 1
        Me.cOk.Text = "OK"
        '
        'cCancel
        '
        Me.cCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cCancel.Location = New System.Drawing.Point(350, 299)
        Me.cCancel.Name = "cCancel"
        Me.cCancel.Size = New System.Drawing.Size(75, 23)
        Me.cCancel.TabIndex = 2
        Me.cCancel.Text = "Cancel"
        '
        'LabelControl1
        '
        Me.LabelControl1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LabelControl1.Location = New System.Drawing.Point(3, 11)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(65, 13)
        Me.LabelControl1.TabIndex = 4
        Me.LabelControl1.Text = "Sender Email:"
        '
        'cSenderEmail
        '
        Me.cSenderEmail.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cSenderEmail.Location = New System.Drawing.Point(74, 7)
        Me.cSenderEmail.Name = "cSenderEmail"
        Me.cSenderEmail.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cSenderEmail.Properties.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo("SenderEmail", "Sender Email", 129, DevExpress.Utils.FormatType.None, "", True, DevExpress.Utils.HorzAlignment.Near), New DevExpress.XtraEditors.Controls.LookUpColumnInfo("SenderName", "Sender Name", 67, DevExpress.Utils.FormatType.None, "", True, DevExpress.Utils.HorzAlignment.Near)})
        Me.cSenderEmail.Properties.DataSource = Me.sviw_Mail_GetSenderEmailAddresses
        Me.cSenderEmail.Properties.DisplayMember = "SenderEmail"
        Me.cSenderEmail.Properties.ValueMember = "SenderEmail"
        Me.cSenderEmail.Size = New System.Drawing.Size(215, 20)
        Me.cSenderEmail.TabIndex = 5
        '
        'sviw_Mail_GetSenderEmailAddresses
        '
        Me.sviw_Mail_GetSenderEmailAddresses.DomainChanged = False
        Me.sviw_Mail_GetSenderEmailAddresses.FilterCriteria = Nothing
        Me.sviw_Mail_GetSenderEmailAddresses.IgnoreIListServerRequests = False
        Me.sviw_Mail_GetSenderEmailAddresses.IsDataNavigatorFilter = False
        Me.sviw_Mail_GetSenderEmailAddresses.IsGridFilter = False
        Me.sviw_Mail_GetSenderEmailAddresses.LinkFields = New Braletix.Win.Data.Utils.MasterChild(-1) {}
        Me.sviw_Mail_GetSenderEmailAddresses.MasterDataSource = Nothing
        Me.sviw_Mail_GetSenderEmailAddresses.Parent = Me
        Me.sviw_Mail_GetSenderEmailAddresses.Position = 0
        '
        'sviw_Mail_GetSenderEmailAddresses.RecordSource
        '
        Me.sviw_Mail_GetSenderEmailAddresses.RecordSource.DisableAutoLoad = False
        Me.sviw_Mail_GetSenderEmailAddresses.RecordSource.DistinctRows = False
        Me.sviw_Mail_GetSenderEmailAddresses.RecordSource.FilterString = ""
        Me.sviw_Mail_GetSenderEmailAddresses.RecordSource.IgnoreDesignTimeMaxRecords = False
        Me.sviw_Mail_GetSenderEmailAddresses.RecordSource.InitMode = False
        Me.sviw_Mail_GetSenderEmailAddresses.RecordSource.MasterChildCriteria = CType(resources.GetObject("resource.MasterChildCriteria"), System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, Object)))
        Me.sviw_Mail_GetSenderEmailAddresses.RecordSource.MaxRecords = 0
        Me.sviw_Mail_GetSenderEmailAddresses.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Mail_GetSenderEmailAddresses.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns1"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Mail_GetSenderEmailAddresses.RecordSource.UniqueTable = "sviw_Mail_GetSenderEmailAddresses"
        Me.sviw_Mail_GetSenderEmailAddresses.RecordSource.ViewName = "sviw_Mail_GetSenderEmailAddresses"
        Me.sviw_Mail_GetSenderEmailAddresses.RecordSource.WhereClause = ""
        Me.sviw_Mail_GetSenderEmailAddresses.RecordSourceXML = resources.GetString("sviw_Mail_GetSenderEmailAddresses.RecordSourceXML")
        Me.sviw_Mail_GetSenderEmailAddresses.TabPage = Nothing
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel1.Controls.Add(Me.cSenderEmail, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.LabelControl1, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(2, 1)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(431, 35)
        Me.TableLayoutPanel1.TabIndex = 6
        '
        'EditSignature
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(435, 327)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.cCancel)
        Me.Controls.Add(Me.cOk)
        Me.Controls.Add(Me.PanelControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "EditSignature"
        Me.Text = "EditSignature"
        Me.Controls.SetChildIndex(Me.PanelControl1, 0)
        Me.Controls.SetChildIndex(Me.cOk, 0)
        Me.Controls.SetChildIndex(Me.cCancel, 0)
        Me.Controls.SetChildIndex(Me.TableLayoutPanel1, 0)
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.cSenderEmail.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sviw_Mail_GetSenderEmailAddresses, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cMessageHTML As Braletix.Win.Controls.afWebBrowser
    Friend WithEvents cOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cSenderEmail As DevExpress.XtraEditors.LookUpEdit
    Friend WithEvents sviw_Mail_GetSenderEmailAddresses As Braletix.Win.Data.afDataObject
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
End Class
End Namespace
