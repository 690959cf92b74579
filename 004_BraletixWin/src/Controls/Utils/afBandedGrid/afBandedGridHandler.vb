' Extends banded-grid keyboard handling with two Ctrl shortcuts, each acting only when the view is
' in its normal state after the base handler has run. Ctrl+Delete clears a single selected
' editable cell. Otherwise it deletes the selected rows from the database through
' afDataDictionary, then from the local DataTable wrapped by an afDataObject. During that deletion
' the data object's IgnoreChanges flag is raised and lowered around the work. Ctrl+/ copies the
' value of the row above into the focused cell.
Imports DevExpress.XtraGrid.Views.BandedGrid.Handler
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Base
Imports System.Windows.Forms
Imports DevExpress.XtraGrid.Views.Grid
Imports Braletix.Common.Data
Imports Braletix.Win.Controls

Namespace Controls.Utils.afBandedGrid
    Public Class afBandedGridHandler
        Inherits DevExpress.XtraGrid.Views.BandedGrid.Handler.BandedGridHandler
        Public Sub New(ByVal gridView As GridView)
            MyBase.New(gridView)
        End Sub

        Protected Overloads Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            ' Matches exactly Ctrl+Delete with no other modifiers; navigation grids are skipped
            ' entirely.
            If e.KeyData = (Keys.Control Or Keys.Delete) AndAlso View.State = BandedGridState.Normal Then
                If CType(View.GridControl, Controls.afGrid).IsNavGrid = False Then
                    ' Single-cell case: with cell selection, one selected cell and more than one
                    ' visible column, the cell value is set to Nothing instead of deleting rows.
                    If View.OptionsSelection.MultiSelectMode = GridMultiSelectMode.CellSelect AndAlso View.GetSelectedCells.Length = 1 AndAlso View.VisibleColumns.Count > 1 Then
                        Dim vc As GridCell = View.GetSelectedCells()(0)
                        If vc.Column.OptionsColumn.AllowEdit AndAlso vc.Column.OptionsColumn.ReadOnly = False AndAlso View.OptionsBehavior.Editable Then
                            View.SetRowCellValue(vc.RowHandle, vc.Column, Nothing)
                        End If
                    ElseIf TypeOf View.DataSource Is Data.afDataObject AndAlso TypeOf CType(View.DataSource, Data.afDataObject).DataSource Is DataTable AndAlso DirectCast(CType(View.DataSource, Data.afDataObject).DataSource, DataTable).DefaultView.AllowDelete AndAlso CType(View.DataSource, Data.afDataObject).AllowDelete Then
                        ' On the new-item row nothing is deleted; filters are cleared and the data
                        ' object is refreshed instead.
                        If View.FocusedRowHandle = GridControl.NewItemRowHandle Then
                            If TypeOf View.DataSource Is Data.afDataObject AndAlso TypeOf CType(View.DataSource, Data.afDataObject).DataSource Is DataTable Then
                                View.ClearColumnsFilter()
                                CType(View.DataSource, Data.afDataObject).RefreshDataSource()
                            End If
                        ElseIf XtraMessageBox.Show("Are you sure you want to delete the selected rows?", "Confirm", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                            Dim i As Integer()
                            Dim row As DataRow()
                            ' Handles are turned into DataRow references first, because removing
                            ' rows shifts row handles and later handles would point at the wrong
                            ' rows.
                            i = View.GetSelectedRows 'obtain the selected rows
                            ReDim row(i.Length - 1)

                            Dim z As Integer = 0
                            For Each I2 As Integer In i
                                row(z) = View.GetDataRow(I2)
                                z += 1
                            Next
                            Dim dbRecordSource As afRecordSource = CType(View.DataSource, Data.afDataObject).RecordSource
                            ' Raised for the whole loop; every exit path below lowers it again.
                            CType(View.DataSource, Data.afDataObject).IgnoreChanges = True

                            For n As Integer = 0 To row.Length - 1
                                Dim r As DataRow = row(n)
                                ' Handles with no DataRow behind them, such as group rows, are
                                ' skipped.
                                If r Is Nothing Then Continue For
                                Try
                                    ' The target table is uniqueTable, or ViewName when
                                    ' uniqueTable is empty, keyed by the row's PrimKey value. The
                                    ' local row is removed only after this call succeeds.
                                    afDataDictionary.DeleteData(CStr(IIf(String.IsNullOrEmpty(dbRecordSource.uniqueTable), dbRecordSource.ViewName, dbRecordSource.uniqueTable)), CStr(r("PrimKey")))
                                    CType(View.DataSource, Data.afDataObject).DataSource.Rows.Remove(r)


                                Catch ex As Exception
                                    ' Retry decrements n so the loop runs the same row again;
                                    ' Ignore moves on to the next row.
                                    Dim dlReturn As DialogResult = DirectCast(CR3.HandleException(ex, Nothing, True, MessageBoxButtons.AbortRetryIgnore), DialogResult)
                                    If dlReturn = Windows.Forms.DialogResult.Retry Then
                                        n -= 1
                                    ElseIf dlReturn = Windows.Forms.DialogResult.Abort Then
                                        ' Abort leaves the remaining rows undeleted and the rows
                                        ' already removed stay removed.
                                        CType(View.DataSource, Data.afDataObject).IgnoreChanges = False

                                        Return

                                    ElseIf dlReturn = Windows.Forms.DialogResult.Ignore Then
                                        'Continue to next currenly not needing take further step

                                    End If
                                End Try


                            Next

                            CType(View.DataSource, Data.afDataObject).IgnoreChanges = False
                        End If
                    End If
                End If
            End If
            ' Ctrl+/ (the OemQuestion key) copies a value down from the row above.
            If e.Control AndAlso View.State = BandedGridState.Normal Then
                Select Case e.KeyCode
                    Case Keys.OemQuestion
                        ' Handle 0 has no row above it. The new-item row passes this test but is
                        ' rejected by the next check.
                        If View.FocusedRowHandle > 0 OrElse View.FocusedRowHandle = GridControl.NewItemRowHandle Then
                            If View.FocusedRowHandle < CType(View, GridView).RowCount AndAlso (Not View.FocusedColumn Is Nothing) AndAlso (View.FocusedColumn.ReadOnly = False AndAlso View.FocusedColumn.OptionsColumn.ReadOnly = False AndAlso View.FocusedColumn.OptionsColumn.AllowEdit = True AndAlso View.FocusedRowHandle <> GridControl.NewItemRowHandle) Then
                                ' For example, with focus on row handle 3, the value from handle 2
                                ' is written into the same column, indexed by ColumnHandle in the
                                ' DataRow.
                                View.GetDataRow(View.FocusedRowHandle)(View.FocusedColumn.ColumnHandle) = View.GetDataRow(View.FocusedRowHandle - 1)(View.FocusedColumn.ColumnHandle)
                            End If
                        End If
                End Select
            End If
        End Sub

    End Class
End Namespace'Braletix.Win.Controls.Utils.afBandedGrid
