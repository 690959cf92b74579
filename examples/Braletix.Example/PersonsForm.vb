''' <summary>
''' Persons with their files: the navigation grid lists the persons, the navigator moves, adds,
''' saves and filters, and the file handler keeps the current person's files in the file store.
''' </summary>
Public Class PersonsForm

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub PersonsForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The department list has no grid to load it; the lookup shows what it reads.
        dsDepartments.RefreshDataSource()
    End Sub

End Class
