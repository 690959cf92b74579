' Extends the DevExpress grid with three pieces: a column type that carries a vertical alignment
' setting, a column collection that creates that column type, and a key handler for grid views.
' The handler first lets the base handler process the key. It then turns Delete into one of three
' actions: clearing a single selected cell, clearing the auto-filter row, or deleting the selected
' rows from both the database and the bound DataTable through the view's afDataObject. Ctrl+/
' copies the focused column's value from the row above into the focused row.
Imports DevExpress.XtraGrid
Imports DevExpress.XtraEditors

Namespace Controls.Utils.afGrid
Public Class afGridColumn
    Inherits DevExpress.XtraGrid.Columns.GridColumn

    Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Stays empty until the property is first read or written; reading an unset value stores Top,
    ''' matching the declared default.
    ''' </summary>
    Private gColVAlign As Nullable(Of Integer)

    <System.ComponentModel.Category("Properties")> _
    <System.ComponentModel.Description("Set the vertical alignment of the cell content.")> _
    <System.ComponentModel.DefaultValue(DevExpress.Utils.VertAlignment.Top)> _
    Public Property ColVAlign() As DevExpress.Utils.VertAlignment
        Get
            If Not gColVAlign.HasValue Then
                gColVAlign = DevExpress.Utils.VertAlignment.Top
            End If
            Return gColVAlign
        End Get
        Set(ByVal Value As DevExpress.Utils.VertAlignment)

            gColVAlign = Value
        End Set
    End Property


End Class

Public Class afGridColumnCollection
    Inherits DevExpress.XtraGrid.Columns.GridColumnCollection

    Sub New(ByVal view As DevExpress.XtraGrid.Views.Base.ColumnView)
        MyBase.New(view)
    End Sub

    ''' <summary>
    ''' Overriding CreateColumn makes the columns this collection creates afGridColumn instances, so
    ''' they expose ColVAlign.
    ''' </summary>
    Protected Overrides Function CreateColumn() As DevExpress.XtraGrid.Columns.GridColumn
        Return New afGridColumn
    End Function
