' Lets a user define a record source visually: pick a view from a lookup, then mark its columns in
' a grid for selection, sorting, grouping, aliases and aggregates, and edit where and filter
' strings through text boxes paired with two filter controls. LoadFields fills gFieldsTable with
' the view's column metadata plus editing columns seeded from RecordSource, and
' GetRecordSourceWithValues reads that table and the editors back into the same record source
' object. The constructor and Initialize run InitViewLookUp before InitControls; the former
' touches the RecordSource property, which creates gRecordSource, so the latter can read the field
' directly.
Imports Braletix.Common


Namespace Controls

<System.ComponentModel.ToolboxItem(False)> _
Partial Public Class afRecordSourceDesigner
    Inherits DevExpress.XtraEditors.XtraUserControl

    ''' <summary>
    ''' Raised after a view change, once fields, filters and the base-table list have been reloaded.
    ''' </summary>
    Public Event ViewName_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Backing field; InitControls and GetRecordSourceWithValues use it directly, so it must
    ''' already exist through the RecordSource getter.
    ''' </summary>
    Private gRecordSource As Global.Braletix.Common.Data.afRecordSource
    ''' <summary>
    ''' Grid data: metadata columns from the query plus the editing columns LoadFields adds; Nothing
    ''' until a LoadFields query succeeds.
    ''' </summary>
    Private gFieldsTable As DataTable
    Private gObjectName As String
    ''' <summary>
    ''' True unless the loaded view has a PrimKey column; LoadFields resets it on each load.
    ''' </summary>
    Private gExcludePrimKey As Boolean = True
    ''' <summary>
    ''' Set by LoadFields when the view has a PrimKey row and RecordSource has at least one select
    ''' column, whether or not PrimKey is among them.
    ''' </summary>
    Private gContainsPrimKey As Boolean = False

    Public Property RecordSource() As Global.Braletix.Common.Data.afRecordSource
        Get
            ' Created on demand, so the getter never returns Nothing.
            If gRecordSource Is Nothing Then gRecordSource = New Global.Braletix.Common.Data.afRecordSource
            Return gRecordSource
        End Get
        Set(ByVal value As Global.Braletix.Common.Data.afRecordSource)
            gRecordSource = value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the select, order-by and group-by lists from gFieldsTable, then copies the editor
    ''' values, so LoadFields must have filled the table first.
    ''' </summary>
    Public Function GetRecordSourceWithValues() As Global.Braletix.Common.Data.afRecordSource

        Dim lDataView As New DataView(gFieldsTable)

        ' ISNULL treats an untouched Select cell (DBNull) as false, so only ticked rows pass.
        lDataView.RowFilter = "ISNULL(Select, 0) <> 0"

        ' Cleared so the result replaces earlier selections rather than appending to them.
        gRecordSource.SelectColumns.Clear()

        For Each lDataRowView As DataRowView In lDataView
            Dim lSelectColumn As New Global.Braletix.Common.Data.Columns.afSelectColumn
            lSelectColumn.Name = lDataRowView.Row("name").ToString()
            lSelectColumn.DataType = Global.Braletix.Common.Data.Utils.SQLHelper.GetDbTypeFromSQLType(lDataRowView.Row("TypeName").ToString())
            lSelectColumn.Size = CType(lDataRowView.Row("max_length"), Double)
            lSelectColumn.Nullable = CType(lDataRowView.Row("is_nullable"), Boolean)
            lSelectColumn.FieldAlias = lDataRowView.Row("Alias").ToString()
            lSelectColumn.Aggregate = Global.Braletix.Common.Data.Utils.afAggregates.GetAggregateNumeric(lDataRowView.Row("Aggregates").ToString())
            gRecordSource.SelectColumns.Add(lSelectColumn)
        Next

        gRecordSource.SelectColumns.ExcludePrimKey = gExcludePrimKey

        ' The same view is refiltered to find the PrimKey metadata row.
        lDataView.RowFilter = "Name = 'PrimKey'"
        ' PrimKey is added automatically only when the view has one, distinct is off, it is not
        ' already selected and gContainsPrimKey is false.
        If Not gExcludePrimKey AndAlso Not Me.cDistinctRows.Checked AndAlso lDataView.Count > 0 AndAlso Not gRecordSource.SelectColumns.Contains("PrimKey") And Not gContainsPrimKey Then

            Dim lDataRowView As DataRowView = lDataView(0)

            Dim lSelectColumn As New Global.Braletix.Common.Data.Columns.afSelectColumn
            lSelectColumn.Name = "PrimKey"
            lSelectColumn.DataType = Global.Braletix.Common.Data.Utils.SQLHelper.GetDbTypeFromSQLType(lDataRowView.Row("TypeName").ToString())
            lSelectColumn.Size = CType(lDataRowView.Row("max_length"), Double)
            lSelectColumn.Nullable = CType(lDataRowView.Row("is_nullable"), Boolean)
            lSelectColumn.FieldAlias = lDataRowView.Row("Alias").ToString()
            lSelectColumn.Aggregate = Global.Braletix.Common.Data.Utils.afAggregates.GetAggregateNumeric(lDataRowView.Row("Aggregates").ToString())
            gRecordSource.SelectColumns.Add(lSelectColumn)

        End If

        ' Distinct rows or an excluded key strip PrimKey; the Try keeps an exception from the
        ' lookup or Remove from ending the method.
        If (gExcludePrimKey Or Me.cDistinctRows.Checked) AndAlso gRecordSource.SelectColumns.ToString().Contains("PrimKey") Then
            Try
                gRecordSource.SelectColumns.Remove(gRecordSource.SelectColumns("PrimKey"))
            Catch ex As Exception
            End Try
        End If


        lDataView.RowFilter = "SortType IS NOT NULL OR SortOrder IS NOT NULL AND SortType <> ''  "
        ' Sorting by SortOrder keeps the numbered sequence: rows numbered 2 and 1 come out as the
        ' 1-row, then the 2-row.
        lDataView.Sort = "SortOrder"
        gRecordSource.OrderByColumns.Clear()

        For Each lDataRowView As DataRowView In lDataView
            If Not IsDBNull(lDataRowView("SortOrder")) Then

                Dim lOrderByColumn = New Global.Braletix.Common.Data.Columns.afOrderByColumn

                lOrderByColumn.Name = lDataRowView.Row("name").ToString()

                ' Any other SortType, such as the empty string LoadFields writes, leaves Direction
                ' at the column's default.
                If lDataRowView.Row("SortType").ToString() = "Asc" Then
                    lOrderByColumn.Direction = Global.Braletix.Common.Data.Utils.eDescAsc.Asc
                ElseIf lDataRowView.Row("SortType").ToString() = "Desc" Then
                    lOrderByColumn.Direction = Global.Braletix.Common.Data.Utils.eDescAsc.Desc
                End If

                gRecordSource.OrderByColumns.Add(lOrderByColumn)

            End If

        Next


        ' GroupBy holds a 1-based position, so sorting on it restores the grouping sequence.
        lDataView.RowFilter = "GroupBy IS NOT NULL  "
        lDataView.Sort = "GroupBy"
        gRecordSource.GroupByColumns.Clear()

        For Each lDataRowView As DataRowView In lDataView

            Dim lGroupByColumn = New Global.Braletix.Common.Data.Columns.afGroupByColumn

            lGroupByColumn.Name = lDataRowView.Row("name").ToString()

            gRecordSource.GroupByColumns.Add(lGroupByColumn)


        Next

        gRecordSource.ViewName = cSelectViewLookUp.Text

        gRecordSource.WhereClause = cWhereClause.Text
        gRecordSource.FilterString = cFilterString.Text
        gRecordSource.MaxRecords = cMaxRecords.Text

        gRecordSource.DistinctRows = cDistinctRows.Checked

        ' Distinct overrides the ExcludePrimKey value set earlier from gExcludePrimKey.
        If gRecordSource.DistinctRows Then
            gRecordSource.SelectColumns.ExcludePrimKey = True
        End If

        gRecordSource.UniqueTable = cUniqueTableName2.Text

        Return gRecordSource

    End Function

    ''' <summary>
    ''' Clears the access-layer cache before the lookup and field queries run.
    ''' </summary>
    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Global.Braletix.Common.Data.afAccessLayer.ClearCache()
        InitViewLookUp()
        InitControls()
    End Sub


    ''' <summary>
    ''' Call after assigning RecordSource to refresh the editors from it; same order as the
    ''' constructor.
    ''' </summary>
    Public Sub Initialize()
        InitViewLookUp()
        InitControls()

    End Sub

    ''' <summary>
    ''' The where clause feeds both cWhereClause and FilterControl1, and the filter string feeds
    ''' cFilterString and FilterControl2, so each pair starts in sync.
    ''' </summary>
    Private Sub InitControls()

        cWhereClause.Text = gRecordSource.WhereClause
        FilterControl1.FilterString = gRecordSource.WhereClause
        cFilterString.Text = gRecordSource.FilterString
        FilterControl2.FilterString = gRecordSource.FilterString
        cMaxRecords.Text = gRecordSource.MaxRecords

        cDistinctRows.Checked = gRecordSource.DistinctRows
        cUniqueTableName2.Text = gRecordSource.UniqueTable
    End Sub

    ''' <summary>
    ''' Points the lookup at up to 1500 names from sviw_System_Views in ascending order, then loads
    ''' fields for the current view or empties the grid.
    ''' </summary>
    Private Sub InitViewLookUp()

        Me.cSelectViewLookUp.Properties.RecordSource.OrderByColumns.Clear()
        Me.cSelectViewLookUp.Properties.RecordSource.SelectColumns.Clear()

        Me.cSelectViewLookUp.Properties.RecordSource.SelectColumns.Add("name")
        Me.cSelectViewLookUp.Properties.RecordSource.OrderByColumns.Add("name", Global.Braletix.Common.Data.Utils.eDescAsc.Asc)

        Me.cSelectViewLookUp.Properties.RecordSource.ViewName = "sviw_System_Views"
        Me.cSelectViewLookUp.Properties.RecordSource.IgnoreDesignTimeMaxRecords = True
        Me.cSelectViewLookUp.Properties.RecordSource.MaxRecords = 1500
        Me.cSelectViewLookUp.Properties.RecordSource.SelectColumns.ExcludePrimKey = True
        Me.cSelectViewLookUp.Properties.ValueMember = "name"

        ' Reading Me.RecordSource here creates gRecordSource if it is missing.
        If Not Me.RecordSource.ViewName = "" Then
            cSelectViewLookUp.Text = Me.RecordSource.ViewName
            LoadFields(Me.RecordSource.ViewName)
        Else
            cSelectViewLookUp.Text = ""
            If gFieldsTable IsNot Nothing Then
                ' Rows are cleared rather than the table dropped, so the grid stays bound.
                gFieldsTable.Rows.Clear()
            End If
        End If

        SetFilterControls(Me.RecordSource.ViewName)
    End Sub

    ''' <summary>
    ''' Two steps: fetch the view's column names, then build a record source over the view with
    ''' those columns to get an empty DataTable whose schema gives both filter controls their
    ''' fields. An empty name detaches them.
    ''' </summary>
    Private Sub SetFilterControls(ByVal pViewName)

        If pViewName <> "" Then

            Dim lFilterRecordSource As New Braletix.Common.Data.afRecordSource
            lFilterRecordSource.SelectColumns.Add("name")
            lFilterRecordSource.OrderByColumns.Add("column_id", Global.Braletix.Common.Data.Utils.eDescAsc.Asc)
            lFilterRecordSource.ViewName = "sviw_System_ViewsColumns"
            lFilterRecordSource.MaxRecords = 1500
            ' Single quotes are doubled, so O'Hara becomes ViewName='O''Hara'.
            lFilterRecordSource.WhereClause = "ViewName='" & Replace(CStr(pViewName), "'", "''") & "'"
            lFilterRecordSource.IgnoreDesignTimeMaxRecords = True

            Dim lTable As DataTable = Nothing
            ' A failed query leaves lTable Nothing, and the filter controls keep their previous
            ' sources.
            Try
                lTable = Braletix.Common.Data.afAccessLayer.GetData(lFilterRecordSource)
            Catch ex As Exception

            End Try

            ' A fresh record source, this time over the chosen view itself.
            lFilterRecordSource = New Braletix.Common.Data.afRecordSource

            If lTable IsNot Nothing Then

                For Each row As DataRow In lTable.Rows()
                    lFilterRecordSource.SelectColumns.Add(row("name").ToString())
                Next

                lFilterRecordSource.ViewName = pViewName
                ' Only the schema is needed, so one record is enough.
                lFilterRecordSource.MaxRecords = 1
                lFilterRecordSource.SelectColumns.ExcludePrimKey = True
                lFilterRecordSource.IgnoreDesignTimeMaxRecords = True


                Try
                    lTable = lFilterRecordSource.GenerateEmptyDataTableFromSelectColumns()
                    FilterControl1.SourceControl = lTable
                    FilterControl2.SourceControl = lTable
                Catch ex As Exception
                End Try

            End If

        Else
            FilterControl1.SourceControl = Nothing
            FilterControl2.SourceControl = Nothing

        End If

    End Sub


    ''' <summary>
    ''' Reads column metadata for the view in column_id order, leaving out CUT, CDL and
    ''' SearchColumn, adds the editing columns and binds the grid. Cells are seeded from
    ''' RecordSource only when its ViewName equals pViewName, so a different view starts blank. A
    ''' failed query goes to CR3.HandleException and returns, leaving the previous table and grid as
    ''' they were.
    ''' </summary>
    Private Sub LoadFields(ByVal pViewName As String)

        Dim lQuery As New Global.Braletix.Common.Data.afRecordSource
        lQuery.SelectColumns.Add("name")
        lQuery.SelectColumns.Add("TypeName")
        lQuery.SelectColumns.Add("max_length")
        lQuery.SelectColumns.Add("is_nullable")
        lQuery.SelectColumns.ExcludePrimKey = True
        lQuery.OrderByColumns.Add("column_id", Global.Braletix.Common.Data.Utils.eDescAsc.Asc)
        lQuery.ViewName = "sviw_System_ViewsColumns"
        lQuery.WhereClause = "ViewName='" & Replace(pViewName, "'", "''") & "' AND Name NOT IN ('CUT', 'CDL', 'SearchColumn')"
        lQuery.MaxRecords = 1500
        lQuery.IgnoreDesignTimeMaxRecords = True

        Try
            gFieldsTable = Braletix.Common.Data.afAccessLayer.GetData(lQuery)
        Catch ex As Exception
            CR3.HandleException(ex)
            Return
        End Try

        ' GetRecordSourceWithValues filters on these names, so they must stay in step with it.
        gFieldsTable.Columns.Add("Select", GetType(Boolean))
        gFieldsTable.Columns.Add("SortType", GetType(String))
        gFieldsTable.Columns.Add("SortOrder", GetType(Integer))
        gFieldsTable.Columns.Add("Alias", GetType(String))
        gFieldsTable.Columns.Add("Searchable", GetType(Boolean))
        gFieldsTable.Columns.Add("Aggregates", GetType(String))
        gFieldsTable.Columns.Add("GroupBy", GetType(Integer))

        cFieldsGrid.DataSource = gFieldsTable

        gExcludePrimKey = True
        gContainsPrimKey = False

        ' The grid's data source is gFieldsTable, bound just above.
        For Each lDataRow As DataRow In CType(cFieldsGrid.DataSource, DataTable).Rows

            ' A case-insensitive match on any row means the view has a key, so it is not excluded
            ' by default.
            If lDataRow("Name").ToString().ToLower() = "primkey" Then
                gExcludePrimKey = False
            End If

            If Not RecordSource.OrderByColumns Is Nothing Then
                Dim lFound1 As Boolean = False
                For i As Integer = 0 To RecordSource.OrderByColumns.Count() - 1

                    If RecordSource.OrderByColumns(i).Name = lDataRow("name").ToString() AndAlso RecordSource.ViewName = pViewName Then
                        ' SortOrder is the 1-based position in OrderByColumns: the third order-by
                        ' column gets 3.
                        lDataRow("SortOrder") = i + 1
                        If RecordSource.OrderByColumns(i).Direction = Global.Braletix.Common.Data.Utils.eDescAsc.Asc Then
                            lDataRow("SortType") = "Asc"
                        ElseIf RecordSource.OrderByColumns(i).Direction = Global.Braletix.Common.Data.Utils.eDescAsc.Desc Then
                            lDataRow("SortType") = "Desc"
                        Else
                            lDataRow("SortType") = ""
                        End If

                        lFound1 = True
                    End If
                Next

                ' Unmatched rows are reset so no stale sort values remain.
                If lFound1 = False Then
                    lDataRow("SortOrder") = DBNull.Value
                    lDataRow("SortType") = DBNull.Value
                End If
            End If

            If Not RecordSource.SelectColumns Is Nothing Then
                Dim lFound As Boolean = False
                For i As Integer = 0 To RecordSource.SelectColumns.Count() - 1

                    If RecordSource.SelectColumns(i).Name = lDataRow("name").ToString() AndAlso RecordSource.ViewName = pViewName Then
                        lDataRow("Select") = True
                        lDataRow("Alias") = RecordSource.SelectColumns(i).FieldAlias

                        lDataRow("Aggregates") = Global.Braletix.Common.Data.Utils.afAggregates.GetAggregateString(RecordSource.SelectColumns(i).Aggregate).ToString()

                        lFound = True
                    End If

                    ' Checked on every select-column pass, so only an empty SelectColumns list
                    ' leaves the flag false for a PrimKey row.
                    If lDataRow("Name").ToString().Equals("PrimKey", StringComparison.InvariantCultureIgnoreCase) Then
                        gContainsPrimKey = True
                    End If

                Next

                If lFound = False Then
                    lDataRow("Select") = False
                    lDataRow("Alias") = DBNull.Value
                    lDataRow("Aggregates") = DBNull.Value
                End If

            End If

            ' Unmatched rows keep the DBNull of the newly added column, so no reset is needed.
            If Not RecordSource.GroupByColumns Is Nothing Then

                Dim lFound As Boolean = False
                For i As Integer = 0 To RecordSource.GroupByColumns.Count() - 1
                    If RecordSource.GroupByColumns(i).Name = lDataRow("name").ToString() AndAlso RecordSource.ViewName = pViewName Then
                        lDataRow("GroupBy") = i + 1
                    End If
                Next

            End If
        Next

    End Sub

    ''' <summary>
    ''' Reload order on a view change: fields, then cleared where and filter texts, then new filter
    ''' sources, then the base-table list, then the event.
    ''' </summary>
    Private Sub cSelectViewLookUp_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cSelectViewLookUp.EditValueChanged

        Dim lViewName As String = cSelectViewLookUp.Text

        LoadFields(lViewName)

        cWhereClause.Text = ""
        cFilterString.Text = ""
        FilterControl1.FilterString = ""
        FilterControl2.FilterString = ""

        SetFilterControls(lViewName)

        SetUniqueTableList()

        RaiseEvent ViewName_EditValueChanged(cSelectViewLookUp, New EventArgs())

    End Sub


    ''' <summary>
    ''' Fills the sort-order editor with a blank entry followed by 1 to 9 when it gains focus.
    ''' </summary>
    Private Sub cFieldsGridColSortOrder_Enter1(ByVal sender As Object, ByVal e As System.EventArgs) Handles cFieldsGridColSortOrder.Enter

        Dim lComboBoxEdit As DevExpress.XtraEditors.ComboBoxEdit = CType(sender, DevExpress.XtraEditors.ComboBoxEdit)
        Dim lComboBoxEditProperties As DevExpress.XtraEditors.Repository.RepositoryItemComboBox = lComboBoxEdit.Properties

        ' The DBNull item lets the user clear a row's sort position.
        lComboBoxEditProperties.Items.Add(DBNull.Value)

        lComboBoxEditProperties.Items.Add(1)
        lComboBoxEditProperties.Items.Add(2)
        lComboBoxEditProperties.Items.Add(3)
        lComboBoxEditProperties.Items.Add(4)
        lComboBoxEditProperties.Items.Add(5)
        lComboBoxEditProperties.Items.Add(6)
        lComboBoxEditProperties.Items.Add(7)
        lComboBoxEditProperties.Items.Add(8)
        lComboBoxEditProperties.Items.Add(9)

    End Sub

    Private Sub FilterControl1_FilterChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilterControl1.FilterChanged
        ' Builder edits flow into the text box; the LostFocus handlers below carry typed text the
        ' other way.
        cWhereClause.Text = FilterControl1.FilterString

    End Sub

    Private Sub FilterControl2_FilterChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FilterControl2.FilterChanged
        cFilterString.Text = FilterControl2.FilterString
    End Sub

    ''' <summary>
    ''' Reads the lookup's current text, which can differ from RecordSource.ViewName until
    ''' GetRecordSourceWithValues runs.
    ''' </summary>
    Public ReadOnly Property ViewName() As String
        Get
            Return cSelectViewLookUp.Text
        End Get
    End Property


    Private Sub cWhereClause_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cWhereClause.LostFocus
        FilterControl1.FilterString = cWhereClause.Text
    End Sub

    Private Sub cFilterString_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cFilterString.LostFocus
        FilterControl2.FilterString = cFilterString.Text
    End Sub

    ''' <summary>
    ''' Calls sstp_Database_GetBaseTables for the chosen view and lists each TableName in the
    ''' dropdown. The text is always cleared, and a failed call leaves the list empty.
    ''' </summary>
    Private Sub SetUniqueTableList()

        Dim lGetBaseTablesCall As Global.Braletix.Common.Data.afProcedureCall
        Dim lTable As DataTable = Nothing

        Try

            lGetBaseTablesCall = New Global.Braletix.Common.Data.afProcedureCall("sstp_Database_GetBaseTables")
            lGetBaseTablesCall.Parameters.Add("ViewName", cSelectViewLookUp.EditValue)

            lTable = Global.Braletix.Common.Data.afAccessLayer.ExecProcedure(lGetBaseTablesCall).Tables(0)
        Catch ex As Exception

        End Try

        cUniqueTableName2.Properties.Items.Clear()
        cUniqueTableName2.Text = ""

        If lTable IsNot Nothing Then

            For Each lRow As DataRow In lTable.Rows()
                cUniqueTableName2.Properties.Items.Add(lRow("TableName").ToString())
            Next

        End If

    End Sub
    ''' <summary>
    ''' Gives the focused row the next free sort position. Index 6 is SortOrder, since the four
    ''' queried columns, Select and SortType come first; if other rows hold 1 and 3, the focused row
    ''' gets 4.
    ''' </summary>
    Private Sub cFieldsGridColSortType_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cFieldsGridColSortType.EditValueChanged

        Dim lNewIndex As Integer = 1
        Dim lCounter As Integer = 0

        For Each lDataRowView As DataRowView In GridView1.DataSource

            If Not IsDBNull(lDataRowView(6)) AndAlso lDataRowView(6) >= lNewIndex AndAlso Not GridView1.FocusedRowHandle = lCounter Then
                lNewIndex = lDataRowView(6) + 1
            End If
            lCounter = lCounter + 1
        Next

        ' A non-empty direction assigns the position, and an empty one clears it.
        If CType(sender, DevExpress.XtraEditors.ComboBoxEdit).EditValue <> "" Then
            GridView1.SetRowCellValue(GridView1.FocusedRowHandle, Me.colSortOrder, lNewIndex)
        Else
            GridView1.SetRowCellValue(GridView1.FocusedRowHandle, Me.colSortOrder, Nothing)
        End If

    End Sub

End Class
End Namespace
