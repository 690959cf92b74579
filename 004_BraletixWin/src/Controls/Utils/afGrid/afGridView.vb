' A DevExpress grid view that pushes filtering, sorting and distinct-value lookups through to an
' afDataObject data source, in addition to the grid's own handling. When the active filter
' changes, the view's criteria tree is translated into a filter string on the data object's record
' source and the data is refreshed. Sorting triggers a refresh in the same way, and both are
' skipped while rows are grouped. The public flags gAfIsSorting and gAfIsFiltering carry state
' from the sorting and filter events into OnAfterSorting. The view also adds column-menu commands,
' keeps its layout in the registry once LoadLayout has run, and drives a right-click popup menu
' whose items follow the data object's permissions.
Imports System.IO
Imports Braletix.Win.Data.Utils
Imports Braletix.Win.Localization
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraGrid.Localization
Imports DevExpress.XtraGrid.Menu
Imports DevExpress.Data.Filtering
Imports DevExpress.Utils
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraGrid.Base
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraBars
Imports System.Drawing.Printing

Namespace Controls.Utils.afGrid
    Public Class afGridView
        Inherits DevExpress.XtraGrid.Views.Grid.GridView

        ''' <summary>
        ''' Row index taken from the last SelectionChanged event and read back through SelectedRow.
        ''' </summary>
        Private gSelectedRow As Integer
        Private components As System.ComponentModel.IContainer
        Private gContextMenu As ContextMenu
        ''' <summary>
        ''' Holds the most recent column-panel menu handed to ShowGridMenu, kept after the handler
        ''' returns.
        ''' </summary>
        Private gDevexMenu As Object
        Private gRow As Object() = Nothing
        Private gRowPos As Integer
        ''' <summary>
        ''' These events shadow the base MouseUp and MouseDown. They are raised with the view itself
        ''' as sender, both for the grid and for an open cell editor, whose mouse events
        ''' ActiveEditorShown routes to the same handlers.
        ''' </summary>
        Public Event MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        Public Event MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        ''' <summary>
        ''' Set to True by the StartSorting handler and reset by OnAfterSorting, so each sort leads
        ''' to one refresh of the data object.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> Public gAfIsSorting As Boolean
        <System.ComponentModel.Browsable(False)> Public gAfIsGrouping As Boolean
        ''' <summary>
        ''' Reflects whether a non-empty column filter is active, as set in ApplyColumnsFilter once
        ''' the view is initialized. OnAfterSorting skips its refresh while this is True, and
        ''' OnActiveFilterChanged clears it after pushing a new filter string.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> Public gAfIsFiltering As Boolean
        ''' <summary>
        ''' Registry key used for layout persistence. It stays empty until LoadLayout builds it, and
        ''' while it is empty the Layout handler saves nothing.
        ''' </summary>
        Private gLayoutKey As String = String.Empty
        ''' <summary>
        ''' Snapshot of the layout taken at the start of LoadLayout, before any saved layout is
        ''' applied; RestoreLayout replays it.
        ''' </summary>
        Private gOriginalLayoutStream As New MemoryStream

        ''' <summary>
        ''' Kept in step by afGridView_SelectionChanged; assigning a value only changes the stored
        ''' number, not the grid's selection.
        ''' </summary>
        Public Property SelectedRow() As Integer
            Get
                Return gSelectedRow
            End Get
            Set(ByVal Value As Integer)
                gSelectedRow = Value
            End Set
        End Property


        Protected Overrides ReadOnly Property ViewName() As String
            Get
                Return "afGridView"
            End Get
        End Property

        <System.ComponentModel.Browsable(False)> Public Property afContextMenu() As ContextMenu
            Get
                Return gContextMenu
            End Get
            Set(ByVal Value As ContextMenu)
                gContextMenu = Value
            End Set
        End Property

        ''' <summary>
        ''' Starts the view with no owner grid control by passing a typed Nothing to the other
        ''' constructor.
        ''' </summary>
        Sub New()
            MyClass.New(CType(Nothing, DevExpress.XtraGrid.GridControl))
        End Sub

        Sub New(ByVal ownerGrid As DevExpress.XtraGrid.GridControl)
            MyBase.New(ownerGrid)
        End Sub

        Private Sub ShowPopup()
            ShowEditor()
            CType(Me.ActiveEditor, PopupBaseEdit).ShowPopup()
        End Sub

        ''' <summary>
        ''' Runs when a row fails validation. The user is asked whether to keep the current record
        ''' despite the error text. Yes sets ExceptionMode.Ignore. No sets NoAction and, for a real
        ''' data row, writes the values saved before editing back into the underlying DataTable.
        ''' </summary>
        Private Sub afGridView_InvalidRowException(ByVal sender As Object, ByVal e As InvalidRowExceptionEventArgs) Handles MyBase.InvalidRowException

            ' The localized message is a format string whose placeholder receives the validation
            ' error text.
            If XtraMessageBox.Show(String.Format(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afForm_SaveCurrentRecord), e.ErrorText), VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afForm_SaveCurrentRecordTitle), MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then

                e.ExceptionMode = ExceptionMode.Ignore
            Else
                e.ExceptionMode = ExceptionMode.NoAction
                ' Negative handles belong to group rows and the grid's special rows (new-item,
                ' auto-filter), which have no data row to restore.
                If e.RowHandle >= 0 Then
                    ' The current row is put into edit mode before its values are overwritten
                    ' below.
                    CType(Me.DataSource, Data.afDataObject).CurrentRow.BeginEdit()
                    ' Only when the data object holds a snapshot of the row's values from before
                    ' the edit is anything written back; otherwise the row stays as the user left
                    ' it.
                    If CType(Me.DataSource, Data.afDataObject).BeforeSaveRowValues IsNot Nothing Then
                        ' AllowUpdate is switched off around the writes and set to True again once
                        ' the loop ends.
                        CType(Me.DataSource, Data.afDataObject).AllowUpdate = False

                        ' Values are restored by ordinal position: snapshot entry i goes into
                        ' column i of the DataTable row, so the snapshot must follow the table's
                        ' column order. For example, a three-column table expects a three-entry
                        ' snapshot.
                        For i As Integer = 0 To CType(Me.DataSource, Data.afDataObject).BeforeSaveRowValues.Length - 1
                            ' The target row is located by BeforeSaveRowIndex; when that index is
                            ' -1 the loop writes nothing.
                            If CType(Me.DataSource, Data.afDataObject).BeforeSaveRowIndex > -1 Then
                                CType(CType(Me.DataSource, Data.afDataObject).DataSource, DataTable).Rows(CType(Me.DataSource, Data.afDataObject).BeforeSaveRowIndex).Item(i) = CType(Me.DataSource, Data.afDataObject).BeforeSaveRowValues(i)
                            End If
                        Next i
                        CType(Me.DataSource, Data.afDataObject).AllowUpdate = True
                    End If
                End If

            End If

        End Sub



        ''' <summary>
        ''' ControllerRow is the row handle the selection change applies to; it is stored so callers
        ''' can read it through SelectedRow.
        ''' </summary>
        Private Sub afGridView_SelectionChanged(ByVal sender As Object, ByVal e As DevExpress.Data.SelectionChangedEventArgs) Handles MyBase.SelectionChanged

            Me.SelectedRow = e.ControllerRow

        End Sub

        ''' <summary>
        ''' Informs the afDataObject when focus moves onto the new-item row (True) or leaves it
        ''' (False). Moves between ordinary rows are not reported, and other data sources are
        ''' ignored.
        ''' </summary>
        Private Sub NewRowEntered(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles MyBase.FocusedRowChanged

            If TypeOf Me.DataSource Is Data.afDataObject Then
                If e.FocusedRowHandle = DevExpress.XtraGrid.GridControl.NewItemRowHandle Then
                    ' DataSource is typed as Object, so this call is late-bound and resolves on
                    ' the afDataObject at run time.
                    Me.DataSource.NewRowFocusChanged(True)
                ElseIf e.PrevFocusedRowHandle = DevExpress.XtraGrid.GridControl.NewItemRowHandle Then
                    Me.DataSource.NewRowFocusChanged(False)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Opens the cell editor as soon as a column gains focus, so the user can type without
        ''' clicking first. This happens only on a data row (handle above -1), for an editable
        ''' column, when no editor is already open.
        ''' </summary>
        Private Sub afGridView_FocusedColumnChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.FocusedColumnChangedEventArgs) Handles MyBase.FocusedColumnChanged

            If sender.FocusedRowHandle > -1 Then
                If e.FocusedColumn IsNot Nothing Then
                    If e.FocusedColumn.OptionsColumn.AllowEdit Then
                        If Me.ActiveEditor Is Nothing Then
                            ' Columns whose effective editor is a check box are left closed; a
                            ' column with no repository item still gets the default editor opened.
                            If e.FocusedColumn.RealColumnEdit Is Nothing OrElse Not (TypeOf (e.FocusedColumn.RealColumnEdit) Is RepositoryItemCheckEdit) Then

                                ' ShowEditor opens the editor for the focused cell, which is why
                                ' focusing another column moves straight into editing.
                                ShowEditor()

                            End If
                        End If
                    End If
                End If
            End If

        End Sub

        ''' <summary>
        ''' The grid's data handling goes through afGridViewDataController instead of the default
        ''' controller.
        ''' </summary>
        Protected Overrides Function CreateDataController() As DevExpress.Data.BaseGridController
            Return New afGridViewDataController
        End Function

        ''' <summary>
        ''' Columns are created through afGridColumnCollection; OnLoaded casts every column to
        ''' afGridColumn.
        ''' </summary>
        Protected Overrides Function CreateColumnCollection() As DevExpress.XtraGrid.Columns.GridColumnCollection
            Return New afGridColumnCollection(Me)
        End Function

        ''' <summary>
        ''' After the base load completes, applies navigation-grid settings and per-column options
        ''' taken from the owning afGrid. Both steps are skipped when the view sits in a plain
        ''' GridControl.
        ''' </summary>
        Protected Overrides Sub OnLoaded()
            MyBase.OnLoaded()

            If TypeOf (MyBase.GridControl) Is Controls.afGrid Then
                ' A navigation grid is read-only and single-select, shows no new-item row,
                ' disallows grouping and hides the group panel menu. Focus stays on the current
                ' row across updates and moves to new rows automatically.
                If CType(MyBase.GridControl, Controls.afGrid).IsNavGrid Then
                    Me.OptionsSelection.MultiSelect = False
                    Me.OptionsSelection.EnableAppearanceFocusedCell = False
                    Me.OptionsBehavior.Editable = False
                    Me.OptionsBehavior.KeepFocusedRowOnUpdate = True
                    Me.OptionsCustomization.AllowGroup = False
                    Me.OptionsNavigation.AutoFocusNewRow = True
                    Me.OptionsMenu.EnableGroupPanelMenu = False
                    Me.OptionsView.NewItemRowPosition = NewItemRowPosition.None
                End If
            End If

            If TypeOf (MyBase.GridControl) Is Controls.afGrid Then
                ' Each column takes the grid's ImmediateUpdateAutoFilter setting and its own
                ' vertical alignment.
                For Each column As GridColumn In Me.Columns
                    column.OptionsFilter.ImmediateUpdateAutoFilter = CType(MyBase.GridControl, Controls.afGrid).ImmediateUpdateAutoFilter
                    ' The cast requires each column to be an afGridColumn; a plain GridColumn here
                    ' raises InvalidCastException.
                    column.AppearanceCell.TextOptions.VAlignment = CType(column, afGridColumn).ColVAlign
                    ' UseTextOptions must be True or the VAlignment set above has no effect on
                    ' cell drawing.
                    column.AppearanceCell.Options.UseTextOptions = True
                Next column
            End If

        End Sub

        ''' <summary>
        ''' Builds the criterion for an auto-filter row entry. Equals compares against the typed
        ''' value exactly; every other condition becomes a contains match on the text. For example,
        ''' "abc" typed into field Name gives Name Like '%abc%'.
        ''' </summary>
        Protected Function CreateAutoFilterCriterion(ByVal fieldName As String, ByVal condition As AutoFilterCondition, ByVal _value As Object, ByVal strVal As String) As CriteriaOperator
            If condition = AutoFilterCondition.Equals Then
                Return New BinaryOperator(fieldName, _value, BinaryOperatorType.Equal)
            Else
                Return New BinaryOperator(fieldName, "%" & strVal & "%", BinaryOperatorType.Like)
            End If
        End Function

        Protected Overrides Function CreateFilterPopup(ByVal column As GridColumn, ByVal ownerControl As System.Windows.Forms.Control, ByVal creator As Object) As ColumnFilterPopup
            Return MyBase.CreateFilterPopup(column, ownerControl, creator)
        End Function

        ''' <summary>
        ''' Supplies the values listed in a column's filter drop-down by querying the data layer for
        ''' the distinct values of the field. The query uses the same view, WHERE clause and
        ''' master-child link as the data object, so the list covers rows not yet loaded into the
        ''' grid. Any failure falls back to the base list built from loaded rows.
        ''' </summary>
        Protected Overrides Function GetFilterPopupValues(ByVal column As GridColumn, ByVal showAll As Boolean) As Object()
            Dim retVal As Object()
            ' Only an afDataObject exposes a record source to query; any other data source gets
            ' the base list.
            If CType(column.View, GridView).DataSource Is Nothing OrElse TypeOf CType(column.View, GridView).DataSource IsNot Data.afDataObject Then
                ' Cannot get possible values
                Return MyBase.GetFilterPopupValues(column, showAll)
            End If
            ' Resolve the field name
            Dim recordSource As Global.Braletix.Common.Data.afRecordSource = CType(Me.DataSource, Data.afDataObject).RecordSource
            Dim fieldName As String
            Try
                fieldName = String.Empty
                ' A column whose FieldName is one of the selected columns is queried directly;
                ' otherwise the select columns are searched for a matching alias.
                If recordSource.SelectColumns.Contains(column.FieldName) Then
                    fieldName = column.FieldName
                Else
                    ' Searching by alias
                    For Each c As Global.Braletix.Common.Data.Columns.afSelectColumn In recordSource.SelectColumns
                        ' Alias matching ignores case and culture. On a match, the column's Name,
                        ' not its FieldName, becomes the field to query.
                        If column.FieldName.Equals(c.FieldAlias, StringComparison.InvariantCultureIgnoreCase) Then
                            fieldName = column.Name
                            Exit For
                        End If
                    Next

                    ' An unresolved field throws here, and the Catch below turns that into the
                    ' base value list.
                    If String.IsNullOrEmpty(fieldName) Then
                        ' Field name not resolved
                        Throw New ArgumentOutOfRangeException("Field name does not exist")
                    End If
                End If

                ' Build a copy of the dataobject record source
                Dim rs As New Global.Braletix.Common.Data.afRecordSource(recordSource.ViewName)
                ' The copy selects only this one field, sorted by it, and keeps the original WHERE
                ' clause, so the list is ordered and limited to the rows the view can show.
                rs.SelectColumns.Add(fieldName)
                ' Add sort order
                rs.OrderByColumns.Add(fieldName)
                ' Add view criteria
                rs.WhereClause = recordSource.WhereClause
                ' Set master-child criteria
                If CType(Me.DataSource, Data.afDataObject).MasterDataSource IsNot Nothing _
                    AndAlso CType(Me.DataSource, Data.afDataObject).MasterDataSource.Count > 0 Then

                    ' For each link field, the child field is constrained to the master's value in
                    ' the current master row. When the master has no current row, the criterion
                    ' uses DBNull.Value.
                    For Each mc As Data.Utils.MasterChild In CType(Me.DataSource, Data.afDataObject).LinkFields
                        ' Set the child field criteria
                        Dim linkVal As Object = DBNull.Value
                        ' Position -1 means the master binding has no current row.
                        If CType(Me.DataSource, Data.afDataObject).MasterDataSource.Position <> -1 _
                            AndAlso CType(Me.DataSource, Data.afDataObject).MasterDataSource.Current IsNot Nothing Then

                            linkVal = CType(CType(Me.DataSource, Data.afDataObject).MasterDataSource.Current, DataRowView).Row(mc.Master)

                        End If
                        rs.MasterChildCriteria.Add(New KeyValuePair(Of String, Object)(mc.Child, linkVal))
                    Next
                End If

                ' Make distinct here
                rs.DistinctRows = True

                ' Get the values
                Dim dt As New List(Of Object)
                ' GetData runs the copied record source with DistinctRows set. Each returned row
                ' contributes one value, read by the column's FieldName, so the result holds no
                ' repeated values for that field.
                For Each row As DataRow In Global.Braletix.Common.Data.afAccessLayer.GetData(rs).Rows
                    dt.Add(row(column.FieldName))
                Next

                ' Return all distinct values

                retVal = dt.ToArray
            Catch ex As Exception

                ' Couldn't get possible values.. display default
                Return MyBase.GetFilterPopupValues(column, showAll)
            End Try
            ' Reached only when the query succeeded; every failure path has already returned the
            ' base list.
            Return retVal

        End Function

        ''' <summary>
        ''' Adds two entries to the date filter popup: one for rows where the field is null and one
        ''' for rows where it is not. Each is parsed from criteria text built on the column's
        ''' FieldName.
        ''' </summary>
        Protected Sub GridView_ShowFilterPopupDate(ByVal sender As Object, ByVal e As FilterPopupDateEventArgs) Handles MyBase.ShowFilterPopupDate
            Dim blanksCriteria As CriteriaOperator = CriteriaOperator.Parse(String.Format("({0} is null)", e.Column.FieldName))
            e.List.Add(New FilterDateElement("(Blanks)", "", blanksCriteria))
            Dim nonBlanksCriteria As CriteriaOperator = CriteriaOperator.Parse(String.Format("({0} is not null)", e.Column.FieldName))
            e.List.Add(New FilterDateElement("(Non blanks)", "", nonBlanksCriteria))
        End Sub

        ''' <summary>
        ''' Translates the grid's new filter criteria into a filter string on the afDataObject's
        ''' record source and refreshes the data object when that string changed.
        ''' IsApplyingGridFilter is True only while the base handler runs. The translation reads
        ''' sender late-bound, so sender must expose Criteria as a CriteriaOperator tree.
        ''' </summary>
        Protected Overrides Sub OnActiveFilterChanged(ByVal sender As Object, ByVal e As EventArgs)
            If TypeOf Me.DataSource Is Data.afDataObject Then
                CType(Me.DataSource, Data.afDataObject).IsApplyingGridFilter = True
            End If
            ' The base handler applies the filter inside the grid while the data object is flagged
            ' as applying a grid filter.
            MyBase.OnActiveFilterChanged(sender, e)
            If TypeOf Me.DataSource Is Data.afDataObject Then
                CType(Me.DataSource, Data.afDataObject).IsApplyingGridFilter = False
            End If
            ' Any other source is filtered by the view itself; the translation below reads the
            ' afDataObject's columns.
            If Not TypeOf Me.DataSource Is Data.afDataObject Then
                ' Everything below reads the afDataObject's DataTable columns, so other sources
                ' stop here.
                Exit Sub
            End If

            ' Accumulates the translated filter. Column types are compared by their type name, so
            ' a column is treated as a date only when its DataType is System.DateTime.
            Dim filterString As String = ""

            ' Top-level group: each operand is translated and joined with the group's operator
            ' name, for example "A=1 And B=2". The counter decides whether a joiner is written
            ' before the next piece.
            If TypeOf sender.Criteria Is GroupOperator Then
                Dim counter As Integer = 0
                Dim operandCount As Integer = sender.Criteria.Operands.Count
                For index As Integer = 0 To operandCount - 1
                    ' A binary operand whose right side is a function (such as a relative date
                    ' like Today) is handled by GetBinaryFunctionFilter; only DateTime columns
                    ' produce text for it.
                    If TypeOf sender.Criteria.Operands(index) Is BinaryOperator Then
                        If TypeOf sender.Criteria.Operands(index).RightOperand Is FunctionOperator Then
                            Dim binaryOp As BinaryOperator = sender.Criteria.Operands(index)
                            Dim leftOperand As OperandProperty = CType(binaryOp.LeftOperand, OperandProperty)
                            Dim rightFunction As FunctionOperator = CType(binaryOp.RightOperand, FunctionOperator)
                            Dim operatorType As BinaryOperatorType = binaryOp.OperatorType
                            ' The joiner is the GroupOperatorType name, "And" or "Or", written
                            ' between spaces.
                            If counter > 0 Then
                                filterString &= " " & sender.Criteria.OperatorType.ToString() & " "
                            End If
                            ' Columns(name) returns Nothing when the DataTable has no column of
                            ' that name, so the type checks below all test for Nothing first.
                            Dim filterColumn As DataColumn = CType(Me.DataSource, Data.afDataObject).DataSource.Columns(leftOperand.PropertyName)
                            If Not filterColumn Is Nothing AndAlso filterColumn.DataType.ToString() = "System.DateTime" Then
                                filterString &= GetBinaryFunctionFilter(leftOperand.PropertyName, rightFunction.OperatorType, operatorType)
                            End If
                            counter += 1
                        Else
                            ' A binary operand with a constant right side is rendered according to
                            ' the column's data type.
                            Dim binaryOp As BinaryOperator = sender.Criteria.Operands(index)
                            Dim leftOperand As OperandProperty = CType(binaryOp.LeftOperand, OperandProperty)
                            Dim rightValue As OperandValue = CType(binaryOp.RightOperand, OperandValue)
                            Dim operatorType As BinaryOperatorType = binaryOp.OperatorType
                            If counter > 0 Then
                                filterString &= " " & sender.Criteria.OperatorType.ToString() & " "
                            End If
                            Dim filterColumn As DataColumn = CType(Me.DataSource, Data.afDataObject).DataSource.Columns(leftOperand.PropertyName)
                            If Not filterColumn Is Nothing AndAlso filterColumn.DataType.ToString() = "System.DateTime" Then
                                If operatorType = BinaryOperatorType.Like Then
                                    ' A Like on a date becomes a half-open one-day range: the
                                    ' field must be on or after the day at midnight and before the
                                    ' next day, both written as yyyyMMdd strings. The % signs
                                    ' added by the grid's Like are stripped before parsing.
                                    filterString = filterString & "(" & leftOperand.PropertyName & " >= '" & DateTime.Parse(rightValue.Value.ToString().Replace("%", "")).ToString("yyyyMMdd") & "' AND " & leftOperand.PropertyName & " < '" & DateTime.Parse(rightValue.Value.ToString().Replace("%", "")).AddDays(1).ToString("yyyyMMdd") & "')"
                                Else
                                    ' Other date comparisons keep their operator and compare
                                    ' against the day as a yyyyMMdd string; the time of day is
                                    ' dropped.
                                    filterString = filterString & leftOperand.PropertyName & GetOperator(operatorType) & "'" & DateTime.Parse(rightValue.Value.ToString().Replace("%", "")).ToString("yyyyMMdd") & "'"
                                End If
                            ElseIf Not filterColumn Is Nothing AndAlso filterColumn.DataType.ToString() = "System.Boolean" Then
                                ' Boolean values are written as quoted text, with embedded single
                                ' quotes doubled.
                                filterString &= leftOperand.PropertyName & GetOperator(operatorType) & "'" & Convert.ToString(rightValue.Value).Replace("'", "''") & "'"
                            ElseIf Not filterColumn Is Nothing AndAlso filterColumn.DataType.ToString() = "System.Double" Then
                                If operatorType = BinaryOperatorType.Like Then
                                    ' A Like on a Double becomes an equality test on the parsed
                                    ' number. The text is built after number formatting, so a
                                    ' decimal comma from the current culture is turned into a dot.
                                    filterString &= (leftOperand.PropertyName & GetOperator(BinaryOperatorType.Equal) & Double.Parse(rightValue.Value.ToString().Replace("%", ""))).Replace(",", ".")
                                Else
                                    ' Other Double operators go through GetOperator, which throws
                                    ' NotSupportedException for any operator it does not map.
                                    filterString &= (leftOperand.PropertyName & GetOperator(operatorType) & Double.Parse(rightValue.Value.ToString().Replace("%", ""))).Replace(",", ".")
                                End If
                            ElseIf Not filterColumn Is Nothing AndAlso filterColumn.DataType.ToString() = "System.Decimal" Then
                                If operatorType = BinaryOperatorType.Like Then
                                    ' Decimals follow the same rule as Doubles: Like becomes
                                    ' equality, and commas in the rendered number become dots.
                                    filterString &= (leftOperand.PropertyName & GetOperator(BinaryOperatorType.Equal) & Decimal.Parse(rightValue.Value.ToString().Replace("%", ""))).Replace(",", ".")
                                Else
                                    filterString &= (leftOperand.PropertyName & GetOperator(operatorType) & Decimal.Parse(rightValue.Value.ToString().Replace("%", ""))).Replace(",", ".")
                                End If
                            ElseIf Not filterColumn Is Nothing AndAlso filterColumn.DataType.ToString() = "System.Int32" Then
                                If operatorType = BinaryOperatorType.Like Then
                                    ' For Int32, a Like becomes equality: a grid value of "%12%"
                                    ' on field Qty yields "Qty=12".
                                    filterString = filterString & leftOperand.PropertyName & GetOperator(BinaryOperatorType.Equal) & Integer.Parse(rightValue.Value.ToString().Replace("%", ""))
                                Else
                                    filterString = filterString & leftOperand.PropertyName & GetOperator(operatorType) & Integer.Parse(rightValue.Value.ToString().Replace("%", ""))
                                End If
                            ElseIf Not filterColumn Is Nothing AndAlso filterColumn.DataType.ToString() = "System.String" Then
                                If operatorType = BinaryOperatorType.Like Or operatorType = BinaryOperatorType.Like Then
                                    ' A Like on a string keeps Like semantics and prefixes a %, so
                                    ' the match may start anywhere in the value. Spaces before a %
                                    ' and bracketed wildcards are normalised first.
                                    filterString &= New BinaryOperator(leftOperand.PropertyName, "%" & rightValue.Value.ToString().Replace(" %", "%").Replace("[%]", "%").Replace("[]", "%").Trim(), BinaryOperatorType.Like).ToString()
                                Else
                                    ' Other string comparisons are written with the value quoted
                                    ' and single quotes doubled; a value of it's becomes 'it''s'.
                                    filterString = filterString & leftOperand.PropertyName & GetOperator(operatorType) & "'" & rightValue.Value.ToString().Replace(" %", "%").Replace("[%]", "%").Trim().Replace("'", "''") & "'"
                                End If
                            Else
                                ' Columns of any other type, or names not found in the DataTable,
                                ' become a contains match on the value's text with its own % signs
                                ' removed.
                                filterString &= New BinaryOperator(leftOperand.PropertyName, "%" & rightValue.Value.ToString().Replace("%", "").Trim() & "%", BinaryOperatorType.Like).ToString()
                            End If
                            counter += 1
                        End If
                    Else
                        ' A bare function operand, such as an interval test on a date field, is
                        ' expanded into a date range by GetDateFilter.
                        If TypeOf sender.Criteria.Operands(index) Is FunctionOperator Then
                            Dim functionOp As FunctionOperator = sender.Criteria.Operands(index)
                            If counter > 0 Then
                                filterString &= " " & sender.Criteria.OperatorType.ToString() & " "
                            End If
                            ' The function's first operand prints as a bracketed property name, so
                            ' the brackets are stripped to look up the DataTable column.
                            ' GetDateFilter is still passed the bracketed form.
                            Dim filterColumn As DataColumn = CType(Me.DataSource, Data.afDataObject).DataSource.Columns(functionOp.Operands(0).ToString().Replace("[", "").Replace("]", ""))
                            If Not filterColumn Is Nothing AndAlso filterColumn.DataType.ToString() = "System.DateTime" Then
                                filterString = filterString & "(" & GetDateFilter(functionOp.OperatorType, functionOp.Operands(0).ToString()) & ")"
                            End If
                            counter += 1
                        Else
                            ' Operands of any other kind are also preceded by the group joiner
                            ' when they are not first.
                            If counter > 0 Then
                                filterString &= " " & sender.Criteria.OperatorType.ToString() & " "
                            End If
                            ' A nested group is translated one level deep with its own counter and
                            ' its own joiner, then wrapped in parentheses.
                            If TypeOf sender.Criteria.Operands(index) Is GroupOperator Then
                                Dim innerCounter As Integer = 0
                                Dim innerCount As Integer = sender.Criteria.Operands(index).Operands.Count
                                Dim innerFilter As String = ""
                                For innerIndex As Integer = 0 To innerCount - 1
                                    ' Inside the nested group, binary operands follow the same
                                    ' split as at the top level: relative-date functions on one
                                    ' side, constant values on the other.
                                    If TypeOf sender.Criteria.Operands(index).Operands(innerIndex) Is BinaryOperator Then
                                        If TypeOf sender.Criteria.Operands(index).Operands(innerIndex).RightOperand Is FunctionOperator Then
                                            Dim binaryOp As BinaryOperator = sender.Criteria.Operands(index).Operands(innerIndex)
                                            Dim leftOperand As OperandProperty = CType(binaryOp.LeftOperand, OperandProperty)
                                            Dim rightFunction As FunctionOperator = CType(binaryOp.RightOperand, FunctionOperator)
                                            Dim operatorType As BinaryOperatorType = binaryOp.OperatorType
                                            If innerCounter > 0 Then
                                                innerFilter &= " " & sender.Criteria.Operands(index).OperatorType.ToString() & " "
                                            End If
                                            Dim filterColumn As DataColumn = CType(Me.DataSource, Data.afDataObject).DataSource.Columns(leftOperand.PropertyName)
                                            If Not filterColumn Is Nothing AndAlso filterColumn.DataType.ToString() = "System.DateTime" Then
                                                ' Relative-date comparisons inside the nested group
                                                ' are rendered by GetBinaryFunctionFilter, as at the
                                                ' top level.
                                                innerFilter &= GetBinaryFunctionFilter(leftOperand.PropertyName, rightFunction.OperatorType, operatorType)
                                            End If
                                            innerCounter += 1
                                        Else
                                            Dim binaryOp As BinaryOperator = sender.Criteria.Operands(index).Operands(innerIndex)
                                            Dim leftOperand As OperandProperty = CType(binaryOp.LeftOperand, OperandProperty)
                                            Dim rightValue As OperandValue = CType(binaryOp.RightOperand, OperandValue)
                                            Dim operatorType As BinaryOperatorType = binaryOp.OperatorType
                                            If innerCounter > 0 Then
                                                innerFilter &= " " & sender.Criteria.Operands(index).OperatorType.ToString() & " "
                                            End If
                                            Dim filterColumn As DataColumn = CType(Me.DataSource, Data.afDataObject).DataSource.Columns(leftOperand.PropertyName)
                                            If Not filterColumn Is Nothing AndAlso filterColumn.DataType.ToString() = "System.DateTime" Then
                                                If operatorType = BinaryOperatorType.Like Then
                                                    ' As at the top level, a DateTime Like becomes a
                                                    ' one-day half-open range.
                                                    innerFilter = innerFilter & "(" & leftOperand.PropertyName & " >= '" & DateTime.Parse(rightValue.Value.ToString().Replace("%", "")).ToString("yyyyMMdd") & "' AND " & leftOperand.PropertyName & " < '" & DateTime.Parse(rightValue.Value.ToString().Replace("%", "")).AddDays(1).ToString("yyyyMMdd") & "')"
                                                Else
                                                    ' Non-Like date comparisons inside the group keep
                                                    ' their operator against the yyyyMMdd day string.
                                                    innerFilter = innerFilter & leftOperand.PropertyName & GetOperator(operatorType) & "'" & DateTime.Parse(rightValue.Value.ToString().Replace("%", "")).ToString("yyyyMMdd") & "'"
                                                End If
                                            ElseIf Not filterColumn Is Nothing AndAlso operatorType <> BinaryOperatorType.Like AndAlso New String() {"System.Double", "System.Decimal", "System.Int32"}.Contains(filterColumn.DataType.ToString()) Then
                                                ' A numeric comparison keeps its operator, with a
                                                ' decimal comma written as a dot.
                                                innerFilter &= (leftOperand.PropertyName & GetOperator(operatorType) & rightValue.Value.ToString()).Replace(",", ".")
                                            Else
                                                ' Inside a nested group, every other value becomes
                                                ' a contains match, whatever its type or operator.
                                                innerFilter &= New BinaryOperator(leftOperand.PropertyName, "%" & rightValue.Value.ToString().Replace("%", "").Trim() & "%", BinaryOperatorType.Like).ToString()
                                            End If
                                            innerCounter += 1
                                        End If
                                    Else
                                        If TypeOf sender.Criteria.Operands(index).Operands(innerIndex) Is FunctionOperator Then
                                            Dim functionOp As FunctionOperator = sender.Criteria.Operands(index).Operands(innerIndex)
                                            If innerCounter > 0 Then
                                                innerFilter &= " " & sender.Criteria.Operands(index).OperatorType.ToString() & " "
                                            End If
                                            Dim filterColumn As DataColumn = CType(Me.DataSource, Data.afDataObject).DataSource.Columns(functionOp.Operands(0).ToString().Replace("[", "").Replace("]", ""))
                                            If Not filterColumn Is Nothing AndAlso filterColumn.DataType.ToString() = "System.DateTime" Then
                                                innerFilter = innerFilter & "(" & GetDateFilter(functionOp.OperatorType, functionOp.Operands(0).ToString()) & ")"
                                            End If
                                            innerCounter += 1
                                        Else
                                            ' Anything else inside the nested group is written in
                                            ' its own criteria text form.
                                            innerFilter &= sender.Criteria.Operands(index).Operands(innerIndex).ToString()
                                            innerCounter += 1
                                        End If
                                    End If
                                Next
                                ' The whole nested group is parenthesised so its joiner binds
                                ' tighter than the outer one.
                                filterString = filterString & "(" & innerFilter & ")"
                            Else
                                ' Operands of other kinds at the top level, such as a negation or
                                ' an In list, are written in their own criteria text form.
                                filterString &= sender.Criteria.Operands(index).ToString()
                            End If
                            counter += 1
                        End If
                    End If
                Next
            ElseIf TypeOf sender.Criteria Is BinaryOperator Then
                If TypeOf sender.Criteria.RightOperand Is FunctionOperator Then
                    Dim binaryOp As BinaryOperator = sender.Criteria
                    Dim leftOperand As OperandProperty = CType(binaryOp.LeftOperand, OperandProperty)
                    Dim rightFunction As FunctionOperator = CType(binaryOp.RightOperand, FunctionOperator)
                    Dim operatorType As BinaryOperatorType = binaryOp.OperatorType
                    Dim filterColumn As DataColumn = CType(Me.DataSource, Data.afDataObject).DataSource.Columns(leftOperand.PropertyName)
                    If Not filterColumn Is Nothing AndAlso filterColumn.DataType.ToString() = "System.DateTime" Then
                        ' A relative-date comparison yields text only for a DateTime column; any
                        ' other type leaves the filter empty.
                        filterString = GetBinaryFunctionFilter(leftOperand.PropertyName, rightFunction.OperatorType, operatorType)
                    End If
                Else
                    Dim binaryOp As BinaryOperator = sender.Criteria
                    Dim leftOperand As OperandProperty = CType(binaryOp.LeftOperand, OperandProperty)
                    Dim rightValue As OperandValue = CType(binaryOp.RightOperand, OperandValue)
                    Dim operatorType As BinaryOperatorType = binaryOp.OperatorType
                    Dim filterColumn As DataColumn = CType(Me.DataSource, Data.afDataObject).DataSource.Columns(leftOperand.PropertyName)
                    If Not filterColumn Is Nothing AndAlso filterColumn.DataType.ToString() = "System.DateTime" Then
                        If operatorType = BinaryOperatorType.Like Then
                            ' Same one-day half-open range as in the grouped case.
                            filterString = "(" & leftOperand.PropertyName & " >= '" & DateTime.Parse(rightValue.Value.ToString().Replace("%", "")).ToString("yyyyMMdd") & "' AND " & leftOperand.PropertyName & " < '" & DateTime.Parse(rightValue.Value.ToString().Replace("%", "")).AddDays(1).ToString("yyyyMMdd") & "')"
                        Else
                            filterString = leftOperand.PropertyName & GetOperator(operatorType) & "'" & DateTime.Parse(rightValue.Value.ToString().Replace("%", "")).ToString("yyyyMMdd") & "'"
                        End If
                    ElseIf Not filterColumn Is Nothing AndAlso filterColumn.DataType.ToString() = "System.Boolean" Then
                        ' Boolean values are quoted, with single quotes doubled.
                        filterString &= leftOperand.PropertyName & GetOperator(operatorType) & "'" & Convert.ToString(rightValue.Value).Replace("'", "''") & "'"
                    ElseIf Not filterColumn Is Nothing AndAlso filterColumn.DataType.ToString() = "System.Decimal" Then
                        If operatorType = BinaryOperatorType.Like Then
                            ' Here Decimal.Parse accepts NumberStyles.Any, so currency symbols and
                            ' thousands separators in the value text are tolerated.
                            filterString &= (leftOperand.PropertyName & GetOperator(BinaryOperatorType.Equal) & Decimal.Parse(rightValue.Value.ToString().Replace("%", ""), System.Globalization.NumberStyles.Any)).Replace(",", ".")
                        Else
                            filterString &= (leftOperand.PropertyName & GetOperator(operatorType) & Decimal.Parse(rightValue.Value.ToString().Replace("%", ""), System.Globalization.NumberStyles.Any)).Replace(",", ".")
                        End If
                    ElseIf Not filterColumn Is Nothing AndAlso filterColumn.DataType.ToString() = "System.Double" Then
                        If operatorType = BinaryOperatorType.Like Then
                            ' A Double Like becomes an Equal BinaryOperator printed in criteria
                            ' syntax, with commas turned into dots.
                            filterString &= New BinaryOperator(leftOperand.PropertyName, Double.Parse(rightValue.Value.ToString().Replace("%", "")), BinaryOperatorType.Equal).ToString().Replace(",", ".")
                        Else
                            filterString &= (leftOperand.PropertyName & GetOperator(operatorType) & Double.Parse(rightValue.Value.ToString().Replace("%", ""))).Replace(",", ".")
                        End If
                    ElseIf Not filterColumn Is Nothing AndAlso filterColumn.DataType.ToString() = "System.Int32" Then
                        If operatorType = BinaryOperatorType.Like Then
                            ' An Int32 Like becomes an Equal BinaryOperator printed in criteria
                            ' syntax, for example [Qty] = 12.
                            filterString &= New BinaryOperator(leftOperand.PropertyName, Integer.Parse(rightValue.Value.ToString().Replace("%", "")), BinaryOperatorType.Equal).ToString()
                        Else
                            filterString = filterString & leftOperand.PropertyName & GetOperator(operatorType) & Integer.Parse(rightValue.Value.ToString().Replace("%", ""))
                        End If
                    ElseIf Not filterColumn Is Nothing AndAlso filterColumn.DataType.ToString() = "System.String" Then
                        If operatorType = BinaryOperatorType.Like Or operatorType = BinaryOperatorType.Like Then
                            ' A string Like keeps a leading % so the value may match anywhere from
                            ' the start of the field text.
                            filterString &= New BinaryOperator(leftOperand.PropertyName, "%" & rightValue.Value.ToString().Replace(" %", "%").Replace("[%]", "%").Trim() & "", BinaryOperatorType.Like).ToString()
                        Else
                            filterString = filterString & leftOperand.PropertyName & GetOperator(operatorType) & "'" & rightValue.Value.ToString().Replace(" %", "%").Replace("[%]", "%").Trim().Replace("'", "''") & "'"
                        End If
                    Else
                        ' Any other type, or an unknown column, becomes a contains match.
                        filterString = New BinaryOperator(leftOperand.PropertyName, "%" & rightValue.Value.ToString().Replace("%", "").Trim() & "%", BinaryOperatorType.Like).ToString()
                    End If
                End If
            ElseIf TypeOf sender.Criteria Is FunctionOperator Then
                ' A lone function criterion, such as an interval test on a date, becomes a
                ' parenthesised date range.
                Dim functionOp As FunctionOperator = sender.Criteria
                Dim filterColumn As DataColumn = CType(Me.DataSource, Data.afDataObject).DataSource.Columns(functionOp.Operands(0).ToString().Replace("[", "").Replace("]", ""))
                If Not filterColumn Is Nothing AndAlso filterColumn.DataType.ToString() = "System.DateTime" Then
                    filterString = filterString & "(" & GetDateFilter(functionOp.OperatorType, functionOp.Operands(0).ToString()) & ")"
                End If
            Else
                ' When the filter is cleared, Criteria is Nothing and matches no branch, so the
                ' grid's ActiveFilterString is used; for a cleared filter that is empty, which
                ' clears the record source filter below.
                filterString = Me.ActiveFilterString
            End If

            ' The record source is updated only when rows are not grouped, the record source is
            ' not already changing its filter, and the translated text differs. This avoids a
            ' refresh when the same filter is applied again. With grouping active,
            ' ApplyColumnsFilter handles the cleared case.
            If Me.GroupCount = 0 _
                AndAlso Not CType(Me.DataSource, Data.afDataObject).RecordSource.IsFilterChanging _
                AndAlso CType(Me.DataSource, Data.afDataObject).RecordSource.FilterString <> filterString Then

                ' IsGridFilter is True only while the new filter is stored and the data is
                ' refreshed.
                CType(Me.DataSource, Data.afDataObject).IsGridFilter = True
                CType(Me.DataSource, Data.afDataObject).RecordSource.FilterString = filterString
                CType(Me.DataSource, Data.afDataObject).RefreshDataSource()
                CType(Me.DataSource, Data.afDataObject).IsGridFilter = False
                ' Clearing the flag lets the next OnAfterSorting refresh the data again.
                gAfIsFiltering = False
            End If
        End Sub

        ''' <summary>
        ''' Turns a comparison against a relative date function into criteria text comparing the
        ''' field with a yyyyMMdd string for that day. For example, Greater than Tomorrow gives the
        ''' field compared with the day after today. Week-based cases use the day-of-week number
        ''' (Sunday 0, Monday 1) to reach a Monday. Function types not listed return an empty
        ''' string.
        ''' </summary>
        Private Shared Function GetBinaryFunctionFilter(ByVal pFieldName As String, ByVal pFunctionalOperator As FunctionOperatorType, ByVal pBinaryOperator As BinaryOperatorType) As String
            Dim tmValue As String = ""
            Select Case pFunctionalOperator
                Case FunctionOperatorType.LocalDateTimeDayAfterTomorrow
                    tmValue = New BinaryOperator(pFieldName, Today.AddDays(2).ToString("yyyyMMdd").Replace("%", "").Replace("#", ""), pBinaryOperator).ToString
                Case FunctionOperatorType.LocalDateTimeYesterday
                    tmValue = New BinaryOperator(pFieldName, Today.AddDays(-1).ToString("yyyyMMdd").Replace("%", "").Replace("#", ""), pBinaryOperator).ToString
                Case FunctionOperatorType.LocalDateTimeLastWeek
                    ' LastWeek is the Monday of the previous week: on a Wednesday (3) the offset
                    ' is -6 - 3 = -9 days.
                    tmValue = New BinaryOperator(pFieldName, Today.AddDays(-6).AddDays(0 - Integer.Parse(Today.DayOfWeek)).ToString("yyyyMMdd").Replace("%", "").Replace("#", ""), pBinaryOperator).ToString
                Case FunctionOperatorType.LocalDateTimeNextYear
                    ' Year and month starts are built by appending 0101 or 01 to the yyyy or
                    ' yyyyMM string.
                    tmValue = New BinaryOperator(pFieldName, Today.AddYears(1).ToString("yyyy").Replace("%", "").Replace("#", "") & "0101", pBinaryOperator).ToString
                Case FunctionOperatorType.LocalDateTimeNextMonth
                    tmValue = New BinaryOperator(pFieldName, Today.AddMonths(1).ToString("yyyyMM").Replace("%", "").Replace("#", "") & "01", pBinaryOperator).ToString
                Case FunctionOperatorType.LocalDateTimeNextWeek
                    ' NextWeek is the Monday of the following week: on a Wednesday the offset is 8
                    ' - 3 = +5 days.
                    tmValue = New BinaryOperator(pFieldName, Today.AddDays(8).AddDays(0 - Integer.Parse(Today.DayOfWeek)).ToString("yyyyMMdd").Replace("%", "").Replace("#", ""), pBinaryOperator).ToString

                Case FunctionOperatorType.LocalDateTimeThisYear
                    tmValue = New BinaryOperator(pFieldName, Today.ToString("yyyy").Replace("%", "").Replace("#", "") & "0101", pBinaryOperator).ToString
                Case FunctionOperatorType.LocalDateTimeThisMonth
                    tmValue = New BinaryOperator(pFieldName, Today.ToString("yyyyMM").Replace("%", "").Replace("#", "") & "01", pBinaryOperator).ToString
                Case FunctionOperatorType.LocalDateTimeThisWeek
                    ' ThisWeek is the Monday of the current week: on a Wednesday, 1 - 3 = -2 days.
                    ' On a Sunday (0) the offset is +1, which gives the following day.
                    tmValue = New BinaryOperator(pFieldName, Today.AddDays(1).AddDays(0 - Integer.Parse(Today.DayOfWeek)).ToString("yyyyMMdd").Replace("%", "").Replace("#", ""), pBinaryOperator).ToString
                Case FunctionOperatorType.LocalDateTimeToday
                    tmValue = New BinaryOperator(pFieldName, Today.ToString("yyyyMMdd").Replace("%", "").Replace("#", ""), pBinaryOperator).ToString

                Case FunctionOperatorType.LocalDateTimeTomorrow
                    tmValue = New BinaryOperator(pFieldName, Today.AddDays(1).ToString("yyyyMMdd").Replace("%", "").Replace("#", ""), pBinaryOperator).ToString
                Case FunctionOperatorType.LocalDateTimeTwoWeeksAway
                    ' TwoWeeksAway is the Monday after next: on a Wednesday, 15 - 3 = +12 days.
                    tmValue = New BinaryOperator(pFieldName, Today.AddDays(15).AddDays(0 - Integer.Parse(Today.DayOfWeek)).ToString("yyyyMMdd").Replace("%", "").Replace("#", ""), pBinaryOperator).ToString
                Case FunctionOperatorType.LocalDateTimeNow
                    ' Now is rendered the same as Today, as the date without its time.
                    tmValue = New BinaryOperator(pFieldName, Today.ToString("yyyyMMdd").Replace("%", "").Replace("#", ""), pBinaryOperator).ToString

            End Select
            ' Returns an empty string for any function type not handled above.
            Return tmValue
        End Function
        ''' <summary>
        ''' Expands an interval function on a date field into a comparison range over yyyyMMdd
        ''' strings. The Earlier and Later cases stop before or start after today, excluding today
        ''' itself. Week ranges start on Monday using the same day-of-week arithmetic as
        ''' GetBinaryFunctionFilter. Unlisted interval types throw NotSupportedException.
        ''' </summary>
        Private Shared Function GetDateFilter(ByVal pFunctionType As FunctionOperatorType, ByVal pFieldName As String) As String
            Select Case pFunctionType
                Case FunctionOperatorType.IsOutlookIntervalLaterThisYear
                    Dim tmValue As String = ""
                    ' Later this year runs from after today up to, but not including, the first
                    ' day of the next year.
                    tmValue = "(" & pFieldName & ">'" & Today.ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "' and " & pFieldName & "< '" & Today.AddYears(1).ToString("yyyy") & "0101')"
                    Return tmValue
                Case FunctionOperatorType.IsOutlookIntervalEarlierThisYear
                    Dim tmValue As String = ""
                    ' Earlier this year runs from the first day of the year up to, but not
                    ' including, today.
                    tmValue = "(" & pFieldName & ">='" & Today.ToString("yyyy").Replace("%", "").Replace("#", "") & "0101' and " & pFieldName & "< '" & Today.ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "')"
                    Return tmValue
                Case FunctionOperatorType.IsOutlookIntervalBeyondThisYear
                    Dim tmValue As String = ""
                    ' Beyond this year covers dates on or after the first day of the next year.
                    tmValue = pFieldName & ">='" & Today.AddYears(1).ToString("yyyy").Replace("%", "").Replace("#", "") & "0101'"
                    Return tmValue
                Case FunctionOperatorType.IsOutlookIntervalEarlierThisMonth
                    Dim tmValue As String = ""
                    ' Earlier this month runs from the first of the month to the day before today.
                    tmValue = "(" & pFieldName & ">='" & Today.ToString("yyyyMM").Replace("%", "").Replace("#", "") & "01' and " & pFieldName & "<'" & Today.ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "')"
                    Return tmValue
                Case FunctionOperatorType.IsOutlookIntervalEarlierThisWeek
                    Dim tmValue As String = ""
                    ' Earlier this week runs from this week's Monday up to today, excluding today;
                    ' on a Monday the range is empty.
                    tmValue = "(" & pFieldName & ">='" & Today.AddDays(1).AddDays(0 - Integer.Parse(Today.DayOfWeek)).ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "' and " & pFieldName & "<'" & Today.ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "')"
                    Return tmValue
                Case FunctionOperatorType.IsOutlookIntervalYesterday
                    Dim tmValue As String = ""
                    ' Yesterday is the one-day range that ends at the start of today.
                    tmValue = "(" & pFieldName & ">='" & Today.AddDays(-1).ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "' and " & pFieldName & "<'" & Today.ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "')"
                    Return tmValue
                Case FunctionOperatorType.IsOutlookIntervalLastWeek
                    Dim tmValue As String = ""
                    ' Last week spans from the previous Monday up to this week's Monday, which is
                    ' exclusive.
                    tmValue = "(" & pFieldName & ">='" & Today.AddDays(-6).AddDays(0 - Integer.Parse(Today.DayOfWeek)).ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "' and " & pFieldName & "<'" & Today.AddDays(1).AddDays(0 - Integer.Parse(Today.DayOfWeek)).ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "')"
                    Return tmValue
                Case FunctionOperatorType.IsOutlookIntervalLaterThisMonth
                    Dim tmValue As String = ""
                    ' Later this month runs from after today up to the first of the next month.
                    tmValue = "(" & pFieldName & ">'" & Today.ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "' and " & pFieldName & "<'" & Today.AddMonths(1).ToString("yyyyMM").Replace("%", "").Replace("#", "") & "01')"
                    Return tmValue
                Case FunctionOperatorType.IsOutlookIntervalLaterThisWeek
                    Dim tmValue As String = ""
                    ' Later this week runs from after today up to next Monday.
                    tmValue = "(" & pFieldName & ">'" & Today.ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "' and " & pFieldName & "<'" & Today.AddDays(8).AddDays(0 - Integer.Parse(Today.DayOfWeek)).ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "')"
                    Return tmValue
                Case FunctionOperatorType.IsOutlookIntervalNextWeek
                    Dim tmValue As String = ""
                    ' Next week spans from next Monday up to the Monday after it.
                    tmValue = "(" & pFieldName & ">='" & Today.AddDays(8).AddDays(0 - Integer.Parse(Today.DayOfWeek)).ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "' and " & pFieldName & "<'" & Today.AddDays(15).AddDays(0 - Integer.Parse(Today.DayOfWeek)).ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "')"
                    Return tmValue

                Case FunctionOperatorType.IsOutlookIntervalPriorThisYear

                    Dim tmValue As String = ""
                    ' Prior this year covers every date before the first day of the current year.
                    tmValue = pFieldName & "<'" & Today.ToString("yyyy").Replace("%", "").Replace("#", "") & "0101'"
                    Return tmValue

                Case FunctionOperatorType.IsOutlookIntervalToday

                    Dim tmValue As String = ""
                    ' Today is the one-day range from today up to tomorrow.
                    tmValue = "(" & pFieldName & ">='" & Today.ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "' and " & pFieldName & "<'" & Today.AddDays(1).ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "')"
                    Return tmValue
                Case FunctionOperatorType.IsOutlookIntervalTomorrow

                    Dim tmValue As String = ""
                    ' Tomorrow is the one-day range from tomorrow up to the day after.
                    tmValue = "(" & pFieldName & ">='" & Today.AddDays(1).ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "' and " & pFieldName & "<'" & Today.AddDays(2).ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "')"
                    Return tmValue

                Case Else
                    ' Throws for any unlisted interval type, so a filter using one fails in
                    ' OnActiveFilterChanged.
                    Throw New NotSupportedException(pFunctionType.ToString)
            End Select
        End Function

        ''' <summary>
        ''' Maps a comparison operator to its SQL-style symbol. Like and every other unlisted
        ''' operator throw NotSupportedException, which is why callers map Like to Equal before
        ''' calling.
        ''' </summary>
        Private Shared Function GetOperator(ByVal be As BinaryOperatorType) As String
            Select Case be
                Case BinaryOperatorType.Equal : Return "="
                Case BinaryOperatorType.NotEqual : Return "<>"
                Case BinaryOperatorType.Less : Return "<"
                Case BinaryOperatorType.LessOrEqual : Return "<="
                Case BinaryOperatorType.Greater : Return ">"
                Case BinaryOperatorType.GreaterOrEqual : Return ">="
                Case Else : Throw New NotSupportedException(be.ToString)
            End Select
        End Function

        ''' <summary>
        ''' After the grid sorts, the data object is refreshed once if a sort was started
        ''' (gAfIsSorting) and no column filter is active. The refresh is skipped while rows are
        ''' grouped or when the source is not an afDataObject.
        ''' </summary>
        Protected Overrides Sub OnAfterSorting()

            MyBase.OnAfterSorting()

            If gAfIsSorting AndAlso Not gAfIsFiltering Then
                ' The flag is cleared before the refresh so only one refresh follows each
                ' StartSorting.
                gAfIsSorting = False
                If Me.GroupCount = 0 Then
                    If TypeOf Me.DataSource Is Data.afDataObject Then
                        CType(Me.DataSource, Data.afDataObject).IsGridFilter = True
                        CType(Me.DataSource, Data.afDataObject).RefreshDataSource()

                        CType(Me.DataSource, Data.afDataObject).IsGridFilter = False
                    End If
                End If
            End If

        End Sub

        ''' <summary>
        ''' Applies the column filter. When the filter has been cleared while rows are grouped, the
        ''' record source filter is cleared here, because OnActiveFilterChanged skips the
        ''' record-source update while GroupCount is above 0.
        ''' </summary>
        Public Overrides Sub ApplyColumnsFilter()

            If String.IsNullOrEmpty(Me.ActiveFilterString) AndAlso Me.GroupCount > 0 Then
                ' This cast runs without a type check, so the data source must be an afDataObject
                ' when grouped rows have their filter cleared.
                CType(Me.DataSource, Data.afDataObject).IsGridFilter = True
                CType(Me.DataSource, Data.afDataObject).RecordSource.FilterString = ""
                CType(Me.DataSource, Data.afDataObject).RefreshDataSource()

                CType(Me.DataSource, Data.afDataObject).IsGridFilter = False
            End If

            ' Before initialization the flag is left unchanged; afterwards it follows whether a
            ' filter string is active.
            If Me.IsInitialized Then
                If String.IsNullOrEmpty(Me.ActiveFilterString) Then
                    gAfIsFiltering = False
                Else
                    gAfIsFiltering = True
                End If
            End If
            ' The base filter is applied after the flags are set, so handlers it triggers see the
            ' current gAfIsFiltering value.
            MyBase.ApplyColumnsFilter()

        End Sub

        Protected Overrides Sub ApplyColumnFilter(ByVal column As GridColumn, ByVal listBoxItem As FilterItem)
            MyBase.ApplyColumnFilter(column, listBoxItem)
        End Sub

        Protected Overrides Sub OnFilterPopupCloseUp(ByVal column As GridColumn)
            MyBase.OnFilterPopupCloseUp(column)
        End Sub

        Protected Overrides Sub OnFilterRowValueChanging(ByVal column As GridColumn, ByVal _value As Object)

            MyBase.OnFilterRowValueChanging(column, _value)

        End Sub

        ''' <summary>
        ''' Marks a sort in progress for OnAfterSorting.
        ''' </summary>
        Private Sub afGridView_StartSorting() Handles MyBase.StartSorting

            gAfIsSorting = True

        End Sub

        Private Sub afGridView_EndSorting() Handles MyBase.EndSorting


        End Sub

        ''' <summary>
        ''' gAfIsGrouping is True between the StartGrouping and EndGrouping events.
        ''' </summary>
        Private Sub afGridView_StartGrouping() Handles MyBase.StartGrouping
            gAfIsGrouping = True
        End Sub

        Private Sub afGridView_EndGrouping() Handles MyBase.EndGrouping
            gAfIsGrouping = False

        End Sub


        ''' <summary>
        ''' Adds extra commands to menus opened on the column header panel. For an afGrid, nothing
        ''' is added when the column menu is disabled. Navigation grids also hide the auto-filter
        ''' row and filter editor items. Added items are tagged with a string or
        ''' FreezeGridColumnInfo, which routes their clicks to MenuItem_Click or FreezeColumn_Click.
        ''' </summary>
        Private Sub afGrid2View_ShowGridMenu(ByVal sender As Object, ByVal e As GridMenuEventArgs) Handles MyBase.ShowGridMenu

            If e.HitInfo.InColumnPanel Then
                If TypeOf Me.GridControl Is Controls.afGrid Then
                    If Not Me.OptionsMenu.EnableColumnMenu Then
                        Exit Sub
                    End If

                    If CType(Me.GridControl, Controls.afGrid).IsNavGrid Then
                        ' Built-in items are found by their localized caption, so the lookup
                        ' follows the active grid localization.
                        Dim item As DXMenuItem = Me.afGetMenuItemByString(e.Menu, GridStringId.MenuColumnAutoFilterRowShow)
                        If item IsNot Nothing Then
                            item.Visible = False
                        End If

                        item = Me.afGetMenuItemByString(e.Menu, GridStringId.MenuColumnFilterEditor)
                        If item IsNot Nothing Then
                            item.Visible = False
                        End If

                    End If

                End If

                Dim Menu = e.Menu

                ' The menu is kept in gDevexMenu after the handler returns.
                Me.gDevexMenu = e.Menu

                Dim itemPrintPreview As New DXMenuItem()
                itemPrintPreview.BeginGroup = True
                itemPrintPreview.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_ColumnMenu_PrintPreview)
                itemPrintPreview.Tag = "PrintPreview"
                itemPrintPreview.Image = My.Resources.printpreview

                ' Every string-tagged item shares MenuItem_Click, which dispatches on the Tag
                ' text.
                AddHandler itemPrintPreview.Click, AddressOf MenuItem_Click
                Menu.Items.Add(itemPrintPreview)

                Dim itemRestoreLayout As New DXMenuItem()
                itemRestoreLayout.BeginGroup = True
                itemRestoreLayout.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_ColumnMenu_RestoreLayout)
                itemRestoreLayout.Tag = "RestoreLayout"
                itemRestoreLayout.Image = My.Resources.view_gridlines_refresh_16

                AddHandler itemRestoreLayout.Click, AddressOf MenuItem_Click

                Menu.Items.Add(itemRestoreLayout)

                ' StrComp returns 0 on an exact name match, so a grid control named NavGrid gets
                ' no Select Column item.
                If StrComp(Me.GridControl.Name, "NavGrid") <> 0 Then
                    Dim itemSelectColumn As New DXMenuItem()
                    itemSelectColumn.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_ColumnMenu_SelectColumn)
                    itemSelectColumn.Tag = "SelectColumn"
                    itemSelectColumn.Image = My.Resources.Column_select
                    AddHandler itemSelectColumn.Click, AddressOf MenuItem_Click
                    Menu.Items.Add(itemSelectColumn)
                End If

                ' Freeze commands are added only to a column's own menu, and only when the menu is
                ' tied to a column.
                If e.MenuType = GridMenuType.Column Then
                    Dim columnMenu As GridViewColumnMenu = CType(e.Menu, GridViewColumnMenu)

                    If columnMenu.Column IsNot Nothing Then
                        Dim itemLeft As New DXMenuItem
                        itemLeft.BeginGroup = True
                        itemLeft.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_ColumnMenu_FreezeColumnLeft)
                        ' Each freeze item carries its column and the target FixedStyle: Left,
                        ' Right, or None to unfreeze.
                        itemLeft.Tag = New FreezeGridColumnInfo(columnMenu.Column, FixedStyle.Left)
                        AddHandler itemLeft.Click, (AddressOf FreezeColumn_Click)
                        Menu.Items.Add(itemLeft)

                        Dim itemRight As New DXMenuItem
                        itemRight.BeginGroup = False
                        itemRight.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_ColumnMenu_FreezeColumnRight)
                        itemRight.Tag = New FreezeGridColumnInfo(columnMenu.Column, FixedStyle.Right)
                        AddHandler itemRight.Click, (AddressOf FreezeColumn_Click)
                        Menu.Items.Add(itemRight)

                        Dim itemNone As New DXMenuItem
                        itemNone.BeginGroup = False
                        itemNone.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_ColumnMenu_UnFreezeColumn)
                        itemNone.Tag = New FreezeGridColumnInfo(columnMenu.Column, FixedStyle.None)
                        AddHandler itemNone.Click, (AddressOf FreezeColumn_Click)
                        Menu.Items.Add(itemNone)

                    End If
                End If

                ' The export submenu holds one item per format; each Tag names the format that
                ' Export matches on.
                Dim itemExport As New DXSubMenuItem
                itemExport.BeginGroup = True
                itemExport.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_Export)
                itemExport.Tag = "RestoreLayout"

                Dim itemExportPDF As New DXMenuItem
                itemExportPDF.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_ExportPDF)
                itemExportPDF.Tag = "ExportPDF"
                AddHandler itemExportPDF.Click, AddressOf MenuItem_Click
                itemExport.Items.Add(itemExportPDF)

                Dim itemExportHTML As New DXMenuItem
                itemExportHTML.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_ExportHTML)
                itemExportHTML.Tag = "ExportHTML"
                AddHandler itemExportHTML.Click, AddressOf MenuItem_Click
                itemExport.Items.Add(itemExportHTML)

                Dim itemExportMHT As New DXMenuItem
                itemExportMHT.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_ExportMHT)
                itemExportMHT.Tag = "ExportMHT"
                AddHandler itemExportMHT.Click, AddressOf MenuItem_Click
                itemExport.Items.Add(itemExportMHT)

                Dim itemExportXLS As New DXMenuItem
                itemExportXLS.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_ExportXLS)
                itemExportXLS.Tag = "ExportXLS"
                AddHandler itemExportXLS.Click, AddressOf MenuItem_Click
                itemExport.Items.Add(itemExportXLS)

                Dim itemExportTXT As New DXMenuItem
                itemExportTXT.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_ExportTXT)
                itemExportTXT.Tag = "ExportTXT"
                AddHandler itemExportTXT.Click, AddressOf MenuItem_Click
                itemExport.Items.Add(itemExportTXT)

                Menu.Items.Add(itemExport)

            End If
        End Sub

        ''' <summary>
        ''' Returns the first top-level item whose caption equals the localized text for ID, or
        ''' Nothing when none matches; submenu items are not searched.
        ''' </summary>
        Private Function afGetMenuItemByString(ByVal Menu As DevExpress.Utils.Menu.DXPopupMenu, ByVal ID As GridStringId) As DXMenuItem
            For Each item As DXMenuItem In Menu.Items
                If item.Caption = GridLocalizer.Active.GetLocalizedString(ID) Then
                    Return item
                End If
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' When the built-in Clear Sorting item is clicked, the record source's ORDER BY columns
        ''' are cleared and the data reloaded. The grid's own sort is removed by the base behaviour.
        ''' </summary>
        Private Sub GridMenuItemClicked(ByVal sender As Object, ByVal e As GridMenuItemClickEventArgs) Handles MyBase.GridMenuItemClick
            If e.DXMenuItem.Tag = GridStringId.MenuColumnClearSorting Then
                CType(Me.DataSource, Data.afDataObject).RecordSource.OrderByColumns.Clear()
                CType(Me.DataSource, Data.afDataObject).RefreshDataSource()
            End If
        End Sub
        ''' <summary>
        ''' Dispatches column-menu commands by Tag text. Any exception, including a failed export,
        ''' is shown in a message box instead of propagating.
        ''' </summary>
        Private Sub MenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
            Try

                Dim item As DXMenuItem = DirectCast(sender, DXMenuItem)

                Select Case item.Tag
                    Case "PrintPreview"
                        ' The paper kind comes from the default printer's page settings, so the
                        ' preview opens on the same paper size.
                        Dim document As New PrintDocument
                        Dim settings As PageSettings = document.DefaultPageSettings
                        Dim paperKind As PaperKind = settings.PaperSize.Kind

                        Dim link As PrintableComponentLink = New PrintableComponentLink(New PrintingSystem())
                        ' The whole grid control is printed through a new PrintingSystem, not just
                        ' this view's visible rows.
                        link.Component = Me.GridControl
                        link.PaperKind = paperKind
                        link.ShowPreview()

                    Case "RestoreLayout"
                        ' Restores the layout captured before any registry layout was applied.
                        Me.RestoreLayout()

                    Case "SelectColumn"
                        ' Switches to cell selection and selects the focused column's cell in
                        ' every visible row, so the whole column is selected.
                        Me.ClearSelection()
                        Me.OptionsSelection.MultiSelectMode = GridMultiSelectMode.CellSelect

                        Me.OptionsBehavior.EditorShowMode = EditorShowMode.Default
                        For rowhandle As Integer = 0 To Me.RowCount - 1
                            Me.SelectCell(rowhandle, Me.FocusedColumn)

                        Next
                        If TypeOf Me.GridControl Is Controls.afGrid Then
                            With CType(Me.GridControl, Controls.afGrid)
                                ' Popup bar items are found by enum name plus grid name. Block
                                ' selection is hidden and row selection shown so the user can
                                ' switch back.
                                .afGridPopupMenu.Manager.Items(Controls.afGrid.BarButtonIds.EnableBlockSelection.ToString & .Name).Visibility = BarItemVisibility.Never
                                .afGridPopupMenu.Manager.Items(Controls.afGrid.BarButtonIds.EnableRowSelection.ToString & .Name).Visibility = BarItemVisibility.Always
                            End With
                        End If

                    Case Else
                        ' Any other tag is treated as an export format name.
                        Me.Export(item.Tag)
                End Select

            Catch ex As Exception
                XtraMessageBox.Show(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Applies the freeze style stored in the clicked item's Tag to its column.
        ''' </summary>
        Private Sub FreezeColumn_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim item As DXMenuItem = DirectCast(sender, DXMenuItem)
            Dim info As FreezeGridColumnInfo = DirectCast(item.Tag, FreezeGridColumnInfo)
            ' DirectCast of a Nothing tag yields Nothing, which is ignored here.
            If info Is Nothing Then
                Return
            End If
            info.Column.Fixed = info.Style
        End Sub

        ''' <summary>
        ''' Asks for a target file and exports the view in the requested format. A cancelled dialog
        ''' or an unknown format does nothing.
        ''' </summary>
        Private Sub Export(ByVal pType As String)
            Select Case pType
                Case "ExportXLS"
                    Dim dlg As New SaveFileDialog
                    dlg.Filter = "*.xls|*.xls"

                    If dlg.ShowDialog = DialogResult.OK Then
                        ' The file filter only suggests the extension; the name returned by the
                        ' dialog is passed through as chosen.
                        Me.ExportToXls(dlg.FileName)
                    End If

                Case "ExportPDF"
                    Dim dlg As New SaveFileDialog
                    dlg.Filter = "*.pdf|*.pdf"

                    If dlg.ShowDialog = DialogResult.OK Then
                        Me.ExportToPdf(dlg.FileName)
                    End If

                Case "ExportHTML"
                    Dim dlg As New SaveFileDialog
                    dlg.Filter = "*.html|*.html"

                    If dlg.ShowDialog = DialogResult.OK Then
                        Me.ExportToHtml(dlg.FileName)
                    End If
                Case "ExportMHT"
                    Dim dlg As New SaveFileDialog
                    dlg.Filter = "*.mht|*.mht"

                    If dlg.ShowDialog = DialogResult.OK Then
                        Me.ExportToMht(dlg.FileName)
                    End If
                Case "ExportTXT"
                    Dim dlg As New SaveFileDialog
                    dlg.Filter = "*.txt|*.txt"

                    If dlg.ShowDialog = DialogResult.OK Then
                        Me.ExportToText(dlg.FileName)
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' An empty edit is stored as DBNull.Value instead of an empty string, so cleared cells
        ''' become null in the data source. A Nothing value is left unchanged.
        ''' </summary>
        Private Sub afGridView_ValidatingEditor(ByVal sender As Object, ByVal e As BaseContainerValidateEditorEventArgs) Handles MyBase.ValidatingEditor

            If e.Value IsNot Nothing Then
                If String.IsNullOrEmpty(e.Value.ToString()) Then
                    e.Value = DBNull.Value
                End If
            End If

        End Sub

        ''' <summary>
        ''' Captures the current layout, then loads any layout saved for this grid from the
        ''' registry. The key is built on the first call only. It is built only when the grid sits
        ''' on an afForm or afDialog, so grids on other forms keep no saved layout.
        ''' </summary>
        Friend Sub LoadLayout()

            ' The snapshot is taken first so RestoreLayout returns to the layout in use before the
            ' saved one is applied.
            Me.SaveLayoutToStream(Me.gOriginalLayoutStream)

            Dim ctrl As System.Windows.Forms.Control = Me.GridControl
            ' Walks up the parents until the next parent is a Form, so ctrl.Parent is then the
            ' hosting form. If no Form is found, ctrl.Parent ends as Nothing.
            While ctrl.Parent IsNot Nothing
                If TypeOf ctrl.Parent Is Form Then
                    Exit While
                End If
                ctrl = ctrl.Parent
            End While


            If TypeOf ctrl.Parent Is Forms.afForm OrElse TypeOf ctrl.Parent Is Forms.afDialog Then
                If String.IsNullOrEmpty(gLayoutKey) Then

                    ' The key lives in the current user's registry hive and is separated by the
                    ' user session's service name, so each service keeps its own layouts.
                    gLayoutKey = String.Format("{0}\Software\Example Software\VelrevanR3\ServiceSettings\{1}\Layout\Grids\", Microsoft.Win32.Registry.CurrentUser.Name, Global.Braletix.Common.UserSession.Service.Name)

                    If TypeOf ctrl.Parent Is Forms.afForm Then
                        ' The path adds project and form names (or product and dialog names for a
                        ' dialog), the view name and the grid's LayoutVersion. Changing
                        ' LayoutVersion starts from a fresh key.
                        gLayoutKey &= String.Format("{0}\{1}\{2}\{3}\", CType(ctrl.Parent, Forms.afForm).CR3ProjectName, CType(ctrl.Parent, Forms.afForm).CR3FormName, Me.Name, CType(Me.GridControl, Controls.afGrid).LayoutVersion.ToString())
                    ElseIf TypeOf ctrl.Parent Is Forms.afDialog Then
                        gLayoutKey &= String.Format("{0}\{1}\{2}\{3}\", CType(ctrl.Parent, Forms.afDialog).ProductName, CType(ctrl.Parent, Forms.afDialog).Name, Me.Name, CType(Me.GridControl, Controls.afGrid).LayoutVersion.ToString())
                    End If
                    ' StoreDataSettings is False, so data settings such as filter and sort are not
                    ' stored with the layout.
                    Me.OptionsLayout.StoreDataSettings = False
                    Me.RestoreLayoutFromRegistry(gLayoutKey)

                End If
            End If

        End Sub

        Private Sub RestoreLayout()
            Try
                ' An empty stream means LoadLayout has not run, so there is nothing to restore.
                If gOriginalLayoutStream.Length > 0 Then
                    ' The stream is rewound because saving left its position at the end.
                    gOriginalLayoutStream.Position = 0
                    Me.RestoreLayoutFromStream(Me.gOriginalLayoutStream)
                End If

            Catch ex As Exception
                XtraMessageBox.Show(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Saves the layout to the registry on every Layout event once LoadLayout has built the
        ''' key.
        ''' </summary>
        Private Sub afGridView_Layout(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Layout

            If Not String.IsNullOrEmpty(gLayoutKey) Then
                Me.OptionsLayout.StoreDataSettings = False
                Me.SaveLayoutToRegistry(gLayoutKey)
            End If

        End Sub
#Region "Mouse Event"


        ''' <summary>
        ''' Handles right-clicks on the grid and on an open cell editor. A click on a column header
        ''' focuses that column. A click on a cell or inside the editor, but not on the group panel,
        ''' opens the afGrid popup menu. Delete, PasteAppend and Replace are enabled according to
        ''' the data object's permissions. The public MouseUp event is raised for every button.
        ''' </summary>
        Private Sub MyBase_MouseUp(ByVal Sender As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseUp

            If e.Button = MouseButtons.Right Then
                Dim CellEditorFocused As Boolean = False
                ' The editor counts as focused when an editor is open and the grid control itself
                ' does not hold focus.
                If Not Me.GridControl.Focused AndAlso Me.ActiveEditor IsNot Nothing Then CellEditorFocused = True
                Dim hi As GridHitInfo = Me.CalcHitInfo(e.X, e.Y)
                ' Right-clicking a header focuses its column, unless an editor is open.
                If hi.InColumnPanel AndAlso Not CellEditorFocused Then
                    Me.FocusedColumn = hi.Column
                End If
                ' Columns dragged into the group panel get no popup menu.
                If Not hi.HitTest = GridHitTest.GroupPanelColumn Then
                    If CellEditorFocused Or (Not hi.InColumnPanel AndAlso Not hi.InGroupPanel) Then
                        ' Hit info is recomputed from the cursor position, and its HitPoint is
                        ' where the popup opens.
                        hi = Me.CalcHitInfo(Cursor.Position)
                        ' The cast needs the owner to be an afGrid; DisablePopupMenu turns the
                        ' menu off entirely.
                        If Not CType(Me.GridControl, Controls.afGrid).DisablePopupMenu Then
                            With CType(Me.GridControl, Controls.afGrid)
                                ' Permission syncing needs an afDataObject. Without one the menu
                                ' still opens, with item states left as they were.
                                If Not Me.DataSource Is Nothing And TypeOf (Me.DataSource) Is Data.afDataObject Then
                                    Dim dataObject As Data.afDataObject = CType(Me.DataSource, Data.afDataObject)
                                    If .afGridPopupMenu IsNot Nothing Then
                                        If .afGridPopupMenu.Manager IsNot Nothing Then
                                            If TypeOf .afGridPopupMenu.Manager Is DevExpress.XtraBars.BarManager Then
                                                For Each item In .afGridPopupMenu.Manager.Items
                                                    Dim itemName = item.Name
                                                    ' Bar items are named by a command prefix plus the
                                                    ' grid's name, so several grids can share one
                                                    ' BarManager.
                                                    If itemName = "Delete" & .Name Then
                                                        If Not dataObject.AllowDelete Then
                                                            item.Enabled = False
                                                        Else
                                                            item.Enabled = True
                                                        End If
                                                    ElseIf itemName = "PasteAppend" & .Name Then
                                                        If Not dataObject.AllowNew Then
                                                            item.Enabled = False
                                                        Else
                                                            item.Enabled = True
                                                        End If
                                                    ElseIf itemName = "Replace" & .Name Then
                                                        If Not dataObject.AllowUpdate Then
                                                            item.Enabled = False
                                                        Else
                                                            item.Enabled = True
                                                        End If

                                                    End If
                                                Next
                                            End If
                                        End If
                                    End If
                                End If
                                ' The popup is shown whether or not the permission checks above
                                ' ran.
                                .afGridPopupMenu.ShowPopup(hi.HitPoint)
                            End With
                        End If
                    End If
                End If
            End If
            ' Raised after any popup handling, with the view as sender.
            RaiseEvent MouseUp(Me, e)



        End Sub
        Private Sub MyBase_MouseDown(ByVal Sender As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseDown
            ' Re-raises MouseDown with the view as sender, for the grid and for open editors
            ' alike.
            RaiseEvent MouseDown(Me, e)
        End Sub
        ''' <summary>
        ''' Wires each shown editor's mouse events to the view's handlers, so a right-click inside
        ''' an editor opens the grid popup menu.
        ''' </summary>
        Private Sub ActiveEditorShown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.ShownEditor
            AddHandler Me.ActiveEditor.MouseUp, AddressOf MyBase_MouseUp

            AddHandler Me.ActiveEditor.MouseDown, AddressOf MyBase_MouseDown
            ' An empty ContextMenu takes the place of the editor's own menu, leaving the grid
            ' popup as the menu the user sees.
            Me.ActiveEditor.ContextMenu = New ContextMenu

        End Sub
#End Region

        ''' <summary>
        ''' Opens the custom filter dialog in place of the built-in filter editor. It passes the
        ''' view name, the column field names and the current record source filter. On OK, the
        ''' returned filter string replaces the record source filter and the data is refreshed.
        ''' DataSource is used late-bound, so it must expose RecordSource and RefreshDataSource.
        ''' </summary>
        Public Overrides Sub ShowFilterEditor(ByVal pGridColumn As DevExpress.XtraGrid.Columns.GridColumn)
            Dim pColumns As String = ""
            Dim fd As afGridFilterEditorDlg
            Dim First As Boolean = False
            If Me.Columns.Count > 0 Then
                ' Field names are joined with "|": columns A, B and C give "A|B|C". The First flag
                ' is True after the first name, so only later names get a leading separator.
                For index As Integer = 0 To Me.Columns.Count - 1
                    If First Then
                        pColumns &= ("|" & Me.Columns(index).FieldName)
                    Else
                        pColumns = Me.Columns(index).FieldName
                    End If
                    First = True
                Next
            End If
            fd = New afGridFilterEditorDlg
            fd.ViewName = Me.DataSource.RecordSource.ViewName
            fd.GridColumns = pColumns
            fd.FilterString = Me.DataSource.RecordSource.FilterString
            fd.ShowDialog()
            ' A cancelled dialog leaves the record source filter untouched.
            If fd.DialogResult = DialogResult.OK Then
                Me.DataSource.RecordSource.FilterString = fd.FilterString
                Me.DataSource.RefreshDataSource()
            End If
        End Sub

    End Class
End Namespace
