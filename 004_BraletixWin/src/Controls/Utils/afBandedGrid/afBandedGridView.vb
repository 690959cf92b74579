Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Imports System.Windows.Forms
Imports DevExpress.XtraEditors
Imports Braletix.Win.Data
Imports Braletix.Win.Forms
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.BandedGrid.ViewInfo
Imports DevExpress.XtraGrid.Views.Base


Namespace Controls.Utils.afBandedGrid

    ''' <summary>
    ''' Extends the banded grid view so that sorting, filtering and layout are carried out through
    ''' the bound afDataObject rather than by the view alone. Filter changes are translated from the
    ''' view's criteria tree into a filter string on the data object's RecordSource, and sorts and
    ''' menu commands then refresh that source. Filter popup values come from a distinct query.
    ''' Mouse events from the view and its in-place editors share one handler, which opens the
    ''' grid's popup menu and re-raises them as this class's own events. LoadLayout snapshots the
    ''' starting layout and builds a registry key, after which every layout change is saved under
    ''' that key.
    ''' </summary>
    Public Class afBandedGridView
        Inherits DevExpress.XtraGrid.Views.BandedGrid.BandedGridView


#Region "Private Properties"
        ''' <summary>
        ''' Backing store for SelectedRow; SelectionChanged writes the controller row of the last
        ''' selection change into it.
        ''' </summary>
        Private gSelectedRow As Integer
        Private gRedirectEvents As Boolean
        ''' <summary>
        ''' Set to True when sorting starts; Browsable(False) keeps it out of the designer's
        ''' property grid.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        Public gAfIsSorting As Boolean
        ''' <summary>
        ''' Raised by StartGrouping and cleared by EndGrouping, so it is True only while a grouping
        ''' operation is running.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        Public gAfIsGrouping As Boolean
        <System.ComponentModel.Browsable(False)> _
        Public gAfIsFiltering As Boolean
        ''' <summary>
        ''' Empty until LoadLayout builds a registry path. While it stays empty, layout changes are
        ''' not saved, and LoadLayout builds the key at most once.
        ''' </summary>
        Private gLayoutKey As String = String.Empty
        ''' <summary>
        ''' Holds the layout that LoadLayout captured before it applied the saved registry layout.
        ''' RestoreLayout rewinds and replays this stream, so it stays empty, and restore does
        ''' nothing, if LoadLayout has not run.
        ''' </summary>
        Private gOriginalLayoutStream As New System.IO.MemoryStream

        ''' <summary>
        ''' Declared by this class and raised by the handlers below with the view as sender.
        ''' Subscribers therefore get mouse-ups from both the grid and any active in-place editor.
        ''' </summary>
        Public Event MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        ''' <summary>
        ''' Raised from MyBase_MouseDown, which also receives mouse-downs from in-place editors
        ''' hooked in ActiveEditorShown.
        ''' </summary>
        Public Event MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        ''' <summary>
        ''' Row index of the last selection change, as reported by the data controller, not the
        ''' focused row handle.
        ''' </summary>
        Public Property SelectedRow() As Integer
            Get
                Return gSelectedRow
            End Get
            Set(ByVal Value As Integer)
                gSelectedRow = Value
            End Set
        End Property
#End Region

#Region "Removed Methods"
#End Region

#Region "Shared Properties"
        ''' <summary>
        ''' Identifies this view type by name, so the grid can tell it apart from the standard
        ''' banded view.
        ''' </summary>
        Protected Overrides ReadOnly Property ViewName() As String
            Get
                Return "afBandedGridView"
            End Get
        End Property
#End Region

#Region "Shared Methods"
#End Region

#Region "Properties"
#End Region

#Region "Methods"
        ''' <summary>
        ''' Chains to the owner constructor with no grid; the view is attached to a GridControl
        ''' later.
        ''' </summary>
        Public Sub New()
            Me.New(Nothing)
        End Sub

        ''' <summary>
        ''' Passes the owning grid to the base banded view; any further setup happens in OnLoaded
        ''' and LoadLayout.
        ''' </summary>
        Sub New(ByVal ownerGrid As DevExpress.XtraGrid.GridControl)
            MyBase.New(ownerGrid)

        End Sub

        ''' <summary>
        ''' Opens the in-place editor for the focused cell and drops down its popup. This needs the
        ''' focused column to use a PopupBaseEdit: the DirectCast fails for any other editor, and a
        ''' null ActiveEditor (editor not shown) also fails.
        ''' </summary>
        Private Sub ShowPopup()
            Me.ShowEditor()
            DirectCast(Me.ActiveEditor, DevExpress.XtraEditors.PopupBaseEdit).ShowPopup()
        End Sub

        ''' <summary>
        ''' Before the base load runs, copies the grid-level ImmediateUpdateAutoFilter setting onto
        ''' every column, so all auto-filter cells behave as the grid is configured. Views hosted in
        ''' other GridControl types keep their per-column settings.
        ''' </summary>
        Protected Overloads Overrides Sub OnLoaded()
            If TypeOf Me.GridControl Is Controls.afGrid Then
                For Each lvColumn As GridColumn In Me.Columns
                    lvColumn.OptionsFilter.ImmediateUpdateAutoFilter = CType(Me.GridControl, Controls.afGrid).ImmediateUpdateAutoFilter
                Next
            End If
            MyBase.OnLoaded()
        End Sub

        ''' <summary>
        ''' Flags that a sort is in progress so other code can test gAfIsSorting.
        ''' </summary>
        Private Sub afGridView_StartSorting() Handles MyBase.StartSorting
            gAfIsSorting = True
        End Sub

        Private Sub afGridView_EndSorting() Handles MyBase.EndSorting

        End Sub

        ''' <summary>
        ''' Marks that a grouping operation is under way; EndGrouping resets it.
        ''' </summary>
        Private Sub afGridView_StartGrouping() Handles MyBase.StartGrouping
            gAfIsGrouping = True
        End Sub

        Private Sub afGridView_EndGrouping() Handles MyBase.EndGrouping
            gAfIsGrouping = False
        End Sub

        ''' <summary>
        ''' ControllerRow is the data-controller row the selection change refers to, and it can be
        ''' negative for special rows.
        ''' </summary>
        Private Sub afGridView_SelectionChanged(ByVal sender As Object, ByVal e As DevExpress.Data.SelectionChangedEventArgs) Handles MyBase.SelectionChanged
            SelectedRow = e.ControllerRow
        End Sub

        ''' <summary>
        ''' Each time an in-place editor opens, its mouse events are routed to the same handlers as
        ''' the view's, so a right-click inside an editor still reaches the popup-menu logic in
        ''' MyBase_MouseUp. An empty ContextMenu replaces the editor's own context menu, so only the
        ''' grid's popup menu appears.
        ''' </summary>
        Private Sub ActiveEditorShown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.ShownEditor
            AddHandler ActiveEditor.MouseUp, AddressOf MyBase_MouseUp
            AddHandler ActiveEditor.MouseDown, AddressOf MyBase_MouseDown
            ActiveEditor.ContextMenu = New ContextMenu
        End Sub


        ''' <summary>
        ''' Runs when a row fails validation. The localized prompt is formatted with the validation
        ''' error text. Answering Yes sets ExceptionMode.Ignore, which lets the view continue as if
        ''' the row were valid.
        ''' </summary>
        Private Sub afGridView_InvalidRowException(ByVal sender As Object, ByVal e As InvalidRowExceptionEventArgs) Handles MyBase.InvalidRowException
            If XtraMessageBox.Show(String.Format(Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afForm_SaveCurrentRecord), e.ErrorText), Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afForm_SaveCurrentRecordTitle), MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                e.ExceptionMode = DevExpress.XtraEditors.Controls.ExceptionMode.Ignore
                Return

            End If
            ' On No, the view takes no further action and the row stays invalid. For a real data
            ' row (handle 0 or more, so not the new-item or group rows), the values kept in
            ' BeforeSaveRowValues are copied back into the underlying DataTable row.
            e.ExceptionMode = DevExpress.XtraEditors.Controls.ExceptionMode.NoAction
            If e.RowHandle >= 0 Then

                ' Puts the current row into edit mode before its columns are overwritten one by
                ' one.
                CType(Me.DataSource, afDataObject).CurrentRow.BeginEdit()

                If CType(Me.DataSource, afDataObject).BeforeSaveRowValues IsNot Nothing Then
                    ' Updates are turned off while each column is written back, and turned on
                    ' again afterwards. Values are copied by position, so BeforeSaveRowValues(i)
                    ' must line up with the DataTable's column i.
                    CType(Me.DataSource, afDataObject).AllowUpdate = False
                    For i As Integer = 0 To CType(Me.DataSource, afDataObject).BeforeSaveRowValues.Length - 1
                        ' A BeforeSaveRowIndex of -1 means no saved row, so nothing is written;
                        ' the index is checked inside the loop, once for each value.
                        If CType(Me.DataSource, afDataObject).BeforeSaveRowIndex > -1 Then
                            CType(CType(Me.DataSource, afDataObject).DataSource, DataTable).Rows(CType(Me.DataSource, afDataObject).BeforeSaveRowIndex).Item(i) = CType(Me.DataSource, afDataObject).BeforeSaveRowValues(i)
                        End If
                    Next
                    CType(Me.DataSource, afDataObject).AllowUpdate = True
                End If
            End If
        End Sub

        ''' <summary>
        ''' Opens the editor as soon as focus moves to an editable column on a data row (handle
        ''' above -1), so typing starts at once. Check-box columns are left closed because they
        ''' toggle on click, and nothing happens if an editor is already active.
        ''' </summary>
        Private Sub afGridView_FocusedColumnChanged(ByVal sender As Object, ByVal e As FocusedColumnChangedEventArgs) Handles MyBase.FocusedColumnChanged
            If sender.FocusedRowHandle > -1 Then
                If Not e.FocusedColumn Is Nothing AndAlso e.FocusedColumn.OptionsColumn.AllowEdit AndAlso Me.ActiveEditor Is Nothing Then
                    If e.FocusedColumn.RealColumnEdit Is Nothing OrElse Not TypeOf e.FocusedColumn.RealColumnEdit Is RepositoryItemCheckEdit Then
                        ShowEditor()
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Supplies the custom data controller, which the base view uses for all row access,
        ''' sorting and filtering through this view.
        ''' </summary>
        Protected Overrides Function CreateDataController() As DevExpress.Data.BaseGridController
            Return New Controls.Utils.afGrid.afGridViewDataController
        End Function


        ''' <summary>
        ''' Uses the banded column collection bound to this view, so columns created for it are of
        ''' that collection's type.
        ''' </summary>
        Protected Overrides Function CreateColumnCollection() As GridColumnCollection
            Return New afBandedGridColumnCollection(Me)
        End Function

        ''' <summary>
        ''' On a right-click, the grid first takes focus. lvFocusedControl records whether that
        ''' focus change left an editor active, which forces the popup even over header areas. The
        ''' event is always re-raised afterwards, whatever button was pressed.
        ''' </summary>
        Private Sub MyBase_MouseUp(ByVal Sender As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseUp
            If e.Button = Windows.Forms.MouseButtons.Right Then

                Dim lvFocusedControl As Boolean = False

                If Not Me.GridControl.Focused Then
                    Me.GridControl.Focus()
                    If Not Me.ActiveEditor Is Nothing Then
                        lvFocusedControl = True
                    End If

                End If
                Dim lvGridHitInfo As BandedGridHitInfo
                lvGridHitInfo = CalcHitInfo(e.X, e.Y)

                ' Clicks whose hit test equals this enumeration value are excluded from both the
                ' column focus and the popup menu.
                If lvGridHitInfo.HitTest <> CType(18, BandedGridHitTest) Then
                    If lvGridHitInfo.InColumnPanel Then
                        ' A right-click on a column header focuses that column, so the header menu
                        ' acts on the column the user clicked.
                        Me.FocusedColumn = lvGridHitInfo.Column
                    End If
                    ' Header, group and band panels are left to the view's own ShowGridMenu menu.
                    ' Any other area, or any click that just activated an editor, gets the grid's
                    ' popup menu.
                    If lvFocusedControl Or Not (lvGridHitInfo.InColumnPanel OrElse lvGridHitInfo.InGroupPanel OrElse lvGridHitInfo.InBandPanel) Then
                        ' Hit info is recomputed from the current cursor position rather than the
                        ' event coordinates, and its HitPoint sets where the popup menu appears.
                        lvGridHitInfo = CalcHitInfo(Cursor.Position)
                        ' The view must belong to an afGrid here because of the cast. Setting
                        ' DisablePopupMenu on the grid turns off the menu without affecting the
                        ' re-raised event.
                        If Not CType(Me.GridControl, Controls.afGrid).DisablePopupMenu Then
                            Dim lvGrid As Controls.afGrid = CType(Me.GridControl, Controls.afGrid)
                            lvGrid.afGridPopupMenu.ShowPopup(lvGridHitInfo.HitPoint)
                        End If
                    End If
                End If
            End If
            RaiseEvent MouseUp(Me, e)
        End Sub

        ''' <summary>
        ''' Forwards mouse-downs, from the view or a hooked editor, to subscribers of this class's
        ''' MouseDown event.
        ''' </summary>
        Private Sub MyBase_MouseDown(ByVal Sender As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseDown
            RaiseEvent MouseDown(Me, e)
        End Sub

        ''' <summary>
        ''' Tells an afDataObject when focus enters the new-item row (True) and when it leaves that
        ''' row (False). Moves between ordinary rows send nothing, and data sources of other types
        ''' are never notified.
        ''' </summary>
        Private Sub NewRowEntered(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles MyBase.FocusedRowChanged
            If TypeOf Me.DataSource Is afDataObject Then
                If e.FocusedRowHandle = DevExpress.XtraGrid.GridControl.NewItemRowHandle Then
                    Me.DataSource.NewRowFocusChanged(True)
                ElseIf e.PrevFocusedRowHandle = DevExpress.XtraGrid.GridControl.NewItemRowHandle Then
                    Me.DataSource.NewRowFocusChanged(False)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Builds an auto-filter criterion. Equals compares the typed value exactly. Any other
        ''' condition becomes a contains-match on the text form, so typing abc yields Like '%abc%'.
        ''' </summary>
        Protected Function CreateAutoFilterCriterion(ByVal fieldName As String, ByVal condition As AutoFilterCondition,
            ByVal _value As Object, ByVal strVal As String) As DevExpress.Data.Filtering.CriteriaOperator
            If condition = AutoFilterCondition.Equals Then
                Return New DevExpress.Data.Filtering.BinaryOperator( _
                    fieldName, _value, DevExpress.Data.Filtering.BinaryOperatorType.Equal)
            Else
                Return New DevExpress.Data.Filtering.BinaryOperator( _
                    fieldName, "%" + strVal + "%", DevExpress.Data.Filtering.BinaryOperatorType.Like)
            End If
        End Function

        ''' <summary>
        ''' Returns the base popup unchanged; filter values are customized in GetFilterPopupValues
        ''' instead.
        ''' </summary>
        Protected Overrides Function CreateFilterPopup(ByVal column As GridColumn, ByVal ownerControl As Control, ByVal creator As Object) As ColumnFilterPopup
            Return MyBase.CreateFilterPopup(column, ownerControl, creator)
        End Function

        ''' <summary>
        ''' For an afDataObject source, the filter drop-down lists the distinct values that the
        ''' database holds for the column, not only those among the loaded rows. Any failure,
        ''' including an unknown field, falls back to the base values taken from the loaded data.
        ''' </summary>
        Protected Overrides Function GetFilterPopupValues(ByVal column As GridColumn, ByVal showAll As Boolean) As Object()
            If TypeOf CType(column.View, GridView).DataSource Is afDataObject Then

                Dim lvRS As Global.Braletix.Common.Data.afRecordSource = CType(CType(column.View, GridView).DataSource, afDataObject).RecordSource

                Try
                    Dim lvFieldName As String = String.Empty
                    ' Columns bound directly to a selected field query that field. A column bound
                    ' to an alias is matched case-insensitively against FieldAlias, and the
                    ' column's Name is then used as the query field.
                    If lvRS.SelectColumns.Contains(column.FieldName) Then
                        lvFieldName = column.FieldName
                    Else
                        For Each lvSC As Global.Braletix.Common.Data.Columns.afSelectColumn In lvRS.SelectColumns
                            If column.FieldName.Equals(lvSC.FieldAlias, StringComparison.InvariantCultureIgnoreCase) Then
                                lvFieldName = column.Name
                                Exit For
                            End If
                        Next

                        If String.IsNullOrEmpty(lvFieldName) Then
                            ' Thrown only to reach the Catch below, which falls back to the base
                            ' popup values.
                            Throw New ArgumentOutOfRangeException("Field name does not exist")
                        End If
                    End If


                    ' A separate record source over the same view, holding just the one field and
                    ' flagged DistinctRows, so each value comes back once.
                    Dim lvRSQuery As New Global.Braletix.Common.Data.afRecordSource(lvRS.ViewName)

                    lvRSQuery.SelectColumns.Add(lvFieldName)
                    lvRSQuery.DistinctRows = True

                    Dim lvDistinctValues As New List(Of Object)
                    For Each row As System.Data.DataRow In Global.Braletix.Common.Data.afAccessLayer.GetData(lvRSQuery).Rows
                        ' Each result row is read by the grid column's FieldName, so the query
                        ' result must expose that name even when the query selected the aliased
                        ' field.
                        lvDistinctValues.Add(row(column.FieldName))
                    Next

                    Return lvDistinctValues.ToArray()

                Catch ex As Exception
                    Return MyBase.GetFilterPopupValues(column, showAll)
                End Try

            Else
                Return MyBase.GetFilterPopupValues(column, showAll)
            End If

        End Function

        ''' <summary>
        ''' Adds two extra entries to the date-column filter popup, one matching rows where the
        ''' field is null and one matching rows where it is not null.
        ''' </summary>
        Protected Sub GridView_ShowFilterPopupDate(ByVal sender As Object, ByVal e As FilterPopupDateEventArgs) Handles MyBase.ShowFilterPopupDate
            Dim crit0 As DevExpress.Data.Filtering.CriteriaOperator = _
           DevExpress.Data.Filtering.CriteriaOperator.Parse( _
           String.Format("({0} is null)", e.Column.FieldName))
            e.List.Add(New FilterDateElement("(Blanks)", "", crit0))

            Dim crit1 As DevExpress.Data.Filtering.CriteriaOperator = _
               DevExpress.Data.Filtering.CriteriaOperator.Parse( _
               String.Format("({0} is not null)", e.Column.FieldName))
            e.List.Add(New FilterDateElement("(Non blanks)", "", crit1))
        End Sub

        ''' <summary>
        ''' IsApplyingGridFilter is True only while the base view applies the new filter. This lets
        ''' the data object tell grid-driven filtering apart from other changes.
        ''' </summary>
        Protected Overrides Sub OnActiveFilterChanged(ByVal sender As Object, ByVal e As EventArgs)
            If TypeOf Me.DataSource Is afDataObject Then
                CType(Me.DataSource, afDataObject).IsApplyingGridFilter = True
            End If

            MyBase.OnActiveFilterChanged(sender, e)
            If TypeOf Me.DataSource Is afDataObject Then
                CType(Me.DataSource, afDataObject).IsApplyingGridFilter = False
            End If
            ' Any other source is filtered by the view itself; the translation below reads the
            ' afDataObject's columns.
            If TypeOf Me.DataSource Is afDataObject = False Then
                Exit Sub
            End If

            ' The rest of this method rewrites the view's filter criteria as a filter string for
            ' RecordSource. It handles a group of operands joined by And/Or, a single binary
            ' comparison, a single date function, or, for anything else, the view's
            ' ActiveFilterString as it stands.
            Dim lvFilterstring As String = ""
            ' sender is late-bound, so Criteria and Operands are resolved at run time. A null
            ' Criteria matches none of the TypeOf tests and reaches the final Else branch.
            If TypeOf sender.Criteria Is DevExpress.Data.Filtering.GroupOperator Then

                Dim lvCount As Integer = sender.Criteria.Operands.Count

                ' lvOpKeep counts operands already written, so the group's operator (its
                ' OperatorType name, e.g. And) is placed between operands and never before the
                ' first.
                Dim lvOpKeep As Integer = 0
                For i As Integer = 0 To lvCount - 1
                    If TypeOf sender.Criteria.Operands(i) Is DevExpress.Data.Filtering.BinaryOperator Then
                        ' A comparison against a date function, such as equal to today, becomes a
                        ' literal yyyyMMdd date through GetBinaryFunctionFilter, and only when the
                        ' column is DateTime.
                        If TypeOf sender.Criteria.Operands(i).RightOperand Is DevExpress.Data.Filtering.FunctionOperator Then
                            Dim lvBinary As DevExpress.Data.Filtering.BinaryOperator = _
                            CType(sender.Criteria.Operands(i), DevExpress.Data.Filtering.BinaryOperator)
                            Dim lvfieldOperand As DevExpress.Data.Filtering.OperandProperty = lvBinary.LeftOperand
                            Dim lvFunctionOperand As DevExpress.Data.Filtering.FunctionOperator = lvBinary.RightOperand
                            Dim lvOperatorType As DevExpress.Data.Filtering.BinaryOperatorType = lvBinary.OperatorType

                            If lvOpKeep > 0 Then
                                lvFilterstring += " " + sender.Criteria.OperatorType.ToString() + " "
                            End If
                            ' The DataColumnCollection indexer returns Nothing for a name the
                            ' table lacks, so unknown fields skip every typed branch below.
                            Dim lvColumn As DataColumn = CType(Me.DataSource, afDataObject).DataSource.Columns(lvfieldOperand.PropertyName)
                            If lvColumn IsNot Nothing AndAlso lvColumn.DataType.ToString() = "System.DateTime" Then
                                lvFilterstring += GetBinaryFunctionFilter(lvfieldOperand.PropertyName, lvFunctionOperand.OperatorType, lvOperatorType)
                            End If
                            lvOpKeep += 1
                        Else
                            Dim lvBinary As DevExpress.Data.Filtering.BinaryOperator = _
                            CType(sender.Criteria.Operands(i), DevExpress.Data.Filtering.BinaryOperator)
                            Dim lvfieldOperand As DevExpress.Data.Filtering.OperandProperty = lvBinary.LeftOperand
                            Dim lvValueOperand As DevExpress.Data.Filtering.OperandValue = lvBinary.RightOperand
                            Dim lvOperatorType As DevExpress.Data.Filtering.BinaryOperatorType = lvBinary.OperatorType

                            If lvOpKeep > 0 Then
                                lvFilterstring += " " + sender.Criteria.OperatorType.ToString() + " "
                            End If
                            Dim lvColumn As DataColumn = CType(Me.DataSource, afDataObject).DataSource.Columns(lvfieldOperand.PropertyName)
                            If lvColumn IsNot Nothing AndAlso lvColumn.DataType.ToString() = "System.DateTime" Then
                                ' A date Like from the auto-filter becomes a one-day half-open
                                ' range: field >= that day and field < the next day, both written
                                ' as quoted yyyyMMdd strings, so any time within the day matches.
                                If lvOperatorType = DevExpress.Data.Filtering.BinaryOperatorType.Like Then
                                    lvFilterstring += "(" + lvfieldOperand.PropertyName + " >= '" + (Date.Parse(lvValueOperand.Value.ToString().Replace("%", ""))).ToString("yyyyMMdd") + "' AND " + lvfieldOperand.PropertyName + " < '" + (Date.Parse(lvValueOperand.Value.ToString().Replace("%", ""))).AddDays(1).ToString("yyyyMMdd") + "')"
                                Else
                                    ' Other date comparisons keep their operator from GetOperator
                                    ' and compare against the quoted yyyyMMdd text of the typed
                                    ' date; percent signs are removed before parsing.
                                    lvFilterstring += lvfieldOperand.PropertyName + GetOperator(lvOperatorType) & "'" + (Date.Parse(lvValueOperand.Value.ToString().Replace("%", ""))).ToString("yyyyMMdd") + "'"
                                End If
                            ElseIf lvColumn IsNot Nothing AndAlso lvColumn.DataType.ToString() = "System.Boolean" Then
                                ' Booleans are written as quoted text with single quotes doubled,
                                ' so a True value gives Field='True'.
                                lvFilterstring &= lvfieldOperand.PropertyName + GetOperator(lvOperatorType) & "'" & Convert.ToString(lvValueOperand.Value).Replace("'", "''") & "'"
                            ElseIf lvColumn IsNot Nothing AndAlso lvColumn.DataType.ToString() = "System.Double" Then
                                If lvOperatorType = DevExpress.Data.Filtering.BinaryOperatorType.Like Then
                                    ' For numeric columns, Like is treated as Equal. The whole
                                    ' fragment then has commas replaced by dots, so a
                                    ' culture-formatted 12,5 on field Price becomes Price=12.5.
                                    lvFilterstring += (lvfieldOperand.PropertyName + GetOperator(DevExpress.Data.Filtering.BinaryOperatorType.Equal) & Double.Parse(lvValueOperand.Value.ToString().Replace("%", ""))).Replace(",", ".")

                                Else
                                    lvFilterstring += (lvfieldOperand.PropertyName + GetOperator(lvOperatorType) & Double.Parse(lvValueOperand.Value.ToString().Replace("%", ""))).Replace(",", ".")

                                End If

                            ElseIf lvColumn IsNot Nothing AndAlso lvColumn.DataType.ToString() = "System.Decimal" Then
                                If lvOperatorType = DevExpress.Data.Filtering.BinaryOperatorType.Like Then
                                    lvFilterstring += (lvfieldOperand.PropertyName + GetOperator(DevExpress.Data.Filtering.BinaryOperatorType.Equal) & Decimal.Parse(lvValueOperand.Value.ToString().Replace("%", ""))).Replace(",", ".")

                                Else
                                    lvFilterstring += (lvfieldOperand.PropertyName + GetOperator(lvOperatorType) & Decimal.Parse(lvValueOperand.Value.ToString().Replace("%", ""))).Replace(",", ".")

                                End If
                            ElseIf lvColumn IsNot Nothing AndAlso lvColumn.DataType.ToString() = "System.Int32" Then
                                If lvOperatorType = DevExpress.Data.Filtering.BinaryOperatorType.Like Then
                                    ' Integers are parsed after removing percent signs, so an
                                    ' auto-filter value of %42% becomes Field=42; a non-numeric
                                    ' value makes Integer.Parse throw.
                                    lvFilterstring &= lvfieldOperand.PropertyName + GetOperator(DevExpress.Data.Filtering.BinaryOperatorType.Equal) & Integer.Parse(lvValueOperand.Value.ToString().Replace("%", ""))

                                Else
                                    lvFilterstring &= lvfieldOperand.PropertyName + GetOperator(lvOperatorType) & Integer.Parse(lvValueOperand.Value.ToString().Replace("%", ""))

                                End If

                            ElseIf lvColumn IsNot Nothing AndAlso lvColumn.DataType.ToString() = "System.String" Then
                                If lvOperatorType = DevExpress.Data.Filtering.BinaryOperatorType.Like Or lvOperatorType = DevExpress.Data.Filtering.BinaryOperatorType.Like Then
                                    lvFilterstring &= New DevExpress.Data.Filtering.BinaryOperator(lvfieldOperand.PropertyName, "%" + lvValueOperand.Value.ToString().Replace(" %", "%").Replace("[%]", "%").Trim(), DevExpress.Data.Filtering.BinaryOperatorType.Like).ToString()
                                Else
                                    ' A non-Like string comparison trims the value and doubles
                                    ' single quotes, so it's becomes 'it''s'. " %" and "[%]" are
                                    ' first collapsed to a plain percent sign.
                                    lvFilterstring += lvfieldOperand.PropertyName + GetOperator(lvOperatorType) & "'" + lvValueOperand.Value.ToString().Replace(" %", "%").Replace("[%]", "%").Trim().Replace("'", "''") & "'"
                                End If
                            Else
                                ' Columns of any other type, or names not found in the table,
                                ' become a contains-match with all percent signs stripped from the
                                ' value and then added back around it.
                                lvFilterstring += New DevExpress.Data.Filtering.BinaryOperator(lvfieldOperand.PropertyName, "%" + lvValueOperand.Value.ToString().Replace("%", "").Trim() + "%", DevExpress.Data.Filtering.BinaryOperatorType.Like).ToString()
                            End If

                            lvOpKeep += 1
                        End If
                    ElseIf TypeOf sender.Criteria.Operands(i) Is DevExpress.Data.Filtering.FunctionOperator Then

                        ' A bare function operand, such as an interval test on a date, is turned
                        ' into an explicit date range by GetDateFilter. The field name is taken
                        ' from the first argument with its brackets removed.
                        Dim lvFunction As DevExpress.Data.Filtering.FunctionOperator = sender.Criteria.Operands(i)
                        If lvOpKeep > 0 Then
                            lvFilterstring += " " + sender.Criteria.OperatorType.ToString() + " "
                        End If
                        Dim lvColumnFilter As DataColumn = CType(Me.DataSource, afDataObject).DataSource.Columns(lvFunction.Operands(0).ToString.Replace("[", "").Replace("]", ""))
                        If lvColumnFilter IsNot Nothing AndAlso lvColumnFilter.DataType.ToString() = "System.DateTime" Then
                            ' GetDateFilter throws NotSupportedException for intervals it does not
                            ' list, and nothing here catches that exception.
                            lvFilterstring += "(" + GetDateFilter(lvFunction.OperatorType, lvFunction.Operands(0).ToString()) + ")"
                        End If
                        lvOpKeep += 1
                    Else
                        If lvOpKeep > 0 Then
                            lvFilterstring += " " + sender.Criteria.OperatorType.ToString() + " "
                        End If
                        ' A nested group is translated with the same rules into its own
                        ' parenthesized fragment, joined by the nested group's operator. Deeper
                        ' nesting falls back to the operand's own ToString text.
                        If TypeOf sender.Criteria.Operands(i) Is DevExpress.Data.Filtering.GroupOperator Then
                            Dim lvGroupDate As Integer = 0
                            Dim lvGroupCount As Integer = sender.Criteria.Operands(i).Operands.Count
                            Dim lvDateFilter As String = ""
                            For b As Integer = 0 To lvGroupCount - 1
                                If TypeOf sender.Criteria.Operands(i).Operands(b) Is DevExpress.Data.Filtering.BinaryOperator Then
                                    If TypeOf sender.Criteria.Operands(i).Operands(b).RightOperand Is DevExpress.Data.Filtering.FunctionOperator Then
                                        Dim lvBinary As DevExpress.Data.Filtering.BinaryOperator = _
                                               CType(sender.Criteria.Operands(i).Operands(b), DevExpress.Data.Filtering.BinaryOperator)
                                        Dim lvfieldOperand As DevExpress.Data.Filtering.OperandProperty = lvBinary.LeftOperand
                                        Dim lvFunctionOperand As DevExpress.Data.Filtering.FunctionOperator = lvBinary.RightOperand
                                        Dim lvOperatorType As DevExpress.Data.Filtering.BinaryOperatorType = lvBinary.OperatorType

                                        ' lvGroupDate works like lvOpKeep, but for the nested
                                        ' group's operands.
                                        If lvGroupDate > 0 Then
                                            lvDateFilter += " " + sender.Criteria.Operands(i).OperatorType.ToString() + " "
                                        End If

                                        Dim lvColumn As DataColumn = CType(Me.DataSource, afDataObject).DataSource.Columns(lvfieldOperand.PropertyName)
                                        If lvColumn IsNot Nothing AndAlso lvColumn.DataType.ToString() = "System.DateTime" Then
                                            lvDateFilter += GetBinaryFunctionFilter(lvfieldOperand.PropertyName, lvFunctionOperand.OperatorType, lvOperatorType)
                                        End If
                                        lvGroupDate = lvGroupDate + 1
                                    Else
                                        Dim lvBinary As DevExpress.Data.Filtering.BinaryOperator = _
                                            CType(sender.Criteria.Operands(i).Operands(b), DevExpress.Data.Filtering.BinaryOperator)
                                        Dim lvfieldOperand As DevExpress.Data.Filtering.OperandProperty = lvBinary.LeftOperand
                                        Dim lvValueOperand As DevExpress.Data.Filtering.OperandValue = lvBinary.RightOperand
                                        Dim lvOperatorType As DevExpress.Data.Filtering.BinaryOperatorType = lvBinary.OperatorType
                                        If lvGroupDate > 0 Then
                                            lvDateFilter += " " + sender.Criteria.Operands(i).OperatorType.ToString() + " "
                                        End If

                                        Dim lvColumn As DataColumn = CType(Me.DataSource, afDataObject).DataSource.Columns(lvfieldOperand.PropertyName)
                                        If lvColumn IsNot Nothing AndAlso lvColumn.DataType.ToString() = "System.DateTime" Then
                                            If lvOperatorType = DevExpress.Data.Filtering.BinaryOperatorType.Like Then
                                                lvDateFilter += "(" + lvfieldOperand.PropertyName + " >= '" + (Date.Parse(lvValueOperand.Value.ToString().Replace("%", ""))).ToString("yyyyMMdd") + "' AND " + lvfieldOperand.PropertyName + " < '" + (Date.Parse(lvValueOperand.Value.ToString().Replace("%", ""))).AddDays(1).ToString("yyyyMMdd") + "')"
                                            Else
                                                lvDateFilter += lvfieldOperand.PropertyName + GetOperator(lvOperatorType) & "'" + (Date.Parse(lvValueOperand.Value.ToString().Replace("%", ""))).ToString("yyyyMMdd") + "'"
                                            End If

                                        ElseIf lvColumn IsNot Nothing AndAlso lvOperatorType <> DevExpress.Data.Filtering.BinaryOperatorType.Like AndAlso New String() {"System.Double", "System.Decimal", "System.Int32"}.Contains(lvColumn.DataType.ToString()) Then
                                            lvDateFilter += (lvfieldOperand.PropertyName + GetOperator(lvOperatorType) & lvValueOperand.Value.ToString()).Replace(",", ".")
                                        Else
                                            lvDateFilter += New DevExpress.Data.Filtering.BinaryOperator(lvfieldOperand.PropertyName, "%" + lvValueOperand.Value.ToString().Replace("%", "").Trim() + "%", DevExpress.Data.Filtering.BinaryOperatorType.Like).ToString()
                                        End If


                                        lvGroupDate = lvGroupDate + 1
                                    End If
                                ElseIf TypeOf sender.Criteria.Operands(i).Operands(b) Is DevExpress.Data.Filtering.FunctionOperator Then

                                    Dim lvFunctionDatefilter As DevExpress.Data.Filtering.FunctionOperator = sender.Criteria.Operands(i).Operands(b)
                                    If lvGroupDate > 0 Then
                                        lvDateFilter += " " + sender.Criteria.Operands(i).OperatorType.ToString() + " "
                                    End If

                                    Dim lvColumnFilter As DataColumn = CType(Me.DataSource, afDataObject).DataSource.Columns(lvFunctionDatefilter.Operands(0).ToString.Replace("[", "").Replace("]", ""))
                                    If lvColumnFilter IsNot Nothing AndAlso lvColumnFilter.DataType.ToString() = "System.DateTime" Then
                                        lvDateFilter += "(" + GetDateFilter(lvFunctionDatefilter.OperatorType, lvFunctionDatefilter.Operands(0).ToString()) + ")"
                                    End If
                                    lvGroupDate = lvGroupDate + 1
                                Else
                                    ' Operand kinds not handled above, for example a nested group
                                    ' or a null test, are written as their own criteria text.
                                    lvDateFilter += sender.Criteria.Operands(i).Operands(b).ToString()
                                    lvGroupDate = lvGroupDate + 1
                                End If
                            Next
                            lvFilterstring += "(" + lvDateFilter + ")"
                        Else
                            ' A top-level operand that is neither binary, function nor group is
                            ' appended as its own criteria text.
                            lvFilterstring += sender.Criteria.Operands(i).ToString()
                        End If

                        lvOpKeep += 1
                    End If
                Next
            ElseIf TypeOf sender.Criteria Is DevExpress.Data.Filtering.BinaryOperator Then

                ' A single top-level comparison assigns the result outright rather than appending.
                ' The typed branches apply the same rules as for operands inside a group.
                If TypeOf sender.Criteria.RightOperand Is DevExpress.Data.Filtering.FunctionOperator Then
                    Dim lvBinary As DevExpress.Data.Filtering.BinaryOperator = sender.Criteria
                    Dim lvfieldOperand As DevExpress.Data.Filtering.OperandProperty = lvBinary.LeftOperand
                    Dim lvFunctionOperand As DevExpress.Data.Filtering.FunctionOperator = lvBinary.RightOperand
                    Dim lvOperatorType As DevExpress.Data.Filtering.BinaryOperatorType = lvBinary.OperatorType

                    Dim lvColumn As DataColumn = CType(Me.DataSource, afDataObject).DataSource.Columns(lvfieldOperand.PropertyName)
                    If lvColumn IsNot Nothing AndAlso lvColumn.DataType.ToString() = "System.DateTime" Then
                        lvFilterstring = GetBinaryFunctionFilter(lvfieldOperand.PropertyName, lvFunctionOperand.OperatorType, lvOperatorType)
                    End If
                Else
                    Dim lvBinary As DevExpress.Data.Filtering.BinaryOperator = sender.Criteria
                    Dim lvfieldOperand As DevExpress.Data.Filtering.OperandProperty = lvBinary.LeftOperand
                    Dim lvValueOperand As DevExpress.Data.Filtering.OperandValue = lvBinary.RightOperand
                    Dim lvOperatorType As DevExpress.Data.Filtering.BinaryOperatorType = lvBinary.OperatorType

                    Dim lvColumn As DataColumn = CType(Me.DataSource, afDataObject).DataSource.Columns(lvfieldOperand.PropertyName)
                    If lvColumn IsNot Nothing AndAlso lvColumn.DataType.ToString() = "System.DateTime" Then
                        If lvOperatorType = DevExpress.Data.Filtering.BinaryOperatorType.Like Then
                            lvFilterstring = "(" + lvfieldOperand.PropertyName + " >= '" + (Date.Parse(lvValueOperand.Value.ToString().Replace("%", ""))).ToString("yyyyMMdd") + "' AND " + lvfieldOperand.PropertyName + " < '" + (Date.Parse(lvValueOperand.Value.ToString().Replace("%", ""))).AddDays(1).ToString("yyyyMMdd") + "')"
                        Else
                            lvFilterstring = lvfieldOperand.PropertyName + GetOperator(lvOperatorType) & "'" + (Date.Parse(lvValueOperand.Value.ToString().Replace("%", ""))).ToString("yyyyMMdd") + "'"
                        End If
                    ElseIf lvColumn IsNot Nothing AndAlso lvColumn.DataType.ToString() = "System.Boolean" Then
                        lvFilterstring &= lvfieldOperand.PropertyName + GetOperator(lvOperatorType) & "'" & Convert.ToString(lvValueOperand.Value).Replace("'", "''") & "'"
                    ElseIf lvColumn IsNot Nothing AndAlso lvColumn.DataType.ToString() = "System.Decimal" Then
                        If lvOperatorType = DevExpress.Data.Filtering.BinaryOperatorType.Like Then
                            ' Only this single-comparison Decimal path parses with
                            ' NumberStyles.Any, which also accepts thousands separators and
                            ' currency symbols.
                            lvFilterstring += (lvfieldOperand.PropertyName + GetOperator(DevExpress.Data.Filtering.BinaryOperatorType.Equal) & Decimal.Parse(lvValueOperand.Value.ToString().Replace("%", ""), Globalization.NumberStyles.Any)).Replace(",", ".")

                        Else
                            lvFilterstring += (lvfieldOperand.PropertyName + GetOperator(lvOperatorType) & Decimal.Parse(lvValueOperand.Value.ToString().Replace("%", ""), Globalization.NumberStyles.Any)).Replace(",", ".")

                        End If
                    ElseIf lvColumn IsNot Nothing AndAlso lvColumn.DataType.ToString() = "System.Double" Then
                        If lvOperatorType = DevExpress.Data.Filtering.BinaryOperatorType.Like Then
                            lvFilterstring += (lvfieldOperand.PropertyName + GetOperator(DevExpress.Data.Filtering.BinaryOperatorType.Equal) & Double.Parse(lvValueOperand.Value.ToString().Replace("%", ""))).Replace(",", ".")

                        Else
                            lvFilterstring += (lvfieldOperand.PropertyName + GetOperator(lvOperatorType) & Double.Parse(lvValueOperand.Value.ToString().Replace("%", ""))).Replace(",", ".")

                        End If
                    ElseIf lvColumn IsNot Nothing AndAlso lvColumn.DataType.ToString() = "System.Int32" Then
                        If lvOperatorType = DevExpress.Data.Filtering.BinaryOperatorType.Like Then
                            lvFilterstring += lvfieldOperand.PropertyName + GetOperator(DevExpress.Data.Filtering.BinaryOperatorType.Equal) & Integer.Parse(lvValueOperand.Value.ToString().Replace("%", ""))

                        Else
                            lvFilterstring += lvfieldOperand.PropertyName + GetOperator(lvOperatorType) & Integer.Parse(lvValueOperand.Value.ToString().Replace("%", ""))

                        End If

                    ElseIf lvColumn IsNot Nothing AndAlso lvColumn.DataType.ToString() = "System.String" Then
                        If lvOperatorType = DevExpress.Data.Filtering.BinaryOperatorType.Like Or lvOperatorType = DevExpress.Data.Filtering.BinaryOperatorType.Like Then
                            ' A top-level string Like is wrapped in percent signs on both sides,
                            ' so a value of abc becomes Like '%abc%'.
                            lvFilterstring += New DevExpress.Data.Filtering.BinaryOperator(lvfieldOperand.PropertyName, "%" + lvValueOperand.Value.ToString().Replace(" %", "%").Replace("[%]", "%").Trim() + "%", DevExpress.Data.Filtering.BinaryOperatorType.Like).ToString()
                        Else
                            lvFilterstring += lvfieldOperand.PropertyName + GetOperator(lvOperatorType) & "'" + lvValueOperand.Value.ToString().Replace(" %", "%").Replace("[%]", "%").Trim().Replace("'", "''") & "'"
                        End If
                    Else
                        ' Untyped or unknown columns get a contains-match with all percent signs
                        ' stripped and then added back around the value.
                        lvFilterstring = New DevExpress.Data.Filtering.BinaryOperator(lvfieldOperand.PropertyName, "%" + lvValueOperand.Value.ToString().Replace(" %", "%").Replace("%", "").Trim() + "%", DevExpress.Data.Filtering.BinaryOperatorType.Like).ToString()

                    End If
                End If
            ElseIf TypeOf sender.Criteria Is DevExpress.Data.Filtering.FunctionOperator Then
                Dim lvFunction As DevExpress.Data.Filtering.FunctionOperator = sender.Criteria
                Dim lvColumn As DataColumn = CType(Me.DataSource, afDataObject).DataSource.Columns(lvFunction.Operands(0).ToString.Replace("[", "").Replace("]", ""))
                If lvColumn IsNot Nothing AndAlso lvColumn.DataType.ToString() = "System.DateTime" Then
                    lvFilterstring &= "(" + GetDateFilter(lvFunction.OperatorType, lvFunction.Operands(0).ToString()) + ")"
                End If
            Else
                ' Any other criteria shape, and a cleared filter, uses the view's own filter text.
                lvFilterstring = Me.ActiveFilterString
            End If

            ' The source is refreshed only when the translated string differs from the current one
            ' and the record source is not already changing its filter. This avoids a reload when
            ' nothing changed, and avoids refreshing a filter that is already in progress.
            If CType(Me.DataSource, afDataObject).RecordSource.IsFilterChanging = False AndAlso CType(Me.DataSource, afDataObject).RecordSource.FilterString <> lvFilterstring Then
                CType(Me.DataSource, afDataObject).RecordSource.FilterString = lvFilterstring
                CType(Me.DataSource, afDataObject).RefreshDataSource()
            End If

        End Sub

        ''' <summary>
        ''' Turns a comparison against a relative-date function into a comparison with a fixed
        ''' yyyyMMdd string. It returns the criteria text of a BinaryOperator. Function types not
        ''' listed return an empty string, so the caller adds no condition for them.
        ''' </summary>
        Private Shared Function GetBinaryFunctionFilter(ByVal pFieldName As String, ByVal pFunctionalOperator As DevExpress.Data.Filtering.FunctionOperatorType _
            , ByVal pBinaryOperator As DevExpress.Data.Filtering.BinaryOperatorType) As String

            Dim lvDateFilter As String = ""
            Select Case pFunctionalOperator
                Case DevExpress.Data.Filtering.FunctionOperatorType.LocalDateTimeDayAfterTomorrow
                    lvDateFilter = New DevExpress.Data.Filtering.BinaryOperator(pFieldName, Today.AddDays(2).ToString("yyyyMMdd").Replace("%", "").Replace("#", ""), pBinaryOperator).ToString
                Case DevExpress.Data.Filtering.FunctionOperatorType.LocalDateTimeYesterday
                    lvDateFilter = New DevExpress.Data.Filtering.BinaryOperator(pFieldName, Today.AddDays(-1).ToString("yyyyMMdd").Replace("%", "").Replace("#", ""), pBinaryOperator).ToString
                Case DevExpress.Data.Filtering.FunctionOperatorType.LocalDateTimeLastWeek
                    ' Week boundaries step back by the day-of-week number (Sunday = 0). On a
                    ' Wednesday (3), LastWeek uses Today-6-3, the Monday nine days earlier, and
                    ' ThisWeek uses Today+1-3, this week's Monday.
                    lvDateFilter = New DevExpress.Data.Filtering.BinaryOperator(pFieldName, Today.AddDays(-6).AddDays(0 - (Integer.Parse(Today.DayOfWeek))).ToString("yyyyMMdd").Replace("%", "").Replace("#", ""), pBinaryOperator).ToString
                Case DevExpress.Data.Filtering.FunctionOperatorType.LocalDateTimeNextYear
                    ' Year and month starts are built by appending 0101 or 01 to the year or
                    ' year-and-month text, which gives the first day of that period.
                    lvDateFilter = New DevExpress.Data.Filtering.BinaryOperator(pFieldName, Today.AddYears(1).ToString("yyyy").Replace("%", "").Replace("#", "") + "0101", pBinaryOperator).ToString
                Case DevExpress.Data.Filtering.FunctionOperatorType.LocalDateTimeNextMonth
                    lvDateFilter = New DevExpress.Data.Filtering.BinaryOperator(pFieldName, Today.AddMonths(1).ToString("yyyyMM").Replace("%", "").Replace("#", "") + "01", pBinaryOperator).ToString
                Case DevExpress.Data.Filtering.FunctionOperatorType.LocalDateTimeNextWeek
                    ' On a Wednesday (3), NextWeek lands on Today+8-3, next Monday, and
                    ' TwoWeeksAway on Today+15-3, the Monday after that.
                    lvDateFilter = New DevExpress.Data.Filtering.BinaryOperator(pFieldName, Today.AddDays(8).AddDays(0 - (Integer.Parse(Today.DayOfWeek))).ToString("yyyyMMdd").Replace("%", "").Replace("#", ""), pBinaryOperator).ToString
                Case DevExpress.Data.Filtering.FunctionOperatorType.LocalDateTimeThisYear
                    lvDateFilter = New DevExpress.Data.Filtering.BinaryOperator(pFieldName, Today.ToString("yyyy").Replace("%", "").Replace("#", "") + "0101", pBinaryOperator).ToString
                Case DevExpress.Data.Filtering.FunctionOperatorType.LocalDateTimeThisMonth
                    lvDateFilter = New DevExpress.Data.Filtering.BinaryOperator(pFieldName, Today.ToString("yyyyMM").Replace("%", "").Replace("#", "") + "01", pBinaryOperator).ToString
                Case DevExpress.Data.Filtering.FunctionOperatorType.LocalDateTimeThisWeek
                    lvDateFilter = New DevExpress.Data.Filtering.BinaryOperator(pFieldName, Today.AddDays(1).AddDays(0 - (Integer.Parse(Today.DayOfWeek))).ToString("yyyyMMdd").Replace("%", "").Replace("#", ""), pBinaryOperator).ToString
                Case DevExpress.Data.Filtering.FunctionOperatorType.LocalDateTimeToday
                    lvDateFilter = New DevExpress.Data.Filtering.BinaryOperator(pFieldName, Today.ToString("yyyyMMdd").Replace("%", "").Replace("#", ""), pBinaryOperator).ToString
                Case DevExpress.Data.Filtering.FunctionOperatorType.LocalDateTimeTomorrow
                    lvDateFilter = New DevExpress.Data.Filtering.BinaryOperator(pFieldName, Today.AddDays(1).ToString("yyyyMMdd").Replace("%", "").Replace("#", ""), pBinaryOperator).ToString
                Case DevExpress.Data.Filtering.FunctionOperatorType.LocalDateTimeTwoWeeksAway
                    lvDateFilter = New DevExpress.Data.Filtering.BinaryOperator(pFieldName, Today.AddDays(15).AddDays(0 - (Integer.Parse(Today.DayOfWeek))).ToString("yyyyMMdd").Replace("%", "").Replace("#", ""), pBinaryOperator).ToString
                ' Now is reduced to today's date, so the time of day is dropped from the
                ' comparison.
                Case DevExpress.Data.Filtering.FunctionOperatorType.LocalDateTimeNow
                    lvDateFilter = New DevExpress.Data.Filtering.BinaryOperator(pFieldName, Today.ToString("yyyyMMdd").Replace("%", "").Replace("#", ""), pBinaryOperator).ToString

            End Select

            Return lvDateFilter
        End Function

        ''' <summary>
        ''' Converts an interval function into a string range over yyyyMMdd dates, usually a
        ''' half-open one (start inclusive, end exclusive). Unlisted interval types throw
        ''' NotSupportedException.
        ''' </summary>
        Private Shared Function GetDateFilter(ByVal pFunctionType As DevExpress.Data.Filtering.FunctionOperatorType, ByVal pFieldName As String) As String

            Select Case pFunctionType
                Case DevExpress.Data.Filtering.FunctionOperatorType.IsOutlookIntervalLaterThisYear
                    ' LaterThisYear means strictly after today and before the first day of next
                    ' year.
                    Return "(" + pFieldName + ">'" + Today.ToString("yyyyMMdd").Replace("%", "").Replace("#", "") + "' and " + pFieldName + "< '" + Today.AddYears(1).ToString("yyyy") + "0101')"
                Case DevExpress.Data.Filtering.FunctionOperatorType.IsOutlookIntervalEarlierThisYear
                    Return "(" + pFieldName + ">='" + Today.ToString("yyyy").Replace("%", "").Replace("#", "") + "0101' and " + pFieldName + "< '" + Today.ToString("yyyyMMdd").Replace("%", "").Replace("#", "") + "')"
                Case DevExpress.Data.Filtering.FunctionOperatorType.IsOutlookIntervalBeyondThisYear
                    Return pFieldName + ">='" + Today.AddYears(1).ToString("yyyy").Replace("%", "").Replace("#", "") + "0101'"
                Case DevExpress.Data.Filtering.FunctionOperatorType.IsOutlookIntervalEarlierThisMonth
                    Return "(" + pFieldName + ">='" + Today.ToString("yyyyMM").Replace("%", "").Replace("#", "") + "01' and " + pFieldName + "<'" + Today.ToString("yyyyMMdd").Replace("%", "").Replace("#", "") + "')"
                Case DevExpress.Data.Filtering.FunctionOperatorType.IsOutlookIntervalEarlierThisWeek
                    ' EarlierThisWeek runs from this week's Monday (Today+1 minus the day-of-week
                    ' number) up to but not including today.
                    Return "(" + pFieldName + ">='" + Today.AddDays(1).AddDays(0 - (Integer.Parse(Today.DayOfWeek))).ToString("yyyyMMdd").Replace("%", "").Replace("#", "") + "' and " + pFieldName + "<'" + Today.ToString("yyyyMMdd").Replace("%", "").Replace("#", "") + "')"
                Case DevExpress.Data.Filtering.FunctionOperatorType.IsOutlookIntervalYesterday
                    Return "(" + pFieldName + ">='" + Today.AddDays(-1).ToString("yyyyMMdd").Replace("%", "").Replace("#", "") + "' and " + pFieldName + "<'" + Today.ToString("yyyyMMdd").Replace("%", "").Replace("#", "") + "')"
                Case DevExpress.Data.Filtering.FunctionOperatorType.IsOutlookIntervalLastWeek
                    ' LastWeek spans from the Monday of the previous week to this week's Monday;
                    ' on a Wednesday (3), that is Today-9 up to Today-2.
                    Return "(" + pFieldName + ">='" + Today.AddDays(-6).AddDays(0 - (Integer.Parse(Today.DayOfWeek))).ToString("yyyyMMdd").Replace("%", "").Replace("#", "") + "' and " + pFieldName + "<'" + Today.AddDays(1).AddDays(0 - (Integer.Parse(Today.DayOfWeek))).ToString("yyyyMMdd").Replace("%", "").Replace("#", "") + "')"
                Case DevExpress.Data.Filtering.FunctionOperatorType.IsOutlookIntervalLaterThisMonth
                    Return "(" + pFieldName + ">'" + Today.ToString("yyyyMMdd").Replace("%", "").Replace("#", "") + "' and " + pFieldName + "<'" + Today.AddMonths(1).ToString("yyyyMM").Replace("%", "").Replace("#", "") + "01')"
                Case DevExpress.Data.Filtering.FunctionOperatorType.IsOutlookIntervalLaterThisWeek
                    Return "(" + pFieldName + ">'" + Today.ToString("yyyyMMdd").Replace("%", "").Replace("#", "") + "' and " + pFieldName + "<'" + Today.AddDays(8).AddDays(0 - (Integer.Parse(Today.DayOfWeek))).ToString("yyyyMMdd").Replace("%", "").Replace("#", "") + "')"
                Case DevExpress.Data.Filtering.FunctionOperatorType.IsOutlookIntervalNextWeek
                    Return "(" + pFieldName + ">='" + Today.AddDays(8).AddDays(0 - (Integer.Parse(Today.DayOfWeek))).ToString("yyyyMMdd").Replace("%", "").Replace("#", "") + "' and " + pFieldName + "<'" + Today.AddDays(15).AddDays(0 - (Integer.Parse(Today.DayOfWeek))).ToString("yyyyMMdd").Replace("%", "").Replace("#", "") + "')"
                Case DevExpress.Data.Filtering.FunctionOperatorType.IsOutlookIntervalPriorThisYear
                    ' PriorThisYear is everything before the first day of the current year.
                    Return pFieldName + "<'" + Today.ToString("yyyy").Replace("%", "").Replace("#", "") + "0101'"
                Case DevExpress.Data.Filtering.FunctionOperatorType.IsOutlookIntervalToday
                    ' Today is the range from today up to tomorrow, so values with any time on
                    ' today's date fall inside it.
                    Return "(" + pFieldName + ">='" + Today.ToString("yyyyMMdd").Replace("%", "").Replace("#", "") + "' and " + pFieldName + "<'" + Today.AddDays(1).ToString("yyyyMMdd").Replace("%", "").Replace("#", "") + "')"
                Case DevExpress.Data.Filtering.FunctionOperatorType.IsOutlookIntervalTomorrow
                    Return "(" + pFieldName + ">='" + Today.AddDays(1).ToString("yyyyMMdd").Replace("%", "").Replace("#", "") + "' and " + pFieldName + "<'" + Today.AddDays(2).ToString("yyyyMMdd").Replace("%", "").Replace("#", "") + "')"
                Case Else
                    Throw New NotSupportedException(pFunctionType.ToString)
            End Select
        End Function


        ''' <summary>
        ''' Maps comparison operators to their SQL-style symbols. Like and every other type throw
        ''' NotSupportedException, so callers must handle Like before calling this.
        ''' </summary>
        Private Shared Function GetOperator(ByVal be As DevExpress.Data.Filtering.BinaryOperatorType) As String
            Select Case be
                Case DevExpress.Data.Filtering.BinaryOperatorType.Equal
                    Return "="
                Case DevExpress.Data.Filtering.BinaryOperatorType.NotEqual
                    Return "<>"
                Case DevExpress.Data.Filtering.BinaryOperatorType.Less
                    Return "<"
                Case DevExpress.Data.Filtering.BinaryOperatorType.LessOrEqual
                    Return "<="
                Case DevExpress.Data.Filtering.BinaryOperatorType.Greater
                    Return ">"
                Case DevExpress.Data.Filtering.BinaryOperatorType.GreaterOrEqual
                    Return ">="
                Case Else
                    Throw New NotSupportedException(be.ToString())
            End Select
        End Function

        ''' <summary>
        ''' After the base view finishes sorting, an afDataObject source is refreshed so that it
        ''' reloads under the new sort.
        ''' </summary>
        Protected Overrides Sub OnAfterSorting()

            MyBase.OnAfterSorting()

            If TypeOf Me.DataSource Is afDataObject Then
                CType(Me.DataSource, afDataObject).RefreshDataSource()
            End If

        End Sub

        ''' <summary>
        ''' Extends only the column-header menu. When the view belongs to an afGrid whose column
        ''' menu is disabled, nothing is added. Each added item carries a string Tag that
        ''' MenuItem_Click dispatches on.
        ''' </summary>
        Private Sub afGrid2View_ShowGridMenu(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.GridMenuEventArgs) Handles MyBase.ShowGridMenu
            If e.HitInfo.InColumnPanel Then

                If TypeOf Me.GridControl Is Controls.afGrid Then
                    If Not Me.OptionsMenu.EnableColumnMenu Then
                        Exit Sub
                    End If
                    ' Navigation grids hide two standard items, located by caption through the
                    ' grid localizer for these two string IDs.
                    If CType(Me.GridControl, Controls.afGrid).IsNavGrid Then
                        Dim lvGroupByBoxMenu As DevExpress.Utils.Menu.DXMenuItem = afGetMenuItemByString(e.Menu, CType(80, DevExpress.XtraGrid.Localization.GridStringId))
                        If lvGroupByBoxMenu IsNot Nothing Then
                            lvGroupByBoxMenu.Visible = False
                        End If

                        Dim lvAutoFilteRowMenu As DevExpress.Utils.Menu.DXMenuItem = afGetMenuItemByString(e.Menu, CType(47, DevExpress.XtraGrid.Localization.GridStringId))
                        If lvAutoFilteRowMenu IsNot Nothing Then
                            lvAutoFilteRowMenu.Visible = False
                        End If

                    End If
                End If

                Dim View As DevExpress.XtraGrid.Menu.GridViewMenu = e.Menu
                ' BeginGroup draws a separator above the item, setting the added commands apart
                ' from the standard ones.
                Dim lvPrintPreview As New DevExpress.Utils.Menu.DXMenuItem
                lvPrintPreview.BeginGroup = True


                lvPrintPreview.Caption = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afGrid_ColumnMenu_PrintPreview)
                lvPrintPreview.Tag = "PrintPreview"
                lvPrintPreview.Image = My.Resources.printpreview
                AddHandler lvPrintPreview.Click, AddressOf MenuItem_Click
                View.Items.Add(lvPrintPreview)

                Dim lvRestoreLayout As New DevExpress.Utils.Menu.DXMenuItem

                lvRestoreLayout.BeginGroup = True

                lvRestoreLayout.Caption = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afGrid_ColumnMenu_RestoreLayout)
                lvRestoreLayout.Tag = "RestoreLayout"
                lvRestoreLayout.Image = My.Resources.view_gridlines_refresh_16
                AddHandler lvRestoreLayout.Click, AddressOf MenuItem_Click
                View.Items.Add(lvRestoreLayout)

                Dim lvSelectColumn As New DevExpress.Utils.Menu.DXMenuItem


                lvSelectColumn.Caption = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afGrid_ColumnMenu_SelectColumn)
                lvSelectColumn.Tag = "SelectColumn"
                lvSelectColumn.Image = My.Resources.Column_select
                AddHandler lvSelectColumn.Click, AddressOf MenuItem_Click
                View.Items.Add(lvSelectColumn)


                ' Export formats are grouped in a submenu. Each format item's Tag names the
                ' format, and MenuItem_Click passes that Tag to Export.
                Dim lvExportGroup As New DevExpress.Utils.Menu.DXSubMenuItem


                lvExportGroup.BeginGroup = True

                lvExportGroup.Caption = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afGrid_Export)
                lvExportGroup.Tag = "RestoreLayout"

                Dim lvExportPDf As New DevExpress.Utils.Menu.DXMenuItem
                lvExportPDf.Caption = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afGrid_ExportPDF)
                lvExportPDf.Tag = "ExportPDF"

                AddHandler lvExportPDf.Click, AddressOf MenuItem_Click
                lvExportGroup.Items.Add(lvExportPDf)



                Dim lvExportHTML As New DevExpress.Utils.Menu.DXMenuItem
                lvExportHTML.Caption = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afGrid_ExportHTML)
                lvExportHTML.Tag = "ExportHTML"

                AddHandler lvExportHTML.Click, AddressOf MenuItem_Click
                lvExportGroup.Items.Add(lvExportHTML)


                Dim lvExportMHT As New DevExpress.Utils.Menu.DXMenuItem
                lvExportMHT.Caption = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afGrid_ExportMHT)
                lvExportMHT.Tag = "ExportMHT"

                AddHandler lvExportMHT.Click, AddressOf MenuItem_Click
                lvExportGroup.Items.Add(lvExportMHT)


                Dim lvExportXLS As New DevExpress.Utils.Menu.DXMenuItem
                lvExportXLS.Caption = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afGrid_ExportXLS)
                lvExportXLS.Tag = "ExportXLS"
                AddHandler lvExportXLS.Click, AddressOf MenuItem_Click
                lvExportGroup.Items.Add(lvExportXLS)

                Dim lvExportTXT As New DevExpress.Utils.Menu.DXMenuItem
                lvExportTXT.Caption = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afGrid_ExportTXT)
                lvExportTXT.Tag = "ExportTXT"
                AddHandler lvExportTXT.Click, AddressOf MenuItem_Click
                lvExportGroup.Items.Add(lvExportTXT)

                View.Items.Add(lvExportGroup)

            End If

        End Sub

        ''' <summary>
        ''' Finds a menu item by comparing its caption with the active grid localizer's text for the
        ''' ID, so it depends on captions not having been changed. It returns the first match, or
        ''' Nothing.
        ''' </summary>
        Private Function afGetMenuItemByString(ByVal Menu As DevExpress.Utils.Menu.DXPopupMenu, ByVal ID As DevExpress.XtraGrid.Localization.GridStringId) As DevExpress.Utils.Menu.DXMenuItem
            For Each lvMenuItem As DevExpress.Utils.Menu.DXMenuItem In Menu.Items
                If lvMenuItem.Caption = DevExpress.XtraGrid.Localization.GridLocalizer.Active.GetLocalizedString(ID) Then
                    Return lvMenuItem
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Clearing the sort from the column menu also clears the record source's ORDER BY columns
        ''' and reloads. The view's own clear alone would leave the sort set on the data object.
        ''' </summary>
        Private Sub GridMenuItemClicked(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.GridMenuItemClickEventArgs) Handles MyBase.GridMenuItemClick
            If e.DXMenuItem.Tag = DevExpress.XtraGrid.Localization.GridStringId.MenuColumnClearSorting Then
                CType(Me.DataSource, afDataObject).RecordSource.OrderByColumns.Clear()

                CType(Me.DataSource, afDataObject).RefreshDataSource()
                Return
            End If

        End Sub

        ''' <summary>
        ''' Dispatches on the clicked item's Tag. Any tag not matched here goes to Export, which
        ''' ignores tags it does not know. Every exception is shown to the user in a message box.
        ''' </summary>
        Private Sub MenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
            Try
                Dim lvDXMenuItem As DevExpress.Utils.Menu.DXMenuItem = CType(sender, DevExpress.Utils.Menu.DXMenuItem)
                Select Case lvDXMenuItem.Tag
                    Case "PrintPreview"
                        ' Reads the paper kind from a new PrintDocument's default page settings,
                        ' so the preview opens on the default printer's paper size.
                        Dim lvPrintdocument As New System.Drawing.Printing.PrintDocument
                        Dim lvSettings As System.Drawing.Printing.PageSettings = lvPrintdocument.DefaultPageSettings
                        Dim lvPaperKind As System.Drawing.Printing.PaperKind = lvSettings.PaperSize.Kind

                        Dim lvPrintLink As New DevExpress.XtraPrinting.PrintableComponentLink(New DevExpress.XtraPrinting.PrintingSystem)

                        lvPrintLink.Component = Me.GridControl
                        lvPrintLink.PaperKind = lvPaperKind
                        lvPrintLink.ShowPreview()

                    Case "SelectColumn"

                        ' Switches the view to cell multi-select and selects the focused column's
                        ' cell in every visible row.
                        Me.ClearSelection()
                        Me.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CellSelect

                        Me.OptionsBehavior.EditorShowMode = DevExpress.Utils.EditorShowMode.Default


                        For i As Integer = 0 To Me.RowCount - 1
                            Me.SelectCell(i, Me.FocusedColumn)
                        Next
                        If TypeOf Me.GridControl Is Controls.afGrid Then
                            Dim lvgrid As Controls.afGrid = CType(Me.GridControl, Controls.afGrid)
                            ' Popup-menu bar items are looked up by button id plus grid name.
                            ' After a column select, block selection is hidden and row selection
                            ' is shown.
                            lvgrid.afGridPopupMenu.Manager.Items(Controls.afGrid.BarButtonIds.EnableBlockSelection.ToString() & lvgrid.Name).Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                            lvgrid.afGridPopupMenu.Manager.Items(Controls.afGrid.BarButtonIds.EnableRowSelection.ToString() & lvgrid.Name).Visibility = DevExpress.XtraBars.BarItemVisibility.Always

                        End If

                    Case "RestoreLayout"
                        RestoreLayout()
                    Case Else
                        Export(lvDXMenuItem.Tag)
                End Select
            Catch ex As Exception
                XtraMessageBox.Show(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Asks for a file name and writes the view in the format named by pType. Cancelling the
        ''' dialog writes nothing, and an unknown pType does nothing.
        ''' </summary>
        Private Sub Export(ByVal pType As String)
            Dim lvSaveDialog As SaveFileDialog
            Select Case pType
                Case "ExportXLS"
                    lvSaveDialog = New SaveFileDialog
                    lvSaveDialog.Filter = "*.xls|*.xls"

                    If lvSaveDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        Me.ExportToXls(lvSaveDialog.FileName)
                    End If
                Case "ExportPDF"

                    lvSaveDialog = New SaveFileDialog
                    lvSaveDialog.Filter = "*.pdf|*.pdf"
                    If lvSaveDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        Me.ExportToPdf(lvSaveDialog.FileName)
                    End If

                Case "ExportHTML"
                    lvSaveDialog = New SaveFileDialog
                    lvSaveDialog.Filter = "*.html|*.html"
                    If lvSaveDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        Me.ExportToHtml(lvSaveDialog.FileName)
                    End If

                Case "ExportMHT"
                    lvSaveDialog = New SaveFileDialog
                    lvSaveDialog.Filter = "*.mht|*.mht"
                    If lvSaveDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        Me.ExportToMht(lvSaveDialog.FileName)
                    End If

                Case "ExportTXT"
                    lvSaveDialog = New SaveFileDialog
                    lvSaveDialog.Filter = "*.txt|*.txt"
                    If lvSaveDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        Me.ExportToText(lvSaveDialog.FileName)
                    End If

            End Select
        End Sub
        ''' <summary>
        ''' Must run before the first layout change is to be saved. It first snapshots the current
        ''' layout for RestoreLayout, then loads the saved layout from the registry and sets
        ''' gLayoutKey, which enables saving in afGridView_Layout.
        ''' </summary>
        Friend Sub LoadLayout()
            SaveLayoutToStream(gOriginalLayoutStream)

            Dim lvControl As Control = Me.GridControl
            ' Climbs the parent chain until the next parent is a Form, or there is no parent.
            ' lvControl ends as the direct child of the form, or as the topmost control.
            Do While Not lvControl.Parent Is Nothing
                If TypeOf lvControl.Parent Is System.Windows.Forms.Form Then
                    Exit Do
                End If
                lvControl = lvControl.Parent
            Loop

            If TypeOf lvControl.Parent Is afForm OrElse TypeOf lvControl.Parent Is afDialog Then
                If String.IsNullOrEmpty(gLayoutKey) Then
                    ' The key lives under the current user's registry hive and the session's
                    ' service name. The project and form names, this view's Name and the grid's
                    ' LayoutVersion are then appended, so raising LayoutVersion makes the grid
                    ' start from a fresh key.
                    gLayoutKey = String.Format("{0}\Software\BribeTra\VelrevanR3\ServiceSettings\{1}\Layout\BandedGrids\", Microsoft.Win32.Registry.CurrentUser.Name, Global.Braletix.Common.UserSession.Service.Name)
                    If TypeOf lvControl.Parent Is afForm Then
                        gLayoutKey &= String.Format("{0}\{1}\{2}\{3}\", CType(lvControl.Parent, Forms.afForm).CR3ProjectName, CType(lvControl.Parent, Forms.afForm).CR3FormName, Me.Name, CType(Me.GridControl, Controls.afGrid).LayoutVersion.ToString())
                    ElseIf TypeOf lvControl.Parent Is afDialog Then
                        gLayoutKey &= String.Format("{0}\{1}\{2}\{3}\", CType(lvControl.Parent, afDialog).ProductName, CType(lvControl.Parent, afDialog).Name, Me.Name, CType(Me.GridControl, Controls.afGrid).LayoutVersion.ToString())
                    End If

                    ' StoreDataSettings is turned off before both loading and saving, so only
                    ' visual layout goes through the registry.
                    Me.OptionsLayout.StoreDataSettings = False
                    RestoreLayoutFromRegistry(gLayoutKey)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Rewinds the snapshot from LoadLayout and applies it again, undoing user layout changes.
        ''' Failures are shown in a message box instead of being thrown.
        ''' </summary>
        Private Sub RestoreLayout()

            Try
                If gOriginalLayoutStream.Length > 0 Then
                    gOriginalLayoutStream.Position = 0
                    Me.RestoreLayoutFromStream(gOriginalLayoutStream)

                End If
            Catch ex As Exception
                XtraMessageBox.Show(ex.Message)
            End Try

        End Sub
        ''' <summary>
        ''' Each layout change is written to the registry, but only after LoadLayout has built a
        ''' key.
        ''' </summary>
        Private Sub afGridView_Layout(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Layout

            If Not String.IsNullOrEmpty(gLayoutKey) Then
                ' Save the newly changed layout to the registry.
                Me.OptionsLayout.StoreDataSettings = False
                Me.SaveLayoutToRegistry(gLayoutKey)
            End If
        End Sub


        ''' <summary>
        ''' An empty-text edit is stored as DBNull rather than an empty string, so a cleared cell
        ''' becomes null in the data source.
        ''' </summary>
        Private Sub afGridView_ValidatingEditor(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.BaseContainerValidateEditorEventArgs) Handles MyBase.ValidatingEditor
            If Not e.Value Is Nothing Then
                If String.IsNullOrEmpty(e.Value.ToString) Then
                    e.Value = DBNull.Value
                End If
            End If
        End Sub
#End Region

#Region "Overridden Methods"
        ''' <summary>
        ''' Replaces the standard filter editor with a dialog that edits the record source's filter
        ''' string directly. The dialog gets the view name and all field names joined by a pipe
        ''' character, so columns A, B and C are passed as A|B|C. DataSource is late-bound here.
        ''' </summary>
        Public Overrides Sub ShowFilterEditor(ByVal pGridColumn As GridColumn)
            Dim lvColumns As String = ""
            Dim lvChanged As Boolean = False
            If Me.Columns.Count > 0 Then
                For i As Integer = 0 To Me.Columns.Count - 1
                    If lvChanged Then
                        lvColumns += "|" + Columns(i).FieldName
                    Else
                        lvColumns = Columns(i).FieldName
                    End If
                    lvChanged = True
                Next
            End If
            Dim lvGridFilterDlg As New afGridFilterEditorDlg
            lvGridFilterDlg.ViewName = Me.DataSource.RecordSource.ViewName
            lvGridFilterDlg.GridColumns = lvColumns
            lvGridFilterDlg.FilterString = Me.DataSource.RecordSource.FilterString
            lvGridFilterDlg.ShowDialog()
            ' Only OK applies the edited filter and reloads the data. Cancelling leaves the record
            ' source as it was.
            If lvGridFilterDlg.DialogResult = Windows.Forms.DialogResult.OK Then
                Me.DataSource.RecordSource.FilterString = lvGridFilterDlg.FilterString
                Me.DataSource.RefreshDataSource()
            End If
        End Sub
#End Region

    End Class
End Namespace
