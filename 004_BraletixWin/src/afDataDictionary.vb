Imports Braletix.Common.Data

''' <summary>
''' Data operations by table or view name.
''' </summary>
Public NotInheritable Class afDataDictionary

    Private Sub New()
    End Sub

    ''' <summary>Deletes the row whose PrimKey is PrimKey from TableOrView.</summary>
    Public Shared Sub DeleteData(ByVal TableOrView As String, ByVal PrimKey As String)
        afAccessLayer.DelData(TableOrView, New Guid(PrimKey))
    End Sub
End Class
