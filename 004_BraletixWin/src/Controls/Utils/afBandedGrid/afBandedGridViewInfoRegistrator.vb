Namespace Controls.Utils.afBandedGrid
    ''' <summary>
    ''' Makes "afBandedGridView" known to the grid: the view, its handler (afBandedGridHandler),
    ''' painter and view info.
    ''' </summary>
    Public Class afBandedGridViewInfoRegistrator
        Inherits DevExpress.XtraGrid.Registrator.BandedGridInfoRegistrator

        ''' <summary>
        ''' The grid asks the registrator for the handler, painter, view info and view of this kind,
        ''' and only the handler and the view are custom types here. The handler receives the view
        ''' as a GridView, so a view not derived from GridView makes the cast throw.
        ''' </summary>
        Public Overrides Function CreateHandler(ByVal view As DevExpress.XtraGrid.Views.Base.BaseView) As DevExpress.XtraGrid.Views.Base.Handler.BaseViewHandler
            Return New afBandedGridHandler(CType(view, DevExpress.XtraGrid.Views.Grid.GridView))
        End Function

        ''' <summary>
        ''' The stock banded painter is used here, and the stock banded view info below; both cast
        ''' the view to BandedGridView.
        ''' </summary>
        Public Overrides Function CreatePainter(ByVal view As DevExpress.XtraGrid.Views.Base.BaseView) As DevExpress.XtraGrid.Views.Base.BaseViewPainter
            Return New DevExpress.XtraGrid.Views.BandedGrid.Drawing.BandedGridPainter(CType(view, DevExpress.XtraGrid.Views.BandedGrid.BandedGridView))
        End Function

        Public Overrides Function CreateView(ByVal grid As DevExpress.XtraGrid.GridControl) As DevExpress.XtraGrid.Views.Base.BaseView
            Return New afBandedGridView(grid)
        End Function

        Public Overrides Function CreateViewInfo(ByVal view As DevExpress.XtraGrid.Views.Base.BaseView) As DevExpress.XtraGrid.Views.Base.ViewInfo.BaseViewInfo
            Return New DevExpress.XtraGrid.Views.BandedGrid.ViewInfo.BandedGridViewInfo(CType(view, DevExpress.XtraGrid.Views.BandedGrid.BandedGridView))
        End Function

        ''' <summary>
        ''' The name under which these factories are registered with the grid.
        ''' </summary>
        Public Overrides ReadOnly Property ViewName() As String
            Get
                Return "afBandedGridView"
            End Get
        End Property
    End Class
End Namespace
