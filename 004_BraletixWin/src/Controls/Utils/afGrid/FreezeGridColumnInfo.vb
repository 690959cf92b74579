' Pairs a DevExpress grid column with a FixedStyle value, both kept in public fields that the
' constructor fills.
Imports DevExpress.XtraGrid.Columns

Namespace Controls.Utils.afGrid
    Friend Class FreezeGridColumnInfo
        Public Style As FixedStyle
        Public Column As GridColumn

        Public Sub New(ByVal pColumn As GridColumn, ByVal pStyle As FixedStyle)
            Column = pColumn
            Style = pStyle
        End Sub
    End Class
End Namespace
