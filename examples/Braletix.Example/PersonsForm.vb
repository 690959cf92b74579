''' <summary>
''' Persons with their files: the navigation grid lists the persons, the navigator moves, adds,
''' saves and filters, and the file handler keeps the current person's files in the file store.
''' </summary>
Public Class PersonsForm

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
