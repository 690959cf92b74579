' Column collection for a banded view that makes each column it creates an afBandedGridColumn, so
' those columns carry that class's deferred auto-filter setting.
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraEditors
Imports System.Windows.Forms

Namespace Controls.Utils.afBandedGrid
    Public Class afBandedGridColumnCollection
        Inherits DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumnCollection

        Public Sub New(ByVal view As DevExpress.XtraGrid.Views.Base.ColumnView)
            MyBase.New(view)
        End Sub

        ''' <summary>
        ''' Factory override the base collection calls when it needs a new column.
        ''' </summary>
        Protected Overrides Function CreateColumn() As DevExpress.XtraGrid.Columns.GridColumn
            Return New afBandedGridColumn()
        End Function
    End Class
End Namespace'Braletix.Win.Controls.Utils.afBandedGrid
