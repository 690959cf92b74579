' Banded grid column whose constructor turns off immediate auto-filter updating, so auto-filter
' text is not applied while it is typed.
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraEditors
Imports System.Windows.Forms
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo

Namespace Controls.Utils.afBandedGrid
    Public Class afBandedGridColumn
        Inherits DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn

        Public Sub New()
            MyBase.New()
            OptionsFilter.ImmediateUpdateAutoFilter = False
        End Sub

    End Class

End Namespace
