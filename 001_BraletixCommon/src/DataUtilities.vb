Public Class DataUtilities
    Public Shared Function GetChildTableFromDataSet(ByVal pDataSet As DataSet, ByVal pRelationName As String, ByVal pParentRowIndex As Integer) As DataTable
        'Find relation based on relation name
        Dim Relation As DataRelation = Nothing
        For Each item As DataRelation In pDataSet.Relations
            If item.RelationName.Equals(pRelationName, StringComparison.OrdinalIgnoreCase) Then
                Relation = item
                Exit For
            End If
        Next
        If Relation Is Nothing Then
            Return Nothing
        End If

        'Create help table
        Using mergeHelpDs As New DataSet
            'The meregehelp table is used to place the data before merging it into the gui dataset.
            Dim ParentRow As DataRow = Relation.ParentTable.Rows(pParentRowIndex)
            Dim ChildRows As DataRow() = ParentRow.GetChildRows(Relation)
            If ChildRows.Length = 0 Then
                Return Relation.ChildTable.Clone()
            End If
            mergeHelpDs.Merge(ChildRows)
            Return mergeHelpDs.Tables(0)
        End Using

    End Function

End Class
