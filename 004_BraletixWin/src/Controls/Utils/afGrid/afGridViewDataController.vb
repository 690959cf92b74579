' Extends the DevExpress currency data controller so that sorting and filtering in the grid go to
' an afDataObject's record source rather than being applied to the rows already loaded. Sort
' requests are copied into the record source's OrderByColumns. During a top-level grouping pass,
' the grid's filter criteria are turned into text, stored in RecordSource.FilterString, and the
' data source is refreshed. The shared helpers FilterQuery, GetBinaryFunctionFilter, GetDateFilter
' and GetOperator do the criteria-to-text work, writing dates as yyyyMMdd literals computed from
' today. The fields gSupressRefreshData and gFilterToUse carry a pending filter between successive
' DoGroupColumn calls, and a view's gAfIsFiltering flag decides when that handoff starts.
Imports Braletix.Win.Data
Imports Braletix.Win.Localization
Imports DevExpress.Data.Filtering
Imports DevExpress.Data.Filtering.Helpers

Namespace Controls.Utils.afGrid
    ''' <summary>
    ''' When the data source is an afDataObject, DataClient must be an afGridView or an
    ''' afBandedGridView, because DoGroupColumn casts it to one of them to read and reset
    ''' gAfIsFiltering.
    ''' </summary>
    Public Class afGridViewDataController
        Inherits DevExpress.Data.CurrencyDataController

        Private Filter As String
        Private DoDataSourceRefresh = False
        Private gDoRefreshGridData As Boolean = True
        ''' <summary>
        ''' While True, DoGroupColumn skips all sort and filter translation and runs only the base
        ''' grouping.
        ''' </summary>
        Private gIsRefreshing As Boolean = False
        ''' <summary>
        ''' Set when DoGroupColumn has stashed a filter expression in gFilterToUse. While it is set,
        ''' the next top-level pass applies the stash instead of stashing again, and then clears the
        ''' flag.
        ''' </summary>
        Private gSupressRefreshData As Boolean = False
        ''' <summary>
        ''' Filter text captured from FilterExpression on the first top-level pass after a filter
        ''' edit, with " %" collapsed to "%". It is written verbatim as the record source's
        ''' FilterString on a following pass and then emptied.
        ''' </summary>
        Private gFilterToUse As String

        ''' <summary>
        ''' Runs the base refresh with the current expression and then clears FilterExpression.
        ''' After that, the DoGroupColumn branches that need a non-empty expression are skipped
        ''' until the grid supplies a new one.
        ''' </summary>
        Protected Overrides Sub DoRefresh(ByVal useRowsKeeper As Boolean)
            MyBase.DoRefresh(useRowsKeeper)
            MyBase.FilterExpression = Nothing
        End Sub

        ''' <summary>
        ''' Copies the grid's sort columns into the afDataObject record source's OrderByColumns,
        ''' mapping Descending to Desc and everything else to Asc. The base sort is not called here,
        ''' so row order comes from what the record source returns. For other data sources nothing
        ''' happens.
        ''' </summary>
        Protected Overrides Sub DoSortRows()
            If TypeOf Me.DataSource Is afDataObject Then
                Dim rOrderByColumns As Global.Braletix.Common.Data.Columns.afOrderByColumnCollection
                Dim rVirtualDataSource As afDataObject = CType(Me.DataSource, afDataObject)
                If Not rVirtualDataSource Is Nothing Then
                    rOrderByColumns = rVirtualDataSource.RecordSource.OrderByColumns
                    ' The old ordering is cleared only when a new one exists, so an empty SortInfo
                    ' (for example after OnEndNewItemRow) leaves the previous OrderByColumns in
                    ' place.
                    If MyBase.SortInfo.Count > 0 Then
                        rOrderByColumns.Clear()
                    End If
                    Dim rSortInfo As DevExpress.Data.Helpers.DataColumnSortInfo
                    For Each rSortInfo In MyBase.SortInfo
                        ' Columns are added in SortInfo order, so the grid's first sort column
                        ' becomes the first entry of OrderByColumns.
                        rOrderByColumns.Add(rSortInfo.ColumnInfo.Name, IIf(rSortInfo.SortOrder = DevExpress.Data.ColumnSortOrder.Descending, Global.Braletix.Common.Data.Utils.eDescAsc.Desc, Global.Braletix.Common.Data.Utils.eDescAsc.Asc))
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Called by the base controller while it builds groups. It repeats DoSortRows' copy of the
        ''' sort columns, this time from the sortInfo argument. Calls with no parent group also
        ''' translate a pending grid filter into RecordSource.FilterString and reload the data
        ''' source before the base grouping runs.
        ''' </summary>
        Protected Overrides Sub DoGroupColumn(ByVal sortInfo As DevExpress.Data.Helpers.DataColumnSortInfoCollection, ByVal groupInfo As DevExpress.Data.GroupRowInfoCollection, ByVal controllerRow As Integer, ByVal rowCount As Integer, ByVal parentGroup As DevExpress.Data.GroupRowInfo)
            If TypeOf Me.DataSource Is afDataObject Then
                ' When gIsRefreshing is set, the translation and refresh are skipped, but the base
                ' grouping below still runs.
                If Not gIsRefreshing Then
                    Dim rOrderByColumns As Global.Braletix.Common.Data.Columns.afOrderByColumnCollection
                    Dim rVirtualDataSource As afDataObject = CType(Me.DataSource, afDataObject)
                    If Not rVirtualDataSource Is Nothing Then
                        rOrderByColumns = rVirtualDataSource.RecordSource.OrderByColumns
                        ' This is the sortInfo passed in, not the controller's SortInfo; an empty
                        ' collection keeps the previous order.
                        If sortInfo.Count > 0 Then
                            rOrderByColumns.Clear()
                        End If
                        Dim rSortInfo As DevExpress.Data.Helpers.DataColumnSortInfo
                        For Each rSortInfo In sortInfo
                            rOrderByColumns.Add(rSortInfo.ColumnInfo.Name, IIf(rSortInfo.SortOrder = DevExpress.Data.ColumnSortOrder.Descending, Global.Braletix.Common.Data.Utils.eDescAsc.Desc, Global.Braletix.Common.Data.Utils.eDescAsc.Asc))
                        Next
                        ' The binary comparison against the full type name matches only afGridView
                        ' itself. Any other client, including a class derived from afGridView,
                        ' goes through the afBandedGridView cast, which throws if the client isn't
                        ' one.
                        Dim rIsNewGrid As Boolean = StrComp(Me.DataClient.GetType.FullName, "Braletix.Win.Controls.Utils.afGrid.afGridView", CompareMethod.Binary) = 0
                        Dim rIsFiltering As Boolean
                        If rIsNewGrid Then
                            rIsFiltering = CType(Me.DataClient, afGridView).gAfIsFiltering
                        Else
                            rIsFiltering = CType(Me.DataClient, afBandedGrid.afBandedGridView).gAfIsFiltering
                        End If
                        ' Only calls without a parent group reach the filter logic, so calls for
                        ' subgroups neither stash nor refresh.
                        If parentGroup Is Nothing Then
                            ' First stage: the view reports a filter edit, nothing is stashed yet,
                            ' and the expression is non-empty. The expression is then only
                            ' recorded and suppression turned on; no refresh happens in this call.
                            If rIsFiltering AndAlso Not gSupressRefreshData AndAlso Not String.IsNullOrEmpty(Me.FilterExpression) Then
                                gSupressRefreshData = True
                                ' Example: "[Name] Like 'ab %'" is stored as "[Name] Like 'ab%'".
                                ' This text is later used as it stands, without going through
                                ' FilterQuery.
                                gFilterToUse = Me.FilterExpression.Replace(" %", "%").Trim
                            Else
                                ' Second stage: a stashed expression takes priority over the
                                ' current FilterExpression and is written directly to the record
                                ' source, and the view's filtering flag is reset.
                                If Not String.IsNullOrEmpty(gFilterToUse) Then
                                    CType(Me.DataSource, afDataObject).RecordSource.FilterString = gFilterToUse
                                    If rIsNewGrid Then
                                        CType(Me.DataClient, afGridView).gAfIsFiltering = False
                                    Else
                                        CType(Me.DataClient, afBandedGrid.afBandedGridView).gAfIsFiltering = False
                                    End If
                                ElseIf Not String.IsNullOrEmpty(Me.FilterExpression) Then
                                    If rIsNewGrid Then
                                        CType(Me.DataClient, afGridView).gAfIsFiltering = False
                                    Else
                                        CType(Me.DataClient, afBandedGrid.afBandedGridView).gAfIsFiltering = False
                                    End If
                                    ' Without a stash, the current criteria are translated by
                                    ' FilterQuery. It can throw, for example NotSupportedException
                                    ' from GetOperator or GetDateFilter, or a parse error on a
                                    ' value. Because this lies outside the Try below, such an
                                    ' exception leaves DoGroupColumn.
                                    Dim rFilterQuery As String = ""
                                    rFilterQuery = FilterQuery(Me.FilterCriteria, Me.DataSource, Me.FilterExpression)
                                    CType(Me.DataSource, afDataObject).RecordSource.FilterString = rFilterQuery
                                End If
                                ' The refresh runs on every second-stage pass, even when neither
                                ' branch above set a FilterString; the record source then keeps
                                ' whatever filter it already had.
                                gFilterToUse = ""
                                ' IsGridFilter is set True only around this RefreshDataSource call
                                ' and reset immediately after it.
                                CType(Me.DataSource, afDataObject).IsGridFilter = True
                                CType(Me.DataSource, afDataObject).RefreshDataSource()
                                CType(Me.DataSource, afDataObject).IsGridFilter = False
                                ' Clearing suppression lets the next filter edit start a new
                                ' stash.
                                gSupressRefreshData = False
                            End If
                        End If
                    End If
                End If
                ' Exceptions from the base grouping are caught and dropped here, neither logged
                ' nor rethrown. The base grouping is reached only when the data source is an
                ' afDataObject.
                Try
                    MyBase.DoGroupColumn(sortInfo, groupInfo, controllerRow, rowCount, parentGroup)
                Catch ex As Exception

                End Try
            End If
        End Sub

        ''' <summary>
        ''' Shows a Yes/No box with the localized af_ConfirmDelete text and af_Confirm caption. Any
        ''' answer other than Yes leaves the rows untouched.
        ''' </summary>
        Public Overrides Sub DeleteSelectedRows()
            If DevExpress.XtraEditors.XtraMessageBox.Show(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_ConfirmDelete), VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Confirm), MessageBoxButtons.YesNo) = DialogResult.Yes Then
                MyBase.DeleteSelectedRows()
            End If
        End Sub

        ''' <summary>
        ''' After the new-item row is committed, the grid's sort is dropped. Because DoSortRows
        ''' clears OrderByColumns only for a non-empty SortInfo, the record source keeps its last
        ''' ordering.
        ''' </summary>
        Protected Overrides Sub OnEndNewItemRow()
            MyBase.OnEndNewItemRow()
            If MyBase.SortInfo.Count > 0 Then
                MyBase.SortInfo.Clear()
            End If
        End Sub

        ''' <summary>
        ''' Turns the grid's criteria tree into a filter string for the record source. Each operand
        ''' of a top-level GroupOperator is rendered and joined with the group's operator name, and
        ''' one level of nested groups is rendered in parentheses. A single BinaryOperator or
        ''' FunctionOperator is rendered alone, and any other criteria type returns
        ''' pFilterExpression unchanged. Values are written by column type: dates as quoted
        ''' yyyyMMdd, numbers unquoted with a dot decimal mark, Booleans and non-Like strings quoted
        ''' with doubled single quotes, and anything else as a contains-Like.
        ''' </summary>
        Private Shared Function FilterQuery(pFilterCriteria As CriteriaOperator, pDataSource As afDataObject, pFilterExpression As String) As String
            Dim rQuery As String = ""

            If TypeOf pFilterCriteria Is GroupOperator Then
                Dim rGroupOperator As GroupOperator = pFilterCriteria
                Dim rOperandsCount As Integer = rGroupOperator.Operands.Count
                ' rMulti counts the operands already handled, so the group's operator name is
                ' inserted before every operand after the first.
                Dim rMulti As Integer = 0
                For i As Integer = 0 To rOperandsCount - 1
                    If TypeOf rGroupOperator.Operands(i) Is BinaryOperator Then
                        If TypeOf CType(rGroupOperator.Operands(i), BinaryOperator).RightOperand Is FunctionOperator Then
                            ''Tratemiento de FunctionOperators
                            Dim rBinaryOperator As BinaryOperator = CType(rGroupOperator.Operands(i), BinaryOperator)
                            ' The casts expect a property on the left; a comparison whose left
                            ' side is not an OperandProperty throws InvalidCastException.
                            Dim rOperandProperty As OperandProperty = CType(rBinaryOperator.LeftOperand, OperandProperty)
                            Dim rFunctionOperator As FunctionOperator = CType(rBinaryOperator.RightOperand, FunctionOperator)
                            Dim rBinaryOperatorType As BinaryOperatorType = rBinaryOperator.OperatorType
                            If rMulti > 0 Then
                                ' The enum's ToString gives names such as And or Or, which become
                                ' the separator, e.g. "A=1 And B=2".
                                rQuery &= " " & rGroupOperator.OperatorType.ToString & " "
                            End If
                            ' The column is looked up by property name. When the lookup yields
                            ' Nothing, or the column isn't DateTime, no text is appended for this
                            ' operand.
                            Dim rField As DataColumn = CType(pDataSource.DataSource.Columns(rOperandProperty.PropertyName), DataColumn)
                            If Not rField Is Nothing AndAlso rField.DataType.ToString = "System.DateTime" Then
                                rQuery &= GetBinaryFunctionFilter(rOperandProperty.PropertyName, rFunctionOperator.OperatorType, rBinaryOperatorType)
                            End If
                            rMulti += 1
                        Else
                            ''Tratamiento de BinaryOperator
                            Dim rBinaryOperator As BinaryOperator = CType(rGroupOperator.Operands(i), BinaryOperator)
                            Dim rOperandProperty As OperandProperty = CType(rBinaryOperator.LeftOperand, OperandProperty)
                            ' The right side must be a constant OperandValue; its value is read
                            ' through ToString before any parsing.
                            Dim rOperandValue As OperandValue = CType(rBinaryOperator.RightOperand, OperandValue)
                            Dim rBinaryOperatorType As BinaryOperatorType = rBinaryOperator.OperatorType
                            If rMulti > 0 Then
                                rQuery &= " " & rGroupOperator.OperatorType.ToString & " "
                            End If
                            Dim rField As DataColumn = CType(pDataSource.DataSource.Columns(rOperandProperty.PropertyName), DataColumn)
                            If Not rField Is Nothing AndAlso rField.DataType.ToString = "System.DateTime" Then
                                If rBinaryOperatorType = BinaryOperatorType.Like Then
                                    ' Like on a date becomes a one-day half-open range: a value
                                    ' that parses to day D yields Field >= 'D' AND Field < 'D+1',
                                    ' both as yyyyMMdd. The percent signs the grid adds for Like
                                    ' are stripped before parsing.
                                    rQuery &= "(" & rOperandProperty.PropertyName & " >= '" & System.DateTime.Parse(rOperandValue.Value.ToString.Replace("%", "")).ToString("yyyyMMdd") & "' AND " & rOperandProperty.PropertyName & " < '" & System.DateTime.Parse(rOperandValue.Value.ToString.Replace("%", "")).AddDays(1).ToString("yyyyMMdd") & "')"
                                Else
                                    ' Other comparisons go through GetOperator, which throws
                                    ' NotSupportedException for operator types outside the six it
                                    ' maps.
                                    rQuery &= rOperandProperty.PropertyName & GetOperator(rBinaryOperatorType) & "'" & System.DateTime.Parse(rOperandValue.Value.ToString.Replace("%", "")).ToString("yyyyMMdd") & "'"
                                End If
                            ElseIf Not rField Is Nothing AndAlso rField.DataType.ToString = "System.Boolean" Then
                                ' A Boolean becomes quoted text, so True is written as
                                ' Field='True'.
                                rQuery &= rOperandProperty.PropertyName + GetOperator(rBinaryOperatorType) & "'" & Convert.ToString(rOperandValue.Value).Replace("'", "''") & "'"
                            ElseIf Not rField Is Nothing AndAlso rField.DataType.ToString = "System.Double" Then
                                If rBinaryOperatorType = BinaryOperatorType.Like Then
                                    ' Like on a number becomes equality. The number is formatted
                                    ' with the current culture, and the comma-to-dot Replace over
                                    ' the whole text normalizes the decimal mark: 1.5 rendered as
                                    ' "1,5" ends up as Field=1.5.
                                    rQuery &= (rOperandProperty.PropertyName & GetOperator(BinaryOperatorType.Equal) & Double.Parse(rOperandValue.Value.ToString.Replace("%", ""))).Replace(",", ".")
                                Else
                                    rQuery &= (rOperandProperty.PropertyName & GetOperator(rBinaryOperatorType) & Double.Parse(rOperandValue.Value.ToString.Replace("%", ""))).Replace(",", ".")
                                End If
                            ElseIf Not rField Is Nothing AndAlso rField.DataType.ToString = "System.Decimal" Then
                                If rBinaryOperatorType = BinaryOperatorType.Like Then
                                    ' Same handling as Double. This Decimal parse uses default
                                    ' number styles, unlike the single-condition Decimal branch
                                    ' further down.
                                    rQuery &= (rOperandProperty.PropertyName & GetOperator(BinaryOperatorType.Equal) & Decimal.Parse(rOperandValue.Value.ToString.Replace("%", ""))).Replace(",", ".")
                                Else
                                    rQuery &= (rOperandProperty.PropertyName & GetOperator(rBinaryOperatorType) & Decimal.Parse(rOperandValue.Value.ToString.Replace("%", ""))).Replace(",", ".")
                                End If
                            ElseIf Not rField Is Nothing AndAlso rField.DataType.ToString = "System.Int32" Then
                                If rBinaryOperatorType = BinaryOperatorType.Like Then
                                    ' An Int32 value "12%" becomes Field=12; a non-numeric value
                                    ' makes Integer.Parse throw FormatException.
                                    rQuery &= rOperandProperty.PropertyName & GetOperator(BinaryOperatorType.Equal) & Integer.Parse(rOperandValue.Value.ToString.Replace("%", ""))
                                Else
                                    rQuery &= rOperandProperty.PropertyName & GetOperator(rBinaryOperatorType) & Integer.Parse(rOperandValue.Value.ToString.Replace("%", ""))
                                End If
                            ElseIf Not rField Is Nothing AndAlso rField.DataType.ToString = "System.String" Then
                                If rBinaryOperatorType = BinaryOperatorType.Like Or rBinaryOperatorType = BinaryOperatorType.Like Then
                                    ' The grid's value is prefixed with "%" after " %" and "[%]"
                                    ' are collapsed to "%", and BinaryOperator.ToString renders it
                                    ' as criteria-language text. No trailing "%" is added here,
                                    ' unlike the single-condition path.
                                    rQuery &= New BinaryOperator(rOperandProperty.PropertyName, "%" & rOperandValue.Value.ToString.Replace(" %", "%").Replace("[%]", "%").Trim(), BinaryOperatorType.Like).ToString()
                                Else
                                    ' Non-Like string comparisons become quoted literals with
                                    ' embedded single quotes doubled, so O'Neil is written as
                                    ' Field='O''Neil'.
                                    rQuery &= rOperandProperty.PropertyName & GetOperator(rBinaryOperatorType) & "'" & rOperandValue.Value.ToString.Replace(" %", "%").Replace("[%]", "%").Trim().Replace("'", "''") & "'"
                                End If
                            Else
                                ' Columns of other types, and properties not found in the data
                                ' source, become a contains match: every "%" is removed and the
                                ' value is wrapped, so "ab%" becomes Like '%ab%'.
                                rQuery &= New BinaryOperator(rOperandProperty.PropertyName, "%" & rOperandValue.Value.ToString.Replace(" %", "%").Replace("%", "").Trim() & "%", BinaryOperatorType.Like).ToString
                            End If
                            rMulti += 1
                        End If
                    ElseIf TypeOf rGroupOperator.Operands(i) Is FunctionOperator Then
                        Dim rFunctionOperator As FunctionOperator = CType(rGroupOperator.Operands(i), FunctionOperator)
                        If rMulti > 0 Then
                            rQuery &= " " & rGroupOperator.OperatorType.ToString & " "
                        End If
                        ' A function operand renders as "[Field]". The brackets are removed for
                        ' the column lookup, but GetDateFilter receives the bracketed form and
                        ' writes it into the range.
                        Dim rField As DataColumn = CType(pDataSource.DataSource.Columns(rFunctionOperator.Operands(0).ToString.Replace("[", "").Replace("]", "")), DataColumn)
                        If Not rField Is Nothing AndAlso rField.DataType.ToString = "System.DateTime" Then
                            ' Only DateTime columns are translated. GetDateFilter throws
                            ' NotSupportedException for function types outside its
                            ' Outlook-interval list.
                            rQuery &= "(" & GetDateFilter(rFunctionOperator.OperatorType, rFunctionOperator.Operands(0).ToString) & ")"
                        End If
                        rMulti += 1
                    Else
                        If rMulti > 0 Then
                            rQuery &= " " & rGroupOperator.OperatorType.ToString & " "
                        End If
                        ' Nested groups are handled one level deep with fewer rules: DateTime
                        ' columns as above, every other column type as a contains-Like, and any
                        ' other operand through its own ToString.
                        If TypeOf rGroupOperator.Operands(i) Is GroupOperator Then
                            Dim rQueryTemp As String
                            Dim rOperandsCount2 As Integer = CType(rGroupOperator.Operands(i), GroupOperator).Operands.Count
                            Dim rMulti2 As Integer = 0
                            rQueryTemp = ""
                            For j As Integer = 0 To rOperandsCount2 - 1
                                If TypeOf CType(rGroupOperator.Operands(i), GroupOperator).Operands(j) Is BinaryOperator Then
                                    If TypeOf CType(CType(rGroupOperator.Operands(i), GroupOperator).Operands(j), BinaryOperator).RightOperand Is FunctionOperator Then
                                        ''Tratemiento de FunctionOperators
                                        Dim rBinaryOperator As BinaryOperator = CType(CType(rGroupOperator.Operands(i), GroupOperator).Operands(j), BinaryOperator)
                                        Dim rOperandProperty As OperandProperty = CType(rBinaryOperator.LeftOperand, OperandProperty)
                                        Dim rFunctionOperator As FunctionOperator = CType(rBinaryOperator.RightOperand, FunctionOperator)
                                        Dim rBinaryOperatorType As BinaryOperatorType = rBinaryOperator.OperatorType
                                        If Not TypeOf pDataSource Is afDataObject Then
                                            ' pDataSource is typed afDataObject, so this test
                                            ' fails only when it is Nothing. Exit Function then
                                            ' returns Nothing, not the text built so far.
                                            Exit Function
                                        End If
                                        If rMulti2 > 0 Then
                                            rQueryTemp &= " " & CType(rGroupOperator.Operands(i), GroupOperator).OperatorType.ToString & " "
                                        End If
                                        Dim rField As DataColumn = CType(pDataSource.DataSource.Columns(rOperandProperty.PropertyName), DataColumn)
                                        If Not rField Is Nothing AndAlso rField.DataType.ToString = "System.DateTime" Then
                                            rQueryTemp &= GetBinaryFunctionFilter(rOperandProperty.PropertyName, rFunctionOperator.OperatorType, rBinaryOperatorType)
                                        End If
                                        rMulti2 += 1
                                    Else
                                        ''Tratamiento de BinaryOperator
                                        Dim rBinaryOperator As BinaryOperator = CType(CType(rGroupOperator.Operands(i), GroupOperator).Operands(j), BinaryOperator)
                                        Dim rOperandProperty As OperandProperty = CType(rBinaryOperator.LeftOperand, OperandProperty)
                                        Dim rOperandValue As OperandValue = CType(rBinaryOperator.RightOperand, OperandValue)
                                        Dim rBinaryOperatorType As BinaryOperatorType = rBinaryOperator.OperatorType
                                        If rMulti2 > 0 Then
                                            rQueryTemp &= " " & CType(rGroupOperator.Operands(i), GroupOperator).OperatorType.ToString & " "
                                        End If
                                        Dim rField As DataColumn = CType(pDataSource.DataSource.Columns(rOperandProperty.PropertyName), DataColumn)
                                        If Not rField Is Nothing AndAlso rField.DataType.ToString = "System.DateTime" Then
                                            If rBinaryOperatorType = BinaryOperatorType.Like Then
                                                rQueryTemp &= "(" & rOperandProperty.PropertyName & " >= '" & System.DateTime.Parse(rOperandValue.Value.ToString.Replace("%", "")).ToString("yyyyMMdd") & "' AND " & rOperandProperty.PropertyName & " < '" & System.DateTime.Parse(rOperandValue.Value.ToString.Replace("%", "")).AddDays(1).ToString("yyyyMMdd") & "')"
                                            Else
                                                rQueryTemp &= rOperandProperty.PropertyName & GetOperator(rBinaryOperatorType) & "'" & System.DateTime.Parse(rOperandValue.Value.ToString.Replace("%", "")).ToString("yyyyMMdd") & "'"
                                            End If
                                        Else
                                            ' Unlike the top level, numbers, Booleans and strings
                                            ' inside a nested group all become contains-Like
                                            ' matches with "%" on both sides.
                                            rQueryTemp &= New BinaryOperator(rOperandProperty.PropertyName, "%" & rOperandValue.Value.ToString.Replace(" %", "%").Replace("%", "").Trim() & "%", BinaryOperatorType.Like).ToString
                                        End If
                                        rMulti2 += 1
                                    End If
                                Else
                                    If TypeOf CType(rGroupOperator.Operands(i), GroupOperator).Operands(j) Is FunctionOperator Then
                                        Dim rFunctionOperator As FunctionOperator = CType(CType(rGroupOperator.Operands(i), GroupOperator).Operands(j), FunctionOperator)
                                        If rMulti2 > 0 Then
                                            rQueryTemp &= " " & CType(rGroupOperator.Operands(i), GroupOperator).OperatorType.ToString & " "
                                        End If
                                        Dim rField As DataColumn = CType(pDataSource.DataSource.Columns(rFunctionOperator.Operands(0).ToString.Replace("[", "").Replace("]", "")), DataColumn)
                                        If Not rField Is Nothing AndAlso rField.DataType.ToString = "System.DateTime" Then
                                            rQueryTemp &= "(" & GetDateFilter(rFunctionOperator.OperatorType, rFunctionOperator.Operands(0).ToString) & ")"
                                        End If
                                        rMulti2 += 1
                                    Else
                                        ' Operands of other kinds, including groups nested deeper,
                                        ' are appended as their own criteria-language text.
                                        rQueryTemp &= CType(rGroupOperator.Operands(i), GroupOperator).Operands(j).ToString
                                        rMulti2 += 1
                                    End If
                                End If
                            Next
                            ' The nested result is parenthesised, so its own And/Or binds before
                            ' the outer separator.
                            rQuery &= "(" & rQueryTemp & ")"
                        Else
                            ' Other operand kinds at the top level, such as a unary or In
                            ' operator, are appended through ToString.
                            rQuery &= rGroupOperator.Operands(i).ToString
                        End If
                        rMulti += 1
                    End If
                Next
            ElseIf TypeOf pFilterCriteria Is BinaryOperator Then
                Dim rBinaryOperator As BinaryOperator = CType(pFilterCriteria, BinaryOperator)
                If TypeOf rBinaryOperator.RightOperand Is FunctionOperator Then
                    Dim rOperandProperty As OperandProperty = CType(rBinaryOperator.LeftOperand, OperandProperty)
                    Dim rFunctionOperator As FunctionOperator = CType(rBinaryOperator.RightOperand, FunctionOperator)
                    Dim rBinaryOperatorType As BinaryOperatorType = rBinaryOperator.OperatorType
                    ' With no data source object, the filter is empty.
                    If Not TypeOf pDataSource Is afDataObject Then
                        Return ""
                    End If
                    Dim rField As DataColumn = CType(pDataSource.DataSource.Columns(rOperandProperty.PropertyName), DataColumn)
                    If Not rField Is Nothing AndAlso rField.DataType.ToString = "System.DateTime" Then
                        rQuery = GetBinaryFunctionFilter(rOperandProperty.PropertyName, rFunctionOperator.OperatorType, rBinaryOperatorType)
                    End If
                Else
                    Dim rOperandProperty As OperandProperty = CType(rBinaryOperator.LeftOperand, OperandProperty)
                    Dim rOperandValue As OperandValue = CType(rBinaryOperator.RightOperand, OperandValue)
                    Dim rBinaryOperatorType As BinaryOperatorType = rBinaryOperator.OperatorType
                    If Not TypeOf pDataSource Is afDataObject Then
                        Return ""
                    End If
                    Dim rField As DataColumn = CType(pDataSource.DataSource.Columns(rOperandProperty.PropertyName), DataColumn)
                    If Not rField Is Nothing AndAlso rField.DataType.ToString = "System.DateTime" Then
                        ' A single date condition keeps its operator against the yyyyMMdd text; a
                        ' Like uses "=".
                        rQuery = rOperandProperty.PropertyName & GetOperator(If(rBinaryOperatorType = BinaryOperatorType.Like, BinaryOperatorType.Equal, rBinaryOperatorType)) & "'" & System.DateTime.Parse(rOperandValue.Value.ToString.Replace("%", "")).ToString("yyyyMMdd") & "'"
                    ElseIf Not rField Is Nothing AndAlso rField.DataType.ToString = "System.Boolean" Then
                        rQuery &= rOperandProperty.PropertyName + GetOperator(rBinaryOperatorType) & "'" & Convert.ToString(rOperandValue.Value).Replace("'", "''") & "'"
                    ElseIf Not rField Is Nothing AndAlso rField.DataType.ToString = "System.Decimal" Then
                        If rBinaryOperatorType = BinaryOperatorType.Like Then
                            ' Only this Decimal branch parses with NumberStyles.Any, which also
                            ' accepts thousands separators, currency symbols and surrounding
                            ' whitespace in the value.
                            rQuery &= (rOperandProperty.PropertyName & GetOperator(BinaryOperatorType.Equal) & Decimal.Parse(rOperandValue.Value.ToString.Replace("%", ""), System.Globalization.NumberStyles.Any)).Replace(",", ".")
                        Else
                            rQuery &= (rOperandProperty.PropertyName & GetOperator(rBinaryOperatorType) & Decimal.Parse(rOperandValue.Value.ToString.Replace("%", ""), System.Globalization.NumberStyles.Any)).Replace(",", ".")
                        End If
                    ElseIf Not rField Is Nothing AndAlso rField.DataType.ToString = "System.Double" Then
                        If rBinaryOperatorType = BinaryOperatorType.Like Then
                            rQuery &= (rOperandProperty.PropertyName & GetOperator(BinaryOperatorType.Equal) & Double.Parse(rOperandValue.Value.ToString.Replace("%", ""))).Replace(",", ".")
                        Else
                            rQuery &= (rOperandProperty.PropertyName & GetOperator(rBinaryOperatorType) & Double.Parse(rOperandValue.Value.ToString.Replace("%", ""))).Replace(",", ".")
                        End If
                    ElseIf Not rField Is Nothing AndAlso rField.DataType.ToString = "System.Int32" Then
                        If rBinaryOperatorType = BinaryOperatorType.Like Then
                            rQuery &= rOperandProperty.PropertyName & GetOperator(BinaryOperatorType.Equal) & Integer.Parse(rOperandValue.Value.ToString.Replace("%", ""))
                        Else
                            rQuery &= rOperandProperty.PropertyName & GetOperator(rBinaryOperatorType) & Integer.Parse(rOperandValue.Value.ToString.Replace("%", ""))
                        End If
                    ElseIf Not rField Is Nothing AndAlso rField.DataType.ToString = "System.String" Then
                        If rBinaryOperatorType = BinaryOperatorType.Like Or rBinaryOperatorType = BinaryOperatorType.Like Then
                            ' Here the value is wrapped with "%" on both sides, so "ab" becomes
                            ' the contains match Like '%ab%'.
                            rQuery &= New BinaryOperator(rOperandProperty.PropertyName, "%" & rOperandValue.Value.ToString.Replace(" %", "%").Replace("[%]", "%").Trim() & "%", BinaryOperatorType.Like).ToString()
                        Else
                            rQuery &= rOperandProperty.PropertyName & GetOperator(rBinaryOperatorType) & "'" & rOperandValue.Value.ToString.Replace(" %", "%").Replace("[%]", "%").Trim().Replace("'", "''") & "'"
                        End If
                    Else
                        ' Fallback for other column types or unknown properties: "%" is stripped
                        ' and the value re-wrapped as a contains-Like, without the space collapse
                        ' and Trim used in the group path.
                        rQuery = New BinaryOperator(rOperandProperty.PropertyName, "%" & rOperandValue.Value.ToString.Replace("%", "") & "%", BinaryOperatorType.Like).ToString
                    End If
                End If
            ElseIf TypeOf pFilterCriteria Is FunctionOperator Then
                ''Tratamiento de FunctionOperators
                Dim rFunctionOperator As FunctionOperator = CType(pFilterCriteria, FunctionOperator)
                ' A lone function criterion is translated only for a DateTime column; otherwise
                ' the result stays empty.
                Dim rField As DataColumn = CType(pDataSource.DataSource.Columns(rFunctionOperator.Operands(0).ToString.Replace("[", "").Replace("]", "")), DataColumn)
                If Not rField Is Nothing AndAlso rField.DataType.ToString = "System.DateTime" Then
                    rQuery &= "(" & GetDateFilter(rFunctionOperator.OperatorType, rFunctionOperator.Operands(0).ToString) & ")"
                End If
            Else
                ' Criteria shapes not handled above pass through as the grid's own expression
                ' text.
                rQuery = pFilterExpression
            End If
            Return rQuery
        End Function

        ''' <summary>
        ''' Replaces a relative-date function on the right of a comparison with a fixed yyyyMMdd
        ''' string computed from today, then lets BinaryOperator render field, operator and that
        ''' string as criteria text. Week values use the day-of-week number (0 for Sunday through 6
        ''' for Saturday) to step to a Monday, and month and year values use their first day.
        ''' Function types not listed return an empty string, so the caller appends nothing.
        ''' </summary>
        Private Shared Function GetBinaryFunctionFilter(ByVal pFieldName As String, ByVal pFunctionalOperator As FunctionOperatorType, ByVal pBinaryOperator As BinaryOperatorType) As String
            Dim rQuery As String = ""
            Select Case pFunctionalOperator
                Case FunctionOperatorType.LocalDateTimeDayAfterTomorrow
                    rQuery = New BinaryOperator(pFieldName, DateTime.Today.AddDays(2).ToString("yyyyMMdd").Replace("%", "").Replace("#", ""), pBinaryOperator).ToString
                Case FunctionOperatorType.LocalDateTimeYesterday
                    rQuery = New BinaryOperator(pFieldName, DateTime.Today.AddDays(-1).ToString("yyyyMMdd").Replace("%", "").Replace("#", ""), pBinaryOperator).ToString
                Case FunctionOperatorType.LocalDateTimeLastWeek
                    ' Monday of last week: on a Wednesday (3) this is today - 6 - 3, i.e. today -
                    ' 9.
                    rQuery = New BinaryOperator(pFieldName, DateTime.Today.AddDays(-6).AddDays(0 - Integer.Parse(DateTime.Today.DayOfWeek)).ToString("yyyyMMdd").Replace("%", "").Replace("#", ""), pBinaryOperator).ToString
                Case FunctionOperatorType.LocalDateTimeNextYear
                    ' First day of next year: next year's yyyy followed by 0101.
                    rQuery = New BinaryOperator(pFieldName, DateTime.Today.AddYears(1).ToString("yyyy").Replace("%", "").Replace("#", "") & "0101", pBinaryOperator).ToString
                Case FunctionOperatorType.LocalDateTimeNextMonth
                    rQuery = New BinaryOperator(pFieldName, DateTime.Today.AddMonths(1).ToString("yyyyMM").Replace("%", "").Replace("#", "") & "01", pBinaryOperator).ToString
                Case FunctionOperatorType.LocalDateTimeNextWeek
                    ' Monday of next week: on a Wednesday, today + 8 - 3, i.e. today + 5.
                    rQuery = New BinaryOperator(pFieldName, DateTime.Today.AddDays(8).AddDays(0 - Integer.Parse(DateTime.Today.DayOfWeek)).ToString("yyyyMMdd").Replace("%", "").Replace("#", ""), pBinaryOperator).ToString
                Case FunctionOperatorType.LocalDateTimeThisYear
                    rQuery = New BinaryOperator(pFieldName, DateTime.Today.ToString("yyyy").Replace("%", "").Replace("#", "") & "0101", pBinaryOperator).ToString
                Case FunctionOperatorType.LocalDateTimeThisMonth
                    rQuery = New BinaryOperator(pFieldName, DateTime.Today.ToString("yyyyMM").Replace("%", "").Replace("#", "") & "01", pBinaryOperator).ToString
                Case FunctionOperatorType.LocalDateTimeThisWeek
                    ' Monday of this week: on a Wednesday, today + 1 - 3, i.e. today - 2. On a
                    ' Sunday (0) it gives tomorrow.
                    rQuery = New BinaryOperator(pFieldName, DateTime.Today.AddDays(1).AddDays(0 - Integer.Parse(DateTime.Today.DayOfWeek)).ToString("yyyyMMdd").Replace("%", "").Replace("#", ""), pBinaryOperator).ToString
                Case FunctionOperatorType.LocalDateTimeToday
                    rQuery = New BinaryOperator(pFieldName, DateTime.Today.ToString("yyyyMMdd").Replace("%", "").Replace("#", ""), pBinaryOperator).ToString
                Case FunctionOperatorType.LocalDateTimeTomorrow
                    rQuery = New BinaryOperator(pFieldName, DateTime.Today.AddDays(1).ToString("yyyyMMdd").Replace("%", "").Replace("#", ""), pBinaryOperator).ToString
                Case FunctionOperatorType.LocalDateTimeTwoWeeksAway
                    ' The Monday two weeks on: on a Wednesday, today + 15 - 3, i.e. today + 12.
                    rQuery = New BinaryOperator(pFieldName, DateTime.Today.AddDays(15).AddDays(0 - Integer.Parse(DateTime.Today.DayOfWeek)).ToString("yyyyMMdd").Replace("%", "").Replace("#", ""), pBinaryOperator).ToString
                Case FunctionOperatorType.LocalDateTimeNow
                    ' Now is reduced to today's date, giving the same string as
                    ' LocalDateTimeToday.
                    rQuery = New BinaryOperator(pFieldName, DateTime.Today.ToString("yyyyMMdd").Replace("%", "").Replace("#", ""), pBinaryOperator).ToString
            End Select
            Return rQuery
        End Function

        ''' <summary>
        ''' Builds a date-range condition for one of the grid's Outlook-style interval functions,
        ''' comparing pFieldName with yyyyMMdd string literals relative to today. Ranges include
        ''' their start and exclude their end, except the "later" intervals, which start strictly
        ''' after today's string. pFieldName arrives bracketed from FilterQuery and is inserted as
        ''' given. Any other function type throws NotSupportedException.
        ''' </summary>
        Private Shared Function GetDateFilter(ByVal pFunctionType As FunctionOperatorType, ByVal pFieldName As String) As String
            Select Case pFunctionType
                Case FunctionOperatorType.IsOutlookIntervalLaterThisYear
                    Dim rQuery As String = ""
                    ' Later this year: after today and before the first day of next year, built
                    ' from next year's yyyy plus 0101.
                    rQuery &= "(" & pFieldName & ">'" & DateTime.Today().ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "' and " & pFieldName & "< '" & DateTime.Today.AddYears(1).ToString("yyyy") & "0101')"
                    Return rQuery
                Case FunctionOperatorType.IsOutlookIntervalEarlierThisYear
                    Dim rQuery As String = ""
                    ' Earlier this year: from the first day of the current year up to, but not
                    ' including, today.
                    rQuery &= "(" & pFieldName & ">='" & DateTime.Today.ToString("yyyy").Replace("%", "").Replace("#", "") & "0101" & "' and " & pFieldName & "< '" & DateTime.Today.ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "')"
                    Return rQuery
                Case FunctionOperatorType.IsOutlookIntervalBeyondThisYear
                    Dim rQuery As String = ""
                    ' Beyond this year: from the first day of next year onward, with no upper
                    ' bound.
                    rQuery = pFieldName & ">='" & DateTime.Today.AddYears(1).ToString("yyyy").Replace("%", "").Replace("#", "") & "0101'"
                    Return rQuery
                Case FunctionOperatorType.IsOutlookIntervalEarlierThisMonth
                    Dim rQuery As String = ""
                    rQuery &= "(" & pFieldName & ">='" & DateTime.Today.ToString("yyyyMM").Replace("%", "").Replace("#", "") & "01" & "' and " & pFieldName & "<'" & DateTime.Today.ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "')"
                    Return rQuery
                Case FunctionOperatorType.IsOutlookIntervalEarlierThisWeek
                    Dim rQuery As String = ""
                    ' Earlier this week: from this week's Monday (today + 1 - day-of-week) up to,
                    ' but not including, today.
                    rQuery &= "(" & pFieldName & ">='" & DateTime.Today.AddDays(1).AddDays(0 - Integer.Parse(DateTime.Today.DayOfWeek)).ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "' and " & pFieldName & "<'" & DateTime.Today.ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "')"
                    Return rQuery
                Case FunctionOperatorType.IsOutlookIntervalYesterday
                    Dim rQuery As String = ""
                    rQuery &= "(" & pFieldName & ">='" & DateTime.Today.AddDays(-1).ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "' and " & pFieldName & "<'" & DateTime.Today.ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "')"
                    Return rQuery
                Case FunctionOperatorType.IsOutlookIntervalLastWeek
                    Dim rQuery As String = ""
                    ' Last week runs from the previous Monday to this week's Monday; on a
                    ' Wednesday that is today - 9 up to today - 2.
                    rQuery &= "(" & pFieldName & ">='" & DateTime.Today.AddDays(-6).AddDays(0 - Integer.Parse(DateTime.Today.DayOfWeek)).ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "' and " & pFieldName & "<'" & DateTime.Today.AddDays(1).AddDays(0 - Integer.Parse(DateTime.Today.DayOfWeek)).ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "')"
                    Return rQuery
                Case FunctionOperatorType.IsOutlookIntervalLaterThisMonth
                    Dim rQuery As String = ""
                    ' Later this month: after today and before the first day of next month.
                    rQuery &= "(" & pFieldName & ">'" & DateTime.Today().ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "' and " & pFieldName & "<'" & DateTime.Today.AddMonths(1).ToString("yyyyMM").Replace("%", "").Replace("#", "") & "01')"
                    Return rQuery
                Case FunctionOperatorType.IsOutlookIntervalLaterThisWeek
                    Dim rQuery As String = ""
                    ' Later this week ends before next week's Monday (today + 8 - day-of-week). On
                    ' a Wednesday the range covers Thursday through Sunday.
                    rQuery &= "(" & pFieldName & ">'" & DateTime.Today().ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "' and " & pFieldName & "<'" & DateTime.Today.AddDays(8).AddDays(0 - Integer.Parse(DateTime.Today.DayOfWeek)).ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "')"
                    Return rQuery
                Case FunctionOperatorType.IsOutlookIntervalNextWeek
                    Dim rQuery As String = ""
                    ' Next week runs from next Monday to the Monday after; on a Wednesday that is
                    ' today + 5 up to today + 12.
                    rQuery &= "(" & pFieldName & ">='" & DateTime.Today.AddDays(8).AddDays(0 - Integer.Parse(DateTime.Today.DayOfWeek)).ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "' and " & pFieldName & "<'" & DateTime.Today.AddDays(15).AddDays(0 - Integer.Parse(DateTime.Today.DayOfWeek)).ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "')"
                    Return rQuery
                Case FunctionOperatorType.IsOutlookIntervalPriorThisYear
                    ' Prior this year: anything before the first day of the current year.
                    Return pFieldName & "<'" & DateTime.Today.ToString("yyyy").Replace("%", "").Replace("#", "") & "0101'"
                Case FunctionOperatorType.IsOutlookIntervalToday
                    Dim rQuery As String = ""
                    ' Today is the one-day range from today's string up to tomorrow's.
                    rQuery &= "(" & pFieldName & ">='" & DateTime.Today.ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "' and " & pFieldName & "<'" & DateTime.Today.AddDays(1).ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "')"
                    Return rQuery
                Case FunctionOperatorType.IsOutlookIntervalTomorrow
                    Dim rQuery As String = ""
                    ' Tomorrow is the one-day range from today + 1 up to today + 2.
                    rQuery &= "(" & pFieldName & ">='" & DateTime.Today.AddDays(1).ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "' and " & pFieldName & "<'" & DateTime.Today.AddDays(2).ToString("yyyyMMdd").Replace("%", "").Replace("#", "") & "')"
                    Return rQuery
                Case Else
                    Throw New NotSupportedException(pFunctionType.ToString)
            End Select
        End Function

        ''' <summary>
        ''' Maps the six comparison types to their SQL-style symbols. Like and every other type
        ''' throw NotSupportedException, which is why the Like paths above pass Equal instead.
        ''' </summary>
        Private Shared Function GetOperator(ByVal be As BinaryOperatorType) As String
            Select Case be
                Case BinaryOperatorType.Equal
                    Return "="
                Case BinaryOperatorType.NotEqual
                    Return "<>"
                Case BinaryOperatorType.Less
                    Return "<"
                Case BinaryOperatorType.LessOrEqual
                    Return "<="
                Case BinaryOperatorType.Greater
                    Return ">"
                Case BinaryOperatorType.GreaterOrEqual
                    Return ">="
                Case Else
                    Throw New NotSupportedException(be.ToString)
            End Select
        End Function
    End Class
End Namespace
