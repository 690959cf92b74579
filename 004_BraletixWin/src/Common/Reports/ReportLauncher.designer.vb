Namespace Common.Reports
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReportLauncher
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReportLauncher))
        Me.cFilterBuilder = New Braletix.Win.Controls.afFilterBuilder
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.cClose = New DevExpress.XtraEditors.SimpleButton
        Me.cPrint = New DevExpress.XtraEditors.SimpleButton
        Me.cReturnToDialog = New DevExpress.XtraEditors.CheckEdit
        Me.cSaveReport = New DevExpress.XtraEditors.DropDownButton
        Me.cSavePopUpMenu = New DevExpress.XtraBars.PopupMenu(Me.components)
        Me.cSavePDF = New DevExpress.XtraBars.BarButtonItem
        Me.cSaveXLS = New DevExpress.XtraBars.BarButtonItem
        Me.cSaveHTML = New DevExpress.XtraBars.BarButtonItem
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.BarDockControl1 = New DevExpress.XtraBars.BarDockControl
        Me.BarDockControl2 = New DevExpress.XtraBars.BarDockControl
        Me.BarDockControl3 = New DevExpress.XtraBars.BarDockControl
        Me.BarDockControl4 = New DevExpress.XtraBars.BarDockControl
        Me.cImageCollection1 = New Braletix.Win.Controls.afImageCollection
        Me.cPreview = New DevExpress.XtraEditors.SimpleButton
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel3.SuspendLayout()
        CType(Me.cReturnToDialog.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cSavePopUpMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cFilterBuilder
        '
        Me.cFilterBuilder.BackColor = System.Drawing.Color.Transparent
        Me.cFilterBuilder.DefaultFilter = Nothing
        Me.cFilterBuilder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cFilterBuilder.FilterName = ""
        Me.cFilterBuilder.FilterString = ""
        Me.cFilterBuilder.HideFilterString = False
        Me.cFilterBuilder.Location = New System.Drawing.Point(0, 0)
        Me.cFilterBuilder.Name = "cFilterBuilder"
        Me.cFilterBuilder.OptionalComment = Nothing
        Me.cFilterBuilder.OptionalHeaderText = ""
        Me.cFilterBuilder.ParametersControlCollection = CType(resources.GetObject("cFilterBuilder.ParametersControlCollection"), Microsoft.VisualBasic.Collection)
        Me.cFilterBuilder.ReportId = Nothing
        Me.cFilterBuilder.ShowCommentsPanel = True
        Me.cFilterBuilder.ShowHeaderPanel = False
        Me.cFilterBuilder.ShowNoFilter = True
        Me.cFilterBuilder.Size = New System.Drawing.Size(716, 468)
        Me.cFilterBuilder.TabIndex = 0
        Me.cFilterBuilder.ViewName = Nothing
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.cClose)
        Me.Panel3.Controls.Add(Me.cPrint)
        Me.Panel3.Controls.Add(Me.cReturnToDialog)
        Me.Panel3.Controls.Add(Me.cSaveReport)
        Me.Panel3.Controls.Add(Me.cPreview)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 468)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(716, 39)
        Me.Panel3.TabIndex = 3
        '
        'cClose
        '
        Me.cClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cClose.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.cClose.Appearance.Options.UseBackColor = True
        Me.cClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cClose.Location = New System.Drawing.Point(641, 6)
        Me.cClose.Name = "cClose"
        Me.cClose.Size = New System.Drawing.Size(63, 23)
        Me.cClose.TabIndex = 2
        Me.cClose.Text = "Close"
        '
        'cPrint
        '
        Me.cPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cPrint.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.cPrint.Appearance.Options.UseBackColor = True
        Me.cPrint.Location = New System.Drawing.Point(572, 6)
        Me.cPrint.Name = "cPrint"
        Me.cPrint.Size = New System.Drawing.Size(63, 23)
        Me.cPrint.TabIndex = 1
        Me.cPrint.Text = "Print"
        '
        'cReturnToDialog
        '
        Me.cReturnToDialog.EditValue = True
        Me.cReturnToDialog.Location = New System.Drawing.Point(4, 8)
        Me.cReturnToDialog.Name = "cReturnToDialog"
        Me.cReturnToDialog.Properties.Caption = "Return to this dialog after the report is closed"
        Me.cReturnToDialog.Size = New System.Drawing.Size(256, 19)
        Me.cReturnToDialog.TabIndex = 6
        '
        'cSaveReport
        '
        Me.cSaveReport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cSaveReport.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.cSaveReport.Appearance.Options.UseBackColor = True
        Me.cSaveReport.DropDownControl = Me.cSavePopUpMenu
        Me.cSaveReport.ImageIndex = 6
        Me.cSaveReport.ImageList = Me.cImageCollection1
        Me.cSaveReport.Location = New System.Drawing.Point(387, 6)
        Me.cSaveReport.Name = "cSaveReport"
        Me.cSaveReport.Size = New System.Drawing.Size(110, 23)
        Me.cSaveReport.TabIndex = 5
        Me.cSaveReport.Text = "Save As PDF"
        '
        'cSavePopUpMenu
        '
        Me.cSavePopUpMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.cSavePDF), New DevExpress.XtraBars.LinkPersistInfo(Me.cSaveXLS), New DevExpress.XtraBars.LinkPersistInfo(Me.cSaveHTML)})
        Me.cSavePopUpMenu.Manager = Me.BarManager1
        Me.cSavePopUpMenu.Name = "cSavePopUpMenu"
        '
        'cSavePDF
        '
        Me.cSavePDF.Caption = "Save PDF"
        Me.cSavePDF.Id = 0
        Me.cSavePDF.ImageIndex = 6
        Me.cSavePDF.Name = "cSavePDF"
        '
        'cSaveXLS
        '
        Me.cSaveXLS.Caption = "Save XLS (Excel)"
        Me.cSaveXLS.Id = 1
        Me.cSaveXLS.ImageIndex = 4
        Me.cSaveXLS.Name = "cSaveXLS"
        '
        'cSaveHTML
        '
        Me.cSaveHTML.Caption = "Save HTML"
        Me.cSaveHTML.Id = 2
        Me.cSaveHTML.ImageIndex = 5
        Me.cSaveHTML.Name = "cSaveHTML"
        '
        'BarManager1
        '
        Me.BarManager1.DockControls.Add(Me.BarDockControl1)
        Me.BarManager1.DockControls.Add(Me.BarDockControl2)
        Me.BarManager1.DockControls.Add(Me.BarDockControl3)
        Me.BarManager1.DockControls.Add(Me.BarDockControl4)
        Me.BarManager1.Form = Me
        Me.BarManager1.Images = Me.cImageCollection1
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.cSavePDF, Me.cSaveXLS, Me.cSaveHTML})
        Me.BarManager1.MaxItemId = 3
        '
        'cImageCollection1
        '
        Me.cImageCollection1.ImageStream = CType(resources.GetObject("cImageCollection1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.cImageCollection1.Images.SetKeyName(3, "0607.ico")
        Me.cImageCollection1.Images.SetKeyName(4, "0597.ico")
        Me.cImageCollection1.Images.SetKeyName(5, "0527.ico")
        Me.cImageCollection1.Images.SetKeyName(6, "AcroRd32_1.ico")
        '
        'cPreview
        '
        Me.cPreview.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cPreview.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.cPreview.Appearance.Options.UseBackColor = True
        Me.cPreview.Location = New System.Drawing.Point(503, 6)
        Me.cPreview.Name = "cPreview"
        Me.cPreview.Size = New System.Drawing.Size(63, 23)
        Me.cPreview.TabIndex = 0
        Me.cPreview.Text = "Preview"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cFilterBuilder)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(716, 468)
        Me.Panel1.TabIndex = 4
        '
        'ReportLauncher
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cClose
        Me.ClientSize = New System.Drawing.Size(716, 507)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.BarDockControl3)
        Me.Controls.Add(Me.BarDockControl4)
        Me.Controls.Add(Me.BarDockControl2)
        Me.Controls.Add(Me.BarDockControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(560, 509)
        Me.Name = "ReportLauncher"
        Me.Text = "Filter"
        Me.Controls.SetChildIndex(Me.BarDockControl1, 0)
        Me.Controls.SetChildIndex(Me.BarDockControl2, 0)
        Me.Controls.SetChildIndex(Me.BarDockControl4, 0)
        Me.Controls.SetChildIndex(Me.BarDockControl3, 0)
        Me.Controls.SetChildIndex(Me.Panel3, 0)
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Panel3.ResumeLayout(False)
        CType(Me.cReturnToDialog.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cSavePopUpMenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cImageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cFilterBuilder As Braletix.Win.Controls.afFilterBuilder
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cImageCollection1 As Braletix.Win.Controls.afImageCollection
    Friend WithEvents cPreview As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cSaveReport As DevExpress.XtraEditors.DropDownButton
    Friend WithEvents cSavePopUpMenu As DevExpress.XtraBars.PopupMenu
    Friend WithEvents cReturnToDialog As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cSavePDF As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cSaveXLS As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cSaveHTML As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents BarDockControl1 As DevExpress.XtraBars.BarDockControl
    Friend WithEvents BarDockControl2 As DevExpress.XtraBars.BarDockControl
    Friend WithEvents BarDockControl3 As DevExpress.XtraBars.BarDockControl
    Friend WithEvents BarDockControl4 As DevExpress.XtraBars.BarDockControl
    Friend WithEvents cClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cPrint As DevExpress.XtraEditors.SimpleButton
End Class
End Namespace
