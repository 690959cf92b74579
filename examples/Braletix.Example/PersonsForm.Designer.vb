<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PersonsForm
    Inherits Braletix.Win.Forms.afDataFormWithNavGrid

    Private Sub InitializeComponent()
        Me.dsPersons = New Braletix.Win.Data.afDataObject()
        Me.dsFiles = New Braletix.Win.Data.afDataObject()
        Me.cFiles = New Braletix.Win.Controls.afFileHandler()
        CType(Me.dsPersons, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dsFiles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dsPersons
        '
        Me.dsPersons.RecordSource.ViewName = "stbv_Example_Persons"
        Me.dsPersons.RecordSource.UniqueTable = "stbl_Example_Persons"
        Me.dsPersons.RecordSource.OrderByColumns.Add("LastName")
        '
        'dsFiles
        '
        Me.dsFiles.RecordSource.ViewName = "stbv_Example_Files"
        Me.dsFiles.RecordSource.UniqueTable = "stbl_Example_Files"
        Me.dsFiles.RecordSource.SelectColumns.Add("FileName")
        Me.dsFiles.RecordSource.SelectColumns.Add("FileSize")
        Me.dsFiles.RecordSource.SelectColumns.Add("CRC")
        Me.dsFiles.RecordSource.SelectColumns.Add("Updated")
        Me.dsFiles.RecordSource.SelectColumns.Add("CheckedOut")
        Me.dsFiles.RecordSource.SelectColumns.Add("CheckedOutBy")
        Me.dsFiles.RecordSource.SelectColumns.Add("FileRef")
        Me.dsFiles.MasterDataSource = Me.dsPersons
        Me.dsFiles.LinkFields = New Braletix.Win.Data.Utils.MasterChild() {New Braletix.Win.Data.Utils.MasterChild With {.Master = "PrimKey", .Child = "FileRef"}}
        '
        'NavGrid, DataNavigator
        '
        Me.NavGrid.DataSource = Me.dsPersons
        Me.DataNavigator.DataSource = Me.dsPersons
        '
        'cFiles
        '
        Me.cFiles.BoundSource = Me.dsFiles
        Me.cFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cFiles.Name = "cFiles"
        Me.SplitContainer.Panel1.Controls.Add(Me.cFiles)
        '
        'PersonsForm
        '
        Me.ClientSize = New System.Drawing.Size(900, 600)
        Me.Name = "PersonsForm"
        Me.Text = "Persons"
        CType(Me.dsPersons, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dsFiles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents dsPersons As Braletix.Win.Data.afDataObject
    Friend WithEvents dsFiles As Braletix.Win.Data.afDataObject
    Friend WithEvents cFiles As Braletix.Win.Controls.afFileHandler
End Class
