<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PersonsForm
    Inherits Braletix.Win.Forms.afDataFormWithNavGrid

    Private Sub InitializeComponent()
        Me.dsPersons = New Braletix.Win.Data.afDataObject()
        Me.dsFiles = New Braletix.Win.Data.afDataObject()
        Me.dsDepartments = New Braletix.Win.Data.afDataObject()
        Me.cFiles = New Braletix.Win.Controls.afFileHandler()
        Me.cFilesGrid = New Braletix.Win.Controls.afGrid()
        Me.cPerson = New DevExpress.XtraEditors.PanelControl()
        Me.cFirstName = New DevExpress.XtraEditors.TextEdit()
        Me.cLastName = New DevExpress.XtraEditors.TextEdit()
        Me.cEmail = New DevExpress.XtraEditors.TextEdit()
        Me.cBorn = New DevExpress.XtraEditors.DateEdit()
        Me.cIsActive = New DevExpress.XtraEditors.CheckEdit()
        Me.cDepartment = New Braletix.Win.Controls.afLookupEdit()
        CType(Me.dsPersons, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dsFiles, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dsDepartments, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dsPersons
        '
        Me.dsPersons.RecordSource.ViewName = "stbv_Example_Persons"
        Me.dsPersons.RecordSource.UniqueTable = "stbl_Example_Persons"
        Me.dsPersons.RecordSource.SelectColumns.Add("FirstName", Nothing, System.Data.DbType.String)
        Me.dsPersons.RecordSource.SelectColumns.Add("LastName", Nothing, System.Data.DbType.String)
        Me.dsPersons.RecordSource.SelectColumns.Add("Email", Nothing, System.Data.DbType.String)
        Me.dsPersons.RecordSource.SelectColumns.Add("Born", Nothing, System.Data.DbType.DateTime)
        Me.dsPersons.RecordSource.SelectColumns.Add("Salary", Nothing, System.Data.DbType.Decimal)
        Me.dsPersons.RecordSource.SelectColumns.Add("IsActive", Nothing, System.Data.DbType.Boolean)
        Me.dsPersons.RecordSource.SelectColumns.Add("Notes", Nothing, System.Data.DbType.String)
        Me.dsPersons.RecordSource.SelectColumns.Add("DepartmentRef", Nothing, System.Data.DbType.Guid)
        '
        'dsDepartments
        '
        Me.dsDepartments.RecordSource.ViewName = "stbv_Example_Departments"
        Me.dsDepartments.RecordSource.SelectColumns.Add("Name")
        Me.dsDepartments.RecordSource.OrderByColumns.Add("Name")
        Me.dsPersons.RecordSource.OrderByColumns.Add("LastName")
        '
        'dsFiles
        '
        Me.dsFiles.RecordSource.ViewName = "stbv_Example_Files"
        Me.dsFiles.RecordSource.UniqueTable = "stbl_Example_Files"
        Me.dsFiles.RecordSource.SelectColumns.Add("FileName")
        Me.dsFiles.RecordSource.SelectColumns.Add("FileSize", Nothing, System.Data.DbType.Int64)
        Me.dsFiles.RecordSource.SelectColumns.Add("CRC", Nothing, System.Data.DbType.Int32)
        Me.dsFiles.RecordSource.SelectColumns.Add("Updated", Nothing, System.Data.DbType.DateTime)
        Me.dsFiles.RecordSource.SelectColumns.Add("CheckedOut", Nothing, System.Data.DbType.DateTime)
        Me.dsFiles.RecordSource.SelectColumns.Add("CheckedOutBy")
        Me.dsFiles.RecordSource.SelectColumns.Add("FileRef", Nothing, System.Data.DbType.Guid)
        Me.dsFiles.RecordSource.SelectColumns.Add("PersonRef", Nothing, System.Data.DbType.Guid)
        Me.dsFiles.MasterDataSource = Me.dsPersons
        Me.dsFiles.LinkFields = New Braletix.Win.Data.Utils.MasterChild() {New Braletix.Win.Data.Utils.MasterChild With {.Master = "PrimKey", .Child = "PersonRef"}}
        '
        'NavGrid, DataNavigator
        '
        Me.NavGrid.DataSource = Me.dsPersons
        Me.DataNavigator.DataSource = Me.dsPersons
        Me.DataNavigator.NavTreeFilters.Add(New Braletix.Win.afFilterTreeField With {.Name = "Last name", .DisplayFields = "LastName"})
        '
        'cFiles
        '
        Me.cFiles.BoundSource = Me.dsFiles
        Me.cFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cFiles.Name = "cFiles"
        Me.cFiles.ShowCaptionInToobar = True
        Me.cFilesGrid.DataSource = Me.dsFiles
        Me.cFilesGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cFilesGrid.Name = "cFilesGrid"
        Me.cFiles.Controls.Add(Me.cFilesGrid)
        '
        'cPerson: the current person's fields
        '
        Me.cPerson.Dock = System.Windows.Forms.DockStyle.Top
        Me.cPerson.Height = 92
        Me.cPerson.Name = "cPerson"
        Me.cPerson.Controls.AddRange(New System.Windows.Forms.Control() {Me.cFirstName, Me.cLastName, Me.cEmail, Me.cBorn, Me.cIsActive, Me.cDepartment})
        Me.SplitContainer.Panel1.Controls.Add(Me.cFiles)
        Me.SplitContainer.Panel1.Controls.Add(Me.cPerson)
        Me.cDepartment.Name = "cDepartment"
        Me.cDepartment.SetBounds(8, 64, 268, 20)
        Me.cDepartment.Properties.DataSource = Me.dsDepartments
        Me.cDepartment.Properties.ValueMember = "PrimKey"
        Me.cDepartment.Properties.DisplayMember = "Name"
        Me.cDepartment.DataBindings.Add(New System.Windows.Forms.Binding("EditValue", Me.dsPersons, "DepartmentRef", True))
        Me.cFirstName.Name = "cFirstName"
        Me.cFirstName.SetBounds(8, 8, 130, 20)
        Me.cFirstName.DataBindings.Add(New System.Windows.Forms.Binding("EditValue", Me.dsPersons, "FirstName", True))
        Me.cLastName.Name = "cLastName"
        Me.cLastName.SetBounds(146, 8, 130, 20)
        Me.cLastName.DataBindings.Add(New System.Windows.Forms.Binding("EditValue", Me.dsPersons, "LastName", True))
        Me.cEmail.Name = "cEmail"
        Me.cEmail.SetBounds(8, 36, 268, 20)
        Me.cEmail.DataBindings.Add(New System.Windows.Forms.Binding("EditValue", Me.dsPersons, "Email", True))
        Me.cBorn.Name = "cBorn"
        Me.cBorn.SetBounds(284, 36, 120, 20)
        Me.cBorn.DataBindings.Add(New System.Windows.Forms.Binding("EditValue", Me.dsPersons, "Born", True))
        Me.cIsActive.Name = "cIsActive"
        Me.cIsActive.Text = "Active"
        Me.cIsActive.SetBounds(284, 8, 100, 20)
        Me.cIsActive.DataBindings.Add(New System.Windows.Forms.Binding("EditValue", Me.dsPersons, "IsActive", True))
        '
        'PersonsForm
        '
        Me.ClientSize = New System.Drawing.Size(900, 600)
        Me.SplitContainer.SplitterDistance = Me.SplitContainer.Width - 480
        Me.Name = "PersonsForm"
        Me.Text = "Persons"
        CType(Me.dsPersons, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dsFiles, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dsDepartments, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents dsPersons As Braletix.Win.Data.afDataObject
    Friend WithEvents dsFiles As Braletix.Win.Data.afDataObject
    Friend WithEvents cFiles As Braletix.Win.Controls.afFileHandler
    Friend WithEvents cFilesGrid As Braletix.Win.Controls.afGrid
    Friend WithEvents cPerson As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cFirstName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents cLastName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents cEmail As DevExpress.XtraEditors.TextEdit
    Friend WithEvents cBorn As DevExpress.XtraEditors.DateEdit
    Friend WithEvents cIsActive As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents dsDepartments As Braletix.Win.Data.afDataObject
    Friend WithEvents cDepartment As Braletix.Win.Controls.afLookupEdit
End Class
