Namespace Controls.Utils.afGrid
    ''' <summary>Painter of an afGridView (the grid's own drawing).</summary>
    Public Class afGridPainter
        Inherits DevExpress.XtraGrid.Views.Grid.Drawing.GridPainter

        Public Sub New(ByVal view As afGridView)
            MyBase.New(view)
        End Sub
    End Class
End Namespace