End Class
Public Class afGridHandler
    Inherits DevExpress.XtraGrid.Views.Grid.Handler.GridHandler

    Private ReadOnly gQuickFilterRowID As Integer = DevExpress.XtraGrid.GridControl.AutoFilterRowHandle


    Sub New(ByVal gridView As DevExpress.XtraGrid.Views.Grid.GridView)
        MyBase.New(gridView)
    End Sub

    ''' <summary>
    ''' Runs the base handling first, so keys keep their normal grid behaviour before the Delete and
    ''' Ctrl+/ extensions run. Delete is handled only in the normal view state and never on grids
    ''' flagged IsNavGrid.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)

        MyBase.OnKeyDown(e)

        'Delete Record on GridControl
        If e.KeyData = System.Windows.Forms.Keys.Delete And View.State = DevExpress.XtraGrid.Views.Grid.GridState.Normal AndAlso _
            Not DirectCast(View.GridControl, Braletix.Win.Controls.afGrid).IsNavGrid Then

            ' With exactly one selected cell in cell-select mode and more than one visible column,
            ' Delete clears that cell's value instead of deleting the row. The column and the view
            ' must both allow editing, otherwise nothing happens.
            If View.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CellSelect _
                AndAlso View.GetSelectedCells.Length = 1 AndAlso View.VisibleColumns.Count > 1 Then
                Dim gcell As DevExpress.XtraGrid.Views.Base.GridCell = View.GetSelectedCells()(0)
                If gcell.Column.OptionsColumn.AllowEdit AndAlso Not gcell.Column.OptionsColumn.ReadOnly _
                     AndAlso View.OptionsBehavior.Editable Then
                    View.SetRowCellValue(gcell.RowHandle, gcell.Column, Nothing)
                End If
            Else

                ' Row deletion needs the view bound to an afDataObject wrapping a DataTable, with
                ' deletes allowed on both the table's default view and the afDataObject; otherwise
                ' Delete does nothing here.
                If TypeOf View.DataSource Is Data.afDataObject AndAlso _
                    TypeOf DirectCast(View.DataSource, Data.afDataObject).DataSource Is DataTable AndAlso _
                    DirectCast(DirectCast(View.DataSource, Data.afDataObject).DataSource, DataTable).DefaultView.AllowDelete AndAlso _
                    DirectCast(View.DataSource, Data.afDataObject).AllowDelete Then

                    ' On the auto-filter row, Delete removes all column filters and reloads the
                    ' data source rather than deleting records.
                    If View.FocusedRowHandle = DevExpress.XtraGrid.GridControl.AutoFilterRowHandle Then

                        If TypeOf View.DataSource Is Data.afDataObject AndAlso _
                           TypeOf DirectCast(View.DataSource, Data.afDataObject).DataSource Is DataTable Then
                            View.ClearColumnsFilter()
                            DirectCast(View.DataSource, Data.afDataObject).RefreshDataSource()
                        End If

                    Else

                        ' The confirmation box is skipped when the grid has
                        ' DeleteConfirmationDisable set; answering No ends the handling.
                        If DirectCast(View.GridControl, Braletix.Win.Controls.afGrid).DeleteConfirmationDisable OrElse _
                            XtraMessageBox.Show("Are you sure you want to delete the selected rows?", "Confirm", MessageBoxButtons.YesNo) = DialogResult.Yes Then


                            'Safeguarding against crash in cases where selection is not present.
                            If View.GetSelectedRows().Length = 0 Then
                                View.SelectRow(View.FocusedRowHandle)
                            End If

                            'Check for BI-Af0012589@Bug Integrator
                            ' Updating and Refreshing Grid after Delete record.

                            'Multiselect delete fix
                            Dim RecordSource As Braletix.Common.Data.afRecordSource

                            Dim dr As DataRow()
                            Dim i As Integer = 0
                            Dim row As DataRow
                            Dim j As Integer

                            ' All DataRows are taken before any removal, since removing rows
                            ' shifts table indexes. Each row handle is mapped to its DataRow by the
                            ' view, and group rows are skipped.
                            Dim arr As Integer() = View.GetSelectedRows()

                            ' Sized for every selected handle first, then trimmed to the rows
                            ' actually found: three selected handles where one is a group row give
                            ' i = 2 and a two-element array.
                            ReDim dr(arr.Length - 1)

                            'Initialize all datarows
                            For Each rowhandle As Integer In arr

                                Dim selRow As DataRow = View.GetDataRow(rowhandle)
                                If selRow IsNot Nothing Then
                                    dr(i) = selRow
                                    i += 1
                                End If

                            Next

                            ' When no handle maps to a DataRow, i is 0 and this yields an empty
                            ' array, so the delete loop does nothing.
                            ReDim Preserve dr(i - 1)

                            RecordSource = DirectCast(View.DataSource, Braletix.Win.Data.afDataObject).RecordSource

                            ' The afDataObject's change handling is switched off while rows are
                            ' deleted, and switched back on both after the loop and before the
                            ' Abort exit.
                            DirectCast(View.DataSource, Braletix.Win.Data.afDataObject).ignoreChanges = True

                            For j = 0 To dr.Length - 1
                                row = dr(j)

                                Try
                                    ' The database row is removed from UniqueTable, or from
                                    ' ViewName when UniqueTable is empty, keyed by the row's
                                    ' PrimKey value. The DataTable row is removed only after that
                                    ' call succeeds, so a failed delete leaves the row in the
                                    ' grid.
                                    Braletix.Common.Data.afAccessLayer.DelData(IIf(String.IsNullOrEmpty(RecordSource.UniqueTable), RecordSource.ViewName, RecordSource.UniqueTable), row("PrimKey").ToString)
                                    DirectCast(DirectCast(View.DataSource, Data.afDataObject).DataSource, DataTable).Rows.Remove(row)
                                Catch ex As Exception
                                    ' Retry decrements j so the For loop's increment lands on the
                                    ' same row again. Ignore moves on and keeps the failed row.
                                    ' Abort stops, and rows already deleted stay deleted.
                                    Dim r As DialogResult = CR3.HandleException(ex, Nothing, False, MessageBoxButtons.AbortRetryIgnore)
                                    If r = DialogResult.Retry Then
                                        j -= 1
                                    ElseIf r = DialogResult.Abort Then
                                        DirectCast(View.DataSource, Braletix.Win.Data.afDataObject).ignoreChanges = False
                                        Exit Sub
                                    ElseIf r = DialogResult.Ignore Then
                                    End If
                                End Try

                            Next

                            DirectCast(View.DataSource, Braletix.Win.Data.afDataObject).ignoreChanges = False

                        End If
                    End If
                End If
            End If 'End CellSelect


            'Auto Enter previous row value
        End If 'endiff delete
        ' Ctrl+/ (OemQuestion) is only acted on in the normal view state.
        If e.Control AndAlso View.State = DevExpress.XtraGrid.Views.Grid.GridState.Normal Then

            Select Case e.KeyCode

                Case Keys.OemQuestion
                    ' The copy needs a row above, so the handle must be at least 1 and below
                    ' RowCount, and the focused column must be editable. For example, with row
                    ' handle 3 focused, the cell takes row 2's value in the same column. The
                    ' new-item row passes this outer check but is excluded by the inner one, so
                    ' nothing is copied on it.
                    If View.FocusedRowHandle > 0 OrElse _
                        View.FocusedRowHandle = DevExpress.XtraGrid.GridControl.NewItemRowHandle Then
                        'bei Filterzeile immer Daten vom letzten Satz übernehmen

                        If View.FocusedRowHandle < View.RowCount AndAlso Not View.FocusedColumn Is Nothing AndAlso Not View.FocusedColumn.ReadOnly AndAlso _
                            Not View.FocusedColumn.OptionsColumn.ReadOnly AndAlso _
                            View.FocusedColumn.OptionsColumn.AllowEdit AndAlso View.FocusedRowHandle <> DevExpress.XtraGrid.GridControl.NewItemRowHandle Then

                            ' Writes straight into the DataRow, indexed by the grid column's
                            ' ColumnHandle rather than going through SetRowCellValue, so grid
                            ' column handles must match the table's column positions.
                            View.GetDataRow(View.FocusedRowHandle)(View.FocusedColumn.ColumnHandle) = View.GetDataRow(View.FocusedRowHandle - 1)(View.FocusedColumn.ColumnHandle)
                        End If

                    End If
            End Select

        End If
    End Sub

End Class

End Namespace
