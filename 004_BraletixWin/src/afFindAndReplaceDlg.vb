Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports Braletix.Win.Controls
Imports Braletix.Win.Controls.Utils.afGrid
Imports Braletix.Win.Controls.Utils.afBandedGrid
''' <summary>
''' A find-and-replace dialog over one grid. Results are collected as (data row index, field name)
''' pairs, and only editable, bound columns backed by the DataTable are searched.
''' </summary>
Public Class afFindAndReplaceDlg

    'The grid to search through
    Private gGrid As afGrid
    Private gGridView As afGridView
    Private gBandedView As afBandedGridView

    'List of editable column fields
    Private gEditableColumns As List(Of String)

    'A List of all the rows and columns that contain the find value
    Private gSearchResults As List(Of KeyValuePair(Of Integer, String))

    'The currently selected cell.
    Private gSelectedCell As KeyValuePair(Of Integer, String)

    ' the selection in the grid
    Private gSelection
    Private gDataObject As Braletix.Win.Data.afDataObject

    ''' <summary>
    ''' pGrid's DefaultView must be an afGridView or an afBandedGridView. Otherwise no selection is
    ''' captured and the length check below fails.
    ''' </summary>
    Public Sub New(ByVal pGrid As afGrid)
        InitializeComponent()

        ' Get the grid view & the active cell
        If TypeOf pGrid.DefaultView Is afGridView Then
            gGridView = DirectCast(pGrid.DefaultView, afGridView)
            If gGridView.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.RowSelect Then
                gSelection = gGridView.GetSelectedRows
            Else
                gSelection = gGridView.GetSelectedCells
            End If
        ElseIf TypeOf pGrid.DefaultView Is afBandedGridView Then
            gBandedView = DirectCast(pGrid.DefaultView, afBandedGridView)
            If gBandedView.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.RowSelect Then
                gSelection = gBandedView.GetSelectedRows
            Else
                gSelection = gBandedView.GetSelectedCells
            End If
        End If

        ' If multiple cells are selected then set replace area to selected cell
        Me.cReplaceArea.EditValue = gSelection.length > 1
        Me.cReplaceArea.Properties.ReadOnly = Not gSelection.length > 1

        Me.gDataObject = pGrid.DataSource
        Me.gGrid = pGrid

        GetEditableColumns()
    End Sub

    'Determines all the editable columns on the grid and then saves them in a list
    'since we don't want to modify the columns, only the values.  This list
    'also allows us to loop through the columns because a grid.selectall or selectedblock
    'returns an oblist of cell objects which contains an unsorted list of column names
    Private Sub GetEditableColumns()
        Me.gEditableColumns = New List(Of String)
        If Me.gGridView IsNot Nothing Then
            Dim tColumn As afGridColumn
            For Each tColumn In Me.gGridView.Columns
                ' Only accept columns that are not unbound
                If tColumn.OptionsColumn.AllowEdit AndAlso tColumn.UnboundType = DevExpress.Data.UnboundColumnType.Bound Then
                    ' Values are written by field name, so the field must exist in the DataTable.
                    If Me.gDataObject.DataSource.Columns(tColumn.FieldName) IsNot Nothing Then
                        If tColumn.ColumnEdit Is Nothing OrElse Not Me.gGrid.TextEditDisabled(tColumn.ColumnEdit) Then
                            Me.gEditableColumns.Add(tColumn.FieldName)
                        End If
                    End If
                End If
            Next
        Else
            Dim tColumn As afBandedGridColumn
            For Each tColumn In Me.gBandedView.Columns
                ' Only accept columns that are not unbound
                If tColumn.OptionsColumn.AllowEdit AndAlso tColumn.ColIndex >= 0 AndAlso tColumn.UnboundType = DevExpress.Data.UnboundColumnType.Bound Then
                    If Me.gDataObject.DataSource.Columns(tColumn.FieldName) IsNot Nothing Then
                        If tColumn.ColumnEdit Is Nothing OrElse Not Me.gGrid.TextEditDisabled(tColumn.ColumnEdit) Then
                            Me.gEditableColumns.Add(tColumn.FieldName)
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    Private Sub cButtonFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cButtonFind.Click
        Dim dt As DataTable = gDataObject.DataSource

        If cFindBox.EditValue Is Nothing Then Return 'No text in the find box, do nothing

        If gSearchResults Is Nothing Then
            gSearchResults = New List(Of KeyValuePair(Of Integer, String))

            ' A GridCell array means the grid is in cell-select mode. Otherwise the selection
            ' holds row handles from GetSelectedRows.
            If CType(cReplaceArea.EditValue, Boolean) AndAlso TypeOf gSelection Is GridCell() Then ' Search in selected block
                Me.SearchInSelectedBlock(gGrid.DefaultView)
            ElseIf CType(cReplaceArea.EditValue, Boolean) Then ' Search in selected rows        
                Me.SearchInSelectedRows(gGrid.DefaultView)
            Else      ' search in whole grid
                SearchInWholeGrid()
            End If
        End If

        If gSearchResults.Count > 0 Then
            'Found a value so let's select it.
            If Me.gGridView IsNot Nothing Then
                ' Result keys are data-source row indexes, not row handles, so they are turned
                ' back into handles here. The same index also addresses DataTable.Rows in the
                ' Replace handler.
                Me.gGridView.FocusedRowHandle = Me.gGridView.GetRowHandle(Me.gSearchResults.Item(0).Key)
                Me.gGridView.FocusedColumn = Me.gGridView.Columns.ColumnByFieldName(Me.gSearchResults.Item(0).Value)
                ' When searching all cells, the selection is moved to the single found cell. When
                ' searching a selection, the selection is kept so the search area stays visible,
                ' and in cell mode the editor is opened on the match.
                If cReplaceArea.EditValue = False Then
                    Me.gGridView.ClearSelection()
                    Me.gGridView.SelectCell(Me.gGridView.FocusedRowHandle, Me.gGridView.FocusedColumn)
                ElseIf Me.gGridView.OptionsSelection.MultiSelectMode = GridMultiSelectMode.CellSelect Then
                    Me.gGridView.ShowEditor()
                End If
            ElseIf Me.gBandedView IsNot Nothing Then
                Me.gBandedView.FocusedRowHandle = Me.gBandedView.GetRowHandle(Me.gSearchResults.Item(0).Key)
                Me.gBandedView.FocusedColumn = Me.gBandedView.Columns.ColumnByFieldName(Me.gSearchResults.Item(0).Value)
                If cReplaceArea.EditValue = False Then
                    Me.gBandedView.ClearSelection()
                    Me.gBandedView.SelectCell(Me.gBandedView.FocusedRowHandle, Me.gBandedView.FocusedColumn)
                ElseIf Me.gBandedView.OptionsSelection.MultiSelectMode = GridMultiSelectMode.CellSelect Then
                    Me.gBandedView.ShowEditor()
                End If
            End If

            'Remove the selected cell from the list
            gSelectedCell = gSearchResults.Item(0)
            ' The result list works as a queue. Each Find Next takes the head, and the list is
            ' rebuilt only after it is set to Nothing: by a find-box change, after a Replace, or
            ' when it runs out.
            gSearchResults.RemoveAt(0)
        Else
            gSearchResults = Nothing
            gSelectedCell = Nothing
            If Me.gGridView IsNot Nothing Then
                ' When the search covered a multi-cell selection, that selection is left in place
                ' and only the editor is closed.
                If Me.gSelection.length <= 1 Then
                    Me.gGridView.ClearSelection()
                Else
                    Me.gGridView.CloseEditor()
                End If
            ElseIf Me.gBandedView IsNot Nothing Then
                If Me.gSelection.length <= 1 Then
                    Me.gBandedView.ClearSelection()
                Else
                    Me.gBandedView.CloseEditor()
                End If
            End If
            XtraMessageBox.Show("All visible rows have been searched.", "Finished the search")
        End If
    End Sub

    Private Sub SearchInSelectedBlock(ByRef pView As Object)
        Dim dt As DataTable = Me.gDataObject.DataSource  ' The datatable that contains the values

        For Each tGrid As Object In Me.gSelection
            If (tGrid.column.OptionsColumn.AllowEdit AndAlso (tGrid.column.ColumnEdit Is Nothing OrElse Not Me.gGrid.TextEditDisabled(tGrid.column))) AndAlso Me.gEditableColumns.Contains(tGrid.column.FieldName) Then
                If ValueFound(pView.GetRowCellValue(tGrid.RowHandle, tGrid.Column)) Then
                    Me.gSearchResults.Add(New KeyValuePair(Of Integer, String)(pView.GetDataSourceRowIndex(tGrid.RowHandle), tGrid.Column.FieldName))
                End If
            End If
        Next
    End Sub

    Private Sub SearchInSelectedRows(ByRef pView As Object)
        Dim dt As DataTable = Me.gDataObject.DataSource ' The datatable that contains the values
        For Each tRow As Object In Me.gSelection
            For Each tColumn As String In Me.gEditableColumns
                If ValueFound(pView.GetRowCellValue(tRow, tColumn)) Then
                    Me.gSearchResults.Add(New KeyValuePair(Of Integer, String)(pView.GetDataSourceRowIndex(tRow), tColumn))
                End If
            Next
        Next
    End Sub

    Private Sub SearchInWholeGrid()
        Dim dt As DataTable = Me.gDataObject.DataSource ' The datatable that contains the values
        Dim tDataRow As DataRow
        Dim tCounter As Integer = 0
        ' This walks the table in row order, not the grid's sort order, and the counter is the
        ' row's index in the table.
        For Each tDataRow In dt.Rows
            For Each tColumn As String In Me.gEditableColumns
                If ValueFound(tDataRow(tColumn)) Then
                    Me.gSearchResults.Add(New KeyValuePair(Of Integer, String)(tCounter, tColumn))
                End If
            Next
            tCounter += 1
        Next
    End Sub

    'This function will handle text, datetime, boolean and guid fields
    Private Function ValueFound(ByVal pValue As Object) As Boolean

        ' DBNull is none of the tested types, so blank cells always reach the last branch.
        If TypeOf pValue Is String Then
            'For strings fields we will compare text only
            If InStr(pValue.ToString, Me.cFindBox.Text, CompareMethod.Text) > 0 Then Return True
        ElseIf TypeOf pValue Is DateTime Then
            ' Field being compared is a DateTime;
            'If the find box is not a valid date then exit
            Dim tDate As DateTime
            If Not DateTime.TryParse(Me.cFindBox.EditValue, tDate) Then Return False

            'If field is not null and dates are equal then return true
            If Not IsDBNull(pValue) AndAlso DateDiff(DateInterval.Minute, CDate(pValue), tDate) = 0 Then Return True
        ElseIf TypeOf pValue Is Boolean Then
            'The field being compared is a boolean so see if value entered is "true" or "false"
            If StrComp(Me.cFindBox.EditValue.ToString.ToLower, "true") = 0 Or StrComp(Me.cFindBox.EditValue.ToString.ToLower, "false") = 0 Then
                If Not IsDBNull(pValue) AndAlso pValue = Me.cFindBox.EditValue Then Return True
            End If
        ElseIf TypeOf pValue Is Guid Then
            ' Lets not look thorugh guids for now.
            Return False
        Else
            ' Any exception from comparing mismatched types is swallowed, so such cells count as
            ' not found.
            Try
                If Not IsDBNull(pValue) AndAlso pValue = Me.cFindBox.EditValue Then Return True
                ' A blank cell matches only the literal "(Blank)", in any case.
                If IsDBNull(pValue) AndAlso String.Equals(Me.cFindBox.EditValue.ToString, "(Blank)", StringComparison.InvariantCultureIgnoreCase) Then Return True

            Catch ex As Exception

            End Try
        End If

        Return False
    End Function

    Private Sub cButtonReplace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cButtonReplace.Click
        If Not gSelectedCell.Value Is Nothing Then
            Dim row As DataRow = CType(gDataObject.DataSource, DataTable).Rows(gSelectedCell.Key)
            Dim value As Object = row(gSelectedCell.Value)
            Dim replacetext As String = Me.cReplaceBox.EditValue
            Dim replaceisdate As Boolean = False
            Dim tdate As Date
            ' When the replace text parses as a date, it is never written into columns other than
            ' string and date columns.
            replaceisdate = DateTime.TryParse(replacetext, tdate)

            Try

                ' Any open in-place editor is closed before the row is written underneath it.
                gGrid.DefaultView.CloseEditor()

                If TypeOf value Is String Then
                    row(gSelectedCell.Value) = Strings.Replace(row(gSelectedCell.Value).ToString, cFindBox.Text, cReplaceBox.Text, 1, -1, CompareMethod.Text)
                ElseIf Me.cReplaceBox.EditValue Is Nothing Then
                    row(gSelectedCell.Value) = Me.cReplaceBox.EditValue
                ElseIf TypeOf value Is DateTime Then
                    'Look to see what we are replacing with date type.
                    row(gSelectedCell.Value) = CDate(Me.cReplaceBox.EditValue)
                ElseIf IsDBNull(value) Then
                    If String.Equals(cFindBox.EditValue.ToString, "(Blank)", StringComparison.InvariantCultureIgnoreCase) Then
                        Try
                            If String.Equals(CType(Me.gDataObject.DataSource, DataTable).Columns(gSelectedCell.Value).DataType.Name, "String", StringComparison.InvariantCultureIgnoreCase) Then
                                row(gSelectedCell.Value) = Me.cReplaceBox.EditValue.ToString
                            ElseIf String.Equals(CType(Me.gDataObject.DataSource, DataTable).Columns(gSelectedCell.Value).DataType.Name, "DateTime", StringComparison.InvariantCultureIgnoreCase) Then
                                row(gSelectedCell.Value) = CDate(Me.cReplaceBox.EditValue)
                            ElseIf Not replaceisdate Then
                                row(gSelectedCell.Value) = Me.cReplaceBox.EditValue
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                ElseIf Not replaceisdate Then
                    row(gSelectedCell.Value) = Me.cReplaceBox.EditValue
                End If

                gSelectedCell = Nothing
                gDataObject.EndEdit()
                gSearchResults = Nothing

                ' Clearing the current cell and the results first makes Find Next search the
                ' edited data again and focus the next remaining match.
                cButtonFind_Click(Nothing, Nothing)
            Catch ex As Exception
                CR3.HandleException(ex)
            End Try

        End If
    End Sub

    Private Sub cButtonReplaceAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cButtonReplaceAll.Click
        If CType(cReplaceArea.EditValue, Boolean) AndAlso TypeOf gSelection Is GridCell() Then ' Search in selected block
            Me.ReplaceInSelectedBlock(gGrid.DefaultView)
        ElseIf CType(cReplaceArea.EditValue, Boolean) Then ' Search in selected rows        
            Me.ReplaceInSelectedRows(gGrid.DefaultView)
        Else      ' search in whole grid
            Me.ReplaceInWholeGrid()
        End If

        gSearchResults = Nothing
        gSelectedCell = Nothing

        XtraMessageBox.Show("Replace operation complete", "Finished Replacing")
    End Sub

    Private Sub ReplaceInSelectedBlock(ByRef pView As Object)
        Dim dt As DataTable = Me.gDataObject.DataSource  ' The datatable that contains the values
        Dim replacetext As String = Me.cReplaceBox.EditValue
        Dim replaceisdate As Boolean = False
        Dim tdate As Date
        replaceisdate = DateTime.TryParse(replacetext, tdate)
        pView.CloseEditor()

        For Each tGrid As Object In Me.gSelection
            If (tGrid.column.OptionsColumn.AllowEdit AndAlso (tGrid.column.ColumnEdit Is Nothing OrElse Not Me.gGrid.TextEditDisabled(tGrid.column))) AndAlso Me.gEditableColumns.Contains(tGrid.column.FieldName) Then
                Try
                    If Me.ValueFound(dt.Rows(pView.GetDataSourceRowIndex(tGrid.RowHandle)).Item(tGrid.Column.FieldName)) Then
                        Me.ReplaceValue(dt.Rows(pView.GetDataSourceRowIndex(tGrid.RowHandle)), tGrid.Column.FieldName, replaceisdate)
                        Me.gDataObject.EndEdit()
                    End If
                Catch ex As Exception
                    CR3.HandleException(ex)
                    ' The first failure is reported and stops the whole run. Earlier replacements
                    ' stay, and the completion message is still shown.
                    Return
                End Try
            End If
        Next
    End Sub

    Private Sub ReplaceInSelectedRows(ByRef pView As Object)
        Dim dt As DataTable = Me.gDataObject.DataSource ' The datatable that contains the values
        Dim replacetext As String = Me.cReplaceBox.EditValue
        Dim replaceisdate As Boolean = False
        Dim tdate As Date
        replaceisdate = DateTime.TryParse(replacetext, tdate)

        ' In row-select mode the selection holds integer row handles.
        For Each tRow As Int32 In Me.gSelection
            For Each tColumn As String In Me.gEditableColumns
                Try
                    If Me.ValueFound(dt.Rows(pView.GetDataSourceRowIndex(tRow)).Item(tColumn)) Then
                        Me.ReplaceValue(dt.Rows(pView.GetDataSourceRowIndex(tRow)), tColumn, replaceisdate)
                        Me.gDataObject.EndEdit()
                    End If
                Catch ex As Exception
                    CR3.HandleException(ex)
                    Return
                End Try
            Next
        Next
    End Sub

    Private Sub ReplaceInWholeGrid()
        Dim dt As DataTable = Me.gDataObject.DataSource ' The datatable that contains the values
        Dim replacetext As String = Me.cReplaceBox.EditValue
        Dim replaceisdate As Boolean = False
        Dim tdate As Date
        replaceisdate = DateTime.TryParse(replacetext, tdate)
        Dim tDataRow As DataRow

        For Each tDataRow In dt.Rows
            For Each tColumn As String In Me.gEditableColumns
                Try
                    If ValueFound(tDataRow.Item(tColumn)) Then
                        Me.ReplaceValue(tDataRow, tColumn, replaceisdate)
                        Me.gDataObject.EndEdit()
                    End If
                Catch ex As Exception
                    CR3.HandleException(ex)
                    Return
                End Try
            Next
        Next
    End Sub

    ' Replace Value with value from replace text box.
    'pRow is a referenced object to the row that contains the value to replace.
    ' pColumn is the name of the field to replace;
    ' pReplaceIsDate is whether the replace value should be considered a date or not.
    Private Sub ReplaceValue(ByRef pRow As DataRow, ByVal pColumn As String, ByVal pReplaceIsDate As Boolean)
        ' Any open in-place editor is closed before the row is written underneath it.
        gGrid.DefaultView.CloseEditor()

        If TypeOf pRow(pColumn) Is String Then
            ' String cells keep their text, and every occurrence of the find text, in any case,
            ' is swapped. For example, "abAB" with find "ab" and replace "x" becomes "xx".
            pRow(pColumn) = Strings.Replace(pRow(pColumn).ToString, Me.cFindBox.Text, Me.cReplaceBox.Text, 1, -1, CompareMethod.Text)
        ElseIf Me.cReplaceBox.EditValue Is Nothing Then
            pRow(pColumn) = Me.cReplaceBox.EditValue
        ElseIf TypeOf pRow(pColumn) Is DateTime Then
            'Look to see what we are replacing with date type.
            pRow(pColumn) = CDate(Me.cReplaceBox.EditValue)
        ElseIf TypeOf pRow(pColumn) Is Boolean Then
            pRow(pColumn) = Me.cReplaceBox.EditValue
        ElseIf TypeOf pRow(pColumn) Is Guid Then
            'Don't replace anything.  Not sure how to deal with row guids.
        Else
            Try
                ' A non-blank cell of another type is overwritten with the whole replace value.
                ' Exit Sub stops the blank-cell handling below from running.
                If Not IsDBNull(pRow(pColumn)) And pReplaceIsDate = False Then
                    pRow(pColumn) = Me.cReplaceBox.EditValue
                    Exit Sub
                End If
                ' Blank cells are filled only when the search was for "(Blank)". The conversion is
                ' chosen by the column's data type, and a failed conversion leaves the cell blank.
                If IsDBNull(pRow(pColumn)) AndAlso String.Equals(Me.cFindBox.EditValue.ToString, "(Blank)", StringComparison.InvariantCultureIgnoreCase) Then
                    ' handle replace when find is for blank values
                    Try
                        If String.Equals(CType(Me.gDataObject.DataSource, DataTable).Columns(pColumn).DataType.Name, "String", StringComparison.InvariantCultureIgnoreCase) Then
                            pRow(pColumn) = Me.cReplaceBox.Text
                        ElseIf String.Equals(CType(Me.gDataObject.DataSource, DataTable).Columns(pColumn).DataType.Name, "DateTime", StringComparison.InvariantCultureIgnoreCase) Then
                            pRow(pColumn) = CDate(Me.cReplaceBox.EditValue)
                        ElseIf Not pReplaceIsDate Then
                            pRow(pColumn) = Me.cReplaceBox.EditValue
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub
    Private Sub cFindBox_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cFindBox.EditValueChanged
        ' A new find text invalidates the queued results, so the next Find Next searches again.
        gSearchResults = Nothing
    End Sub

    ''' <summary>
    ''' Choosing the selected area puts the captured selection back, because a search over all cells
    ''' clears it.
    ''' </summary>
    Private Sub cReplaceArea_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cReplaceArea.EditValueChanged
        Dim view As Object

        If Me.gGrid IsNot Nothing Then
            view = Me.gGrid.DefaultView

            If CType(Me.cReplaceArea.EditValue, Boolean) Then
                view.ClearSelection()
                If TypeOf gSelection Is GridCell() Then
                    For Each tGrid As Object In gSelection
                        view.SelectCell(tGrid)
                    Next
                Else
                    For Each tRow As Object In gSelection
                        view.SelectRow(tRow)
                    Next
                End If
            Else
                view.ClearSelection()
            End If
        End If
    End Sub

    Private Sub afFindAndReplaceDlg_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim view As Object = Me.gGrid.DefaultView
        ' Closes any editor left open on the grid when the dialog goes away.
        view.CloseEditor()
    End Sub
End Class
