' Lookup editor settings that find the row in the lookup table whose ValueMember matches the
' current value and write that row's stored value back when its text differs. This happens when
' the owner editor's value changes, and when a grid or vertical-grid cell is about to be edited.
' Connect stores the column or row it serves and hooks that grid's per-cell edit event to one of
' the two OnDataBindGridControl overloads, which rely on those stored fields. Registration under
' the name afLookupEdit ties this item to the afLookupEdit control.
Imports Braletix.Win.Controls
Imports Braletix.Win.Controls.Utils.afGrid
Imports Braletix.Win.Controls.Utils.afBandedGrid
Imports Braletix.Win.Data
Imports System.ComponentModel
Imports DevExpress.XtraEditors.Registrator
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Drawing
Imports DevExpress.XtraEditors.ViewInfo

Namespace Controls.Utils.afLookupEdit
<UserRepositoryItem("RegisterCustomEdit")> Public Class afLookupEditRepositoryItem
	Inherits RepositoryItemLookUpEdit

    Public Const CustomPopupEditName As String = "afLookupEdit"
	''' <summary>
	''' Runs before the first use of the type, so the editor name is registered before any instance
	''' or designer asks for it.
	''' </summary>
	Shared Sub New()
		RegisterCustomEdit()
    End Sub
    Public Sub New()
        MyBase.New()
        ' Matches the DefaultValue on TextEditStyle below, so the designer does not serialize the
        ' default Standard setting.
        Me.TextEditStyle = TextEditStyles.Standard
        Me.NullText = Nothing
    End Sub

    ''' <summary>
    ''' Set once the lookup source has been refreshed in the vertical-grid handler; it is never
    ''' reset, so that refresh happens at most once per item.
    ''' </summary>
    Private gDatasourceRefreshed As Boolean = False

    <DefaultValue(TextEditStyles.Standard)> _
    <Category("Behavior")> _
    <Description("Gets or sets whether the text box is visible and enabled.")> _
    Public Overloads Property TextEditStyle() As TextEditStyles
        Get
            Return MyBase.TextEditStyle
        End Get
        Set(ByVal value As TextEditStyles)
            MyBase.TextEditStyle = value
        End Set
    End Property

	Public Shared Sub RegisterCustomEdit()
		' Binds the name afLookupEdit to the control class, this repository item, the lookup view
		' info and a button painter, so editors created by that name get this item as their
		' Properties.
		EditorRegistrationInfo.Default.Editors.Add(New EditorClassInfo(CustomPopupEditName, GetType(Global.Braletix.Win.Controls.afLookupEdit), GetType(afLookupEditRepositoryItem), GetType(LookUpEditBaseViewInfo), New ButtonEditPainter(), True))
	End Sub

    Public Overrides ReadOnly Property EditorTypeName() As String
        Get
            Return CustomPopupEditName
        End Get
    End Property

    ''' <summary>
    ''' Normalizes the edit value to the casing stored in the lookup table. DataTable.Select
    ''' compares strings without regard to case by default, so EditValue "abc" finds a row holding
    ''' "ABC"; the case-sensitive check then differs, and EditValue becomes "ABC".
    ''' </summary>
    Protected Overrides Sub RaiseEditValueChangedCore(ByVal e As System.EventArgs)
        ' A null DataSource or a null edit value skips the lookup entirely, and only the base
        ' event is raised.
        If Not Me.DataSource Is Nothing AndAlso Not Me.OwnerEdit.EditValue Is Nothing Then


            Dim rows As System.Data.DataRow() = New System.Data.DataRow() {}
            If String.IsNullOrEmpty(Me.OwnerEdit.EditValue.ToString()) Then
                ' An empty value is not looked up.
            ElseIf TypeOf (Me.DataSource) Is afDataObject Then
                ' Builds a filter such as Code = 'O''Brien' by doubling single quotes in the
                ' value, so an apostrophe stays inside the string literal.
                rows = CType(CType(Me.DataSource, afDataObject).DataSource, System.Data.DataTable).Select(Me.ValueMember & " = '" & Me.OwnerEdit.EditValue.ToString.Replace("'", "''") & "'")
            Else
                rows = CType(Me.DataSource, System.Data.DataTable).Select(Me.ValueMember & " = '" & Me.OwnerEdit.EditValue.ToString.Replace("'", "''") & "'")
            End If
            If rows.Length > 0 AndAlso Not String.IsNullOrEmpty(Me.OwnerEdit.EditValue.ToString()) Then
                ' This equality check stops the re-entry: setting EditValue raises this method
                ' again, and the second pass finds the texts equal and writes nothing.
                If Not Me.OwnerEdit.EditValue.ToString.Equals(rows(0)(Me.ValueMember).ToString, StringComparison.InvariantCulture) Then
                    Me.OwnerEdit.EditValue = rows(0)(Me.ValueMember)
                End If
            End If
            ' Runs whether or not a row matched, as long as DataSource and EditValue were set.
            MyBase.OnContainerLoaded()
        End If

        MyBase.RaiseEditValueChangedCore(e)
    End Sub

	''' <summary>
	''' The Connect method has three behaviors.
	''' Instances of repositoryItemXXX created in code will connect to the control that calls the Connect method.
	''' For instances of repositoryItemXXX located in the RepositoryItems collection of a DevExpress control, 
	''' the connector parameter is the DevExpress control itself. This allows the repository item to synchronize 
	''' its different properties (alignment, automatic height, read-only) with the DevExpress control owner.
	''' Repository items in the RepositoryItems collection of the GridControl can accept GridColumn objects in 
	''' the connector parameter. In this case, the repository item connects to the active View of the grid with 
	''' the first priority and to the GridColumn, specified in the connector parameter.
	''' </summary>
	Dim gGridColumn As DevExpress.XtraGrid.Columns.GridColumn
	Dim gVGridRow As DevExpress.XtraVerticalGrid.Rows.RowProperties
	''' <summary>
	''' Remembers the connector because the grid handlers match cells against it later. Any
	''' exception, including a failed cast of the grid to afGrid, goes to CR3.HandleException, and
	''' MyBase.Connect is then not reached.
	''' </summary>
	Public Overrides Sub Connect(ByVal connector As Object)
		Try
			If TypeOf connector Is DevExpress.XtraGrid.Columns.GridColumn Then
				gGridColumn = connector
				If Not (CType(connector, DevExpress.XtraGrid.Columns.GridColumn).View Is Nothing) Then
					Dim grid As DevExpress.XtraGrid.GridControl = CType(connector, DevExpress.XtraGrid.Columns.GridColumn).View.GridControl
					' Only the grid's first view is hooked, whichever view owns the connected
					' column.
					If TypeOf grid.Views.Item(0) Is Utils.afGrid.afGridView Then
						' Removing the same handler before adding it keeps a single subscription
						' when Connect runs more than once for the same grid.
						RemoveHandler CType(CType(grid, Global.Braletix.Win.Controls.afGrid).Views.Item(0), Utils.afGrid.afGridView).CustomRowCellEdit, New DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventHandler(AddressOf OnDataBindGridControl)
						AddHandler CType(CType(grid, Global.Braletix.Win.Controls.afGrid).Views.Item(0), Utils.afGrid.afGridView).CustomRowCellEdit, New DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventHandler(AddressOf OnDataBindGridControl)
					ElseIf TypeOf grid.Views.Item(0) Is Utils.afBandedGrid.afBandedGridView Then
						RemoveHandler CType(CType(grid, Global.Braletix.Win.Controls.afGrid).Views.Item(0), Utils.afBandedGrid.afBandedGridView).CustomRowCellEdit, New DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventHandler(AddressOf OnDataBindGridControl)
						AddHandler CType(CType(grid, Global.Braletix.Win.Controls.afGrid).Views.Item(0), Utils.afBandedGrid.afBandedGridView).CustomRowCellEdit, New DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventHandler(AddressOf OnDataBindGridControl)
					End If
				End If
			ElseIf TypeOf connector Is DevExpress.XtraVerticalGrid.Rows.RowProperties Then
				gVGridRow = connector
				If Not (CType(connector, DevExpress.XtraVerticalGrid.Rows.RowProperties).Row.Grid Is Nothing) Then
					Dim grid As DevExpress.XtraVerticalGrid.VGridControl = CType(connector, DevExpress.XtraVerticalGrid.Rows.RowProperties).Row.Grid
					RemoveHandler grid.CustomRecordCellEdit, New DevExpress.XtraVerticalGrid.Events.GetCustomRowCellEditEventHandler(AddressOf OnDataBindGridControl)
					AddHandler grid.CustomRecordCellEdit, New DevExpress.XtraVerticalGrid.Events.GetCustomRowCellEditEventHandler(AddressOf OnDataBindGridControl)
				End If
			End If
			MyBase.Connect(connector)
		Catch ex As Exception
			CR3.HandleException(ex)
		End Try
	End Sub

	Private Sub OnDataBindGridControl(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventArgs)
		Try
			' A column matches when it uses this item, or when its Name equals, ignoring case,
			' that of gGridColumn, the column from the latest Connect.
			If e.Column.ColumnEdit Is Me OrElse e.Column.Name.Equals(gGridColumn.Name, StringComparison.InvariantCultureIgnoreCase) Then
				' Negative row handles, such as group and new-item rows, are skipped. The cell's
				' value is read from the first view at RowHandle, not from e.CellValue.
				If Not Me.DataSource Is Nothing AndAlso e.RowHandle > -1 AndAlso Not String.IsNullOrEmpty(Me.ValueMember) AndAlso Not String.IsNullOrEmpty(Me.DisplayMember) AndAlso CType(CType(CType(e.Column.View, DevExpress.XtraGrid.Views.Base.BaseView).GridControl.Views(0), Object).DataSource, afDataObject).DataSource.Rows.Count > 0 Then
					' DBNull cells are left alone, though OnContainerLoaded below still runs.
					If Not TypeOf (CType(CType(e.Column.View, DevExpress.XtraGrid.Views.Base.BaseView).GridControl.Views(0), Object).GetRowCellValue(e.RowHandle, e.Column)) Is DBNull Then
						Dim rows As System.Data.DataRow()
						If TypeOf (Me.DataSource) Is afDataObject Then
							rows = CType(CType(Me.DataSource, afDataObject).DataSource, System.Data.DataTable).Select(Me.ValueMember & " = '" & CType(CType(e.Column.View, DevExpress.XtraGrid.Views.Base.BaseView).GridControl.Views(0), Object).GetRowCellValue(e.RowHandle, e.Column).ToString.Replace("'", "''") & "'")
						Else
							rows = CType(Me.DataSource, System.Data.DataTable).Select(Me.ValueMember & " = '" & CType(CType(e.Column.View, DevExpress.XtraGrid.Views.Base.BaseView).GridControl.Views(0), Object).GetRowCellValue(e.RowHandle, e.Column).ToString.Replace("'", "''") & "'")
						End If
						' The lookup used the value from the first view, but the comparison and
						' the write-back test use e.CellValue; an empty cell text skips the write.
						If rows.Length > 0 AndAlso Not String.IsNullOrEmpty(e.CellValue.ToString) Then
							If Not e.CellValue.ToString.Equals(rows(0)(Me.ValueMember).ToString, StringComparison.InvariantCulture) Then
								' Writes the lookup row's own typed value into the first view, so
								' a case-only or textual difference is replaced by the stored
								' value.
								CType(CType(e.Column.View, DevExpress.XtraGrid.Views.Base.BaseView).GridControl.Views(0), Object).SetRowCellValue(e.RowHandle, e.Column, rows(0)(Me.ValueMember))
							End If
						End If
					End If
					MyBase.OnContainerLoaded()
				End If
			End If
		Catch ex As Exception
			CR3.HandleException(ex)
		End Try
	End Sub


	''' <summary>
	''' Vertical-grid counterpart of the handler above; it matches rows by FieldName only, ignoring
	''' case.
	''' </summary>
	Private Sub OnDataBindGridControl(ByVal sender As Object, ByVal e As DevExpress.XtraVerticalGrid.Events.GetCustomRowCellEditEventArgs)
		Try
			If e.Row.Properties.FieldName.Equals(gVGridRow.FieldName, StringComparison.InvariantCultureIgnoreCase) Then
				' The vertical grid's DataSource must be an afDataObject with at least one row;
				' RecordIndex -1 is skipped.
				If Not Me.DataSource Is Nothing AndAlso e.RecordIndex > -1 AndAlso Not String.IsNullOrEmpty(Me.ValueMember) AndAlso Not String.IsNullOrEmpty(Me.DisplayMember) AndAlso CType(CType(e.Row.Grid, DevExpress.XtraVerticalGrid.VGridControl).DataSource, afDataObject).DataSource.Rows.Count > 0 Then
					' Reads the value straight from the underlying DataTable row at RecordIndex,
					' not through the grid.
					If Not TypeOf (CType(CType(e.Row.Grid, DevExpress.XtraVerticalGrid.VGridControl).DataSource, afDataObject).DataSource.Rows(e.RecordIndex)(e.Row.Properties.FieldName)) Is DBNull Then
						' An afDataObject lookup source with Count 0 is refreshed once before the
						' first lookup; later calls skip the refresh even if the source is still
						' empty.
						If Not gDatasourceRefreshed AndAlso TypeOf (Me.DataSource) Is afDataObject AndAlso CType(Me.DataSource, afDataObject).Count = 0 Then
							Me.DataSource.RefreshDataSource()
							gDatasourceRefreshed = True
						End If

						Dim rows As System.Data.DataRow()
						If TypeOf (Me.DataSource) Is afDataObject Then
							rows = CType(CType(Me.DataSource, afDataObject).DataSource, System.Data.DataTable).Select(Me.ValueMember & " = '" & CType(CType(e.Row.Grid, DevExpress.XtraVerticalGrid.VGridControl).DataSource, afDataObject).DataSource.Rows(e.RecordIndex)(e.Row.Properties.FieldName).ToString.Replace("'", "''") & "'")
						Else
							rows = CType(Me.DataSource, System.Data.DataTable).Select(Me.ValueMember & " = '" & CType(CType(e.Row.Grid, DevExpress.XtraVerticalGrid.VGridControl).DataSource, afDataObject).DataSource.Rows(e.RecordIndex)(e.Row.Properties.FieldName).ToString.Replace("'", "''") & "'")
						End If
						' The test and the comparison use the grid's displayed cell value, while
						' the filter used the DataTable value.
						If rows.Length > 0 AndAlso Not String.IsNullOrEmpty(e.Row.Grid.GetCellValue(e.Row, e.RecordIndex).ToString) Then
							If Not e.Row.Grid.GetCellValue(e.Row, e.RecordIndex).ToString.Equals(rows(0)(Me.ValueMember).ToString, StringComparison.InvariantCulture) Then
								CType(e.Row.Grid, DevExpress.XtraVerticalGrid.VGridControl).SetCellValue(e.Row, e.RecordIndex, rows(0)(Me.ValueMember))
							End If
						End If
					End If
					MyBase.OnContainerLoaded()
				End If
			End If
		Catch ex As Exception
			CR3.HandleException(ex)
		End Try
	End Sub
End Class
End Namespace
