Imports System.Data.SqlClient
Imports System.Security.Principal
Imports System.Text
Imports System.Text.RegularExpressions
Imports Braletix.Common.Data
Imports Braletix.Common.Data.Columns
Imports Braletix.Common.Data.Utils

''' <summary>
''' The server side of every data call: runs it against SQL Server and returns the result as a
''' surrogate. A new instance serves each call (locally through afRemotingLoader, or as a
''' remoting object), so nothing is kept between calls; each call opens and closes its own
''' connection. Values always go as parameters and names are quoted.
''' </summary>
Public Class afRemoteSqlAccessLayer
    Inherits MarshalByRefObject

#Region " Reading "

    ''' <summary>
    ''' Reads with the record source's own MaxRecords, so the default of -1 adds no TOP.
    ''' </summary>
    Public Function SqlGetData(ByVal RecordSource As afRecordSource, ByVal ConnectionString As String) As DataTableSurrogate
        Return New DataTableSurrogate(GetTable(RecordSource, ConnectionString, RecordSource.MaxRecords))
    End Function

    ''' <summary>
    ''' ExecuteScalar gives the first column of the first row, or Nothing when the query returns no
    ''' rows.
    ''' </summary>
    Public Function SqlGetDataScalar(ByVal RecordSource As afRecordSource, ByVal ConnectionString As String) As Object
        Using lConnection = OpenConnection(ConnectionString), lCommand = lConnection.CreateCommand()
            lCommand.CommandText = BuildSelect(RecordSource, lCommand, RecordSource.MaxRecords)
            Return lCommand.ExecuteScalar()
        End Using
    End Function

    ''' <summary>
    ''' Counts the whole view; neither the where clause nor a filter applies here.
    ''' </summary>
    Public Function SqlGetRecordCount(ByVal ViewName As String, ByVal ConnectionString As String) As Integer
        Using lConnection = OpenConnection(ConnectionString), lCommand = lConnection.CreateCommand()
            lCommand.CommandText = "SELECT COUNT(*) FROM " & QuoteName(ViewName)
            Return CInt(lCommand.ExecuteScalar())
        End Using
    End Function

    ''' <summary>
    ''' A limit of 0 becomes TOP (0), so the table has the select's columns and types but no rows.
    ''' </summary>
    Public Function SqlGetRecordSourceSchema(ByVal RecordSource As afRecordSource, ByVal ConnectionString As String) As DataTableSurrogate
        Return New DataTableSurrogate(GetTable(RecordSource, ConnectionString, 0))
    End Function

    Public Function SqlGetSchema(ByVal ConnectionString As String, ByVal ViewName As String) As DataTableSurrogate
        Using lConnection = OpenConnection(ConnectionString), lCommand = lConnection.CreateCommand()
            ' WHERE 1=0 returns no rows, but the adapter still builds every column of the view.
            lCommand.CommandText = "SELECT * FROM " & QuoteName(ViewName) & " WHERE 1=0"
            Return New DataTableSurrogate(Fill(lCommand, ViewName))
        End Using
    End Function

    Public Function SqlGetReportData(ByVal ReportRecordSources As afReportRecordSourceCollection, ByVal RSID As String, ByVal ConnectionString As String) As DataTableSurrogate
        ' Only the matching source is read; the other sources in the collection are ignored.
        Dim lRecordSource = ReportRecordSources.Find(Function(rs) String.Equals(rs.ID, RSID, StringComparison.OrdinalIgnoreCase))
        If lRecordSource Is Nothing Then Throw New ArgumentException("Report record source not found: " & RSID)
        Return SqlGetData(lRecordSource, ConnectionString)
    End Function

#End Region

#Region " Writing "

    Public Function SqlAddData(ByVal RecordSource As String, ByVal InsertFields As List(Of KeyValuePair(Of String, Object)), ByVal ConnectionString As String, ByVal ColumnsToRetrieve As afSelectColumnCollection, ByVal UniqueViewName As String) As DataTableSurrogate
        ' When there are no fields, nothing is inserted and Nothing is returned.
        If InsertFields Is Nothing Then Return Nothing
        Dim lPrimKey As Object = Nothing
        Dim lColumns As New List(Of String), lValues As New List(Of String)
        Using lConnection = OpenConnection(ConnectionString), lCommand = lConnection.CreateCommand()
            For Each lField In InsertFields
                ' The PrimKey field is recognised in any case and kept, so the new row can be read
                ' back by it.
                If String.Equals(lField.Key, "PrimKey", StringComparison.OrdinalIgnoreCase) Then lPrimKey = lField.Value
                lColumns.Add(QuoteName(lField.Key))
                lValues.Add(AddParameter(lCommand, "p", lField.Value))
            Next
            ' The key is made here when the caller gives none, so the new row can be read back.
            If lPrimKey Is Nothing OrElse IsDBNull(lPrimKey) Then
                lPrimKey = Guid.NewGuid()
                lColumns.Add("[PrimKey]")
                lValues.Add(AddParameter(lCommand, "p", lPrimKey))
            End If
            ' For example, fields Name and Qty with no key give "INSERT INTO [V] ([Name], [Qty],
            ' [PrimKey]) VALUES (@p0, @p1, @p2)". The row goes to UniqueViewName when one is
            ' given, but ReadRow always reads it back from RecordSource.
            lCommand.CommandText = "INSERT INTO " & QuoteName(If(String.IsNullOrEmpty(UniqueViewName), RecordSource, UniqueViewName)) &
                " (" & String.Join(", ", lColumns) & ") VALUES (" & String.Join(", ", lValues) & ")"
            lCommand.ExecuteNonQuery()
            ' Reads on the same open connection. ReadRow returns Nothing when ColumnsToRetrieve is
            ' Nothing.
            Return ReadRow(lConnection, RecordSource, ColumnsToRetrieve, lPrimKey)
        End Using
    End Function

    Public Function SqlPutData(ByVal RecordSource As String, ByVal SetFields As List(Of KeyValuePair(Of String, Object)), ByVal PrimKey As String, ByVal TimeStamp As String, ByVal ConnectionString As String, ByVal ColumnsToRetrieve As afSelectColumnCollection, ByVal UniqueViewName As String) As DataTableSurrogate
        Using lConnection = OpenConnection(ConnectionString), lCommand = lConnection.CreateCommand()
            Dim lSet As New List(Of String)
            For Each lField In SetFields
                ' Parameter names follow the command's parameter count. Two fields give @p0 and
                ' @p1, and the key after them becomes @k2.
                lSet.Add(QuoteName(lField.Key) & " = " & AddParameter(lCommand, "p", lField.Value))
            Next
            Dim lSql = "UPDATE " & QuoteName(If(String.IsNullOrEmpty(UniqueViewName), RecordSource, UniqueViewName)) &
                " SET " & String.Join(", ", lSet) & " WHERE [PrimKey] = " & AddParameter(lCommand, "k", New Guid(PrimKey))
            ' The optimistic check applies only when a TimeStamp is given. The value is passed as
            ' text.
            If Not String.IsNullOrEmpty(TimeStamp) Then lSql &= " AND [TimeStamp] = " & AddParameter(lCommand, "ts", TimeStamp)
            lCommand.CommandText = lSql
            ' Without a TimeStamp, zero updated rows is not an error, and ReadRow then returns an
            ' empty table.
            If lCommand.ExecuteNonQuery() = 0 AndAlso Not String.IsNullOrEmpty(TimeStamp) Then
                Throw New DBConcurrencyException("The record was changed by another user.")
            End If
            Return ReadRow(lConnection, RecordSource, ColumnsToRetrieve, New Guid(PrimKey))
        End Using
    End Function

    Public Function SqlDelData(ByVal RecordSource As String, ByVal PrimKey As Guid, ByVal ConnectionString As String) As Integer
        Using lConnection = OpenConnection(ConnectionString), lCommand = lConnection.CreateCommand()
            lCommand.CommandText = "DELETE FROM " & QuoteName(RecordSource) & " WHERE [PrimKey] = " & AddParameter(lCommand, "k", PrimKey)
            ' Returns the number of rows deleted, which is 0 when the key is not found.
            Return lCommand.ExecuteNonQuery()
        End Using
    End Function

    ''' <summary>Deletes by filter; a key passed as text (row("PrimKey").ToString) deletes that row.</summary>
    Public Function SqlDelData(ByVal RecordSource As String, ByVal Filter As String, ByVal ConnectionString As String) As Integer
        Dim lPrimKey As Guid
        ' A filter that is just a key in text form is sent to the key overload as a parameter.
        If Guid.TryParse(Filter, lPrimKey) Then Return SqlDelData(RecordSource, lPrimKey, ConnectionString)
        Using lConnection = OpenConnection(ConnectionString), lCommand = lConnection.CreateCommand()
            ' Any other filter first goes through ValidFilter, which runs CriteriaValidator and
            ' rewrites its date literals.
            lCommand.CommandText = "DELETE FROM " & QuoteName(RecordSource) & " WHERE " & ValidFilter(Filter)
            Return lCommand.ExecuteNonQuery()
        End Using
    End Function

    ''' <summary>Copies the rows into the table and returns them as the record source reads them.</summary>
    Public Function SqlBulkCopy(ByVal Data As DataTableSurrogate, ByVal DestinationTableName As String, ByVal ConnectionString As String, ByVal afRecordSource As afRecordSource, ByVal Timeout As Integer) As DataTableSurrogate
        ' BulkCopy changes this table by adding PrimKey values where they are missing, and returns
        ' the keys in row order.
        Dim lTable = Data.ConvertToDataTable()
        Using lConnection = OpenConnection(ConnectionString)
            Dim lKeys = BulkCopy(lConnection, lTable, DestinationTableName, Timeout)
            Dim lResult As DataTable = Nothing
            ' The keys go as parameters, a batch at a time.
            For lStart = 0 To lKeys.Count - 1 Step 500
                Using lCommand = lConnection.CreateCommand()
                    ' A copy of the caller's record source, cleared of its where clause, filter
                    ' and limit, so that only the key condition picks the rows. The caller's
                    ' object stays unchanged.
                    Dim lRecordSource As New afRecordSource(afRecordSource) With {.WhereClause = Nothing, .FilterString = Nothing, .MaxRecords = -1}
                    ' Cleared because any master-child keys would otherwise be ANDed into every
                    ' batch.
                    lRecordSource.MasterChildCriteria.Clear()
                    ' Each batch uses a fresh command, so the names restart at @k0.
                    Dim lNames = lKeys.Skip(lStart).Take(500).Select(Function(k) AddParameter(lCommand, "k", k)).ToArray()
                    lCommand.CommandText = BuildSelect(lRecordSource, lCommand, -1, "[PrimKey] IN (" & String.Join(", ", lNames) & ")")
                    Dim lPart = Fill(lCommand, lRecordSource.ViewName)
                    ' The first batch becomes the result table, and Merge adds the rows of the
                    ' later batches to it.
                    If lResult Is Nothing Then lResult = lPart Else lResult.Merge(lPart)
                End Using
            Next
            ' With no input rows the loop never runs, so Nothing is returned.
            Return If(lResult Is Nothing, Nothing, New DataTableSurrogate(lResult))
        End Using
    End Function

    Public Sub SqlBulkInsert(ByVal Data As DataTableSurrogate, ByVal DestinationTableName As String, ByVal ConnectionString As String, ByVal Timeout As Integer)
        Using lConnection = OpenConnection(ConnectionString)
            ' The same copy without reading the rows back.
            BulkCopy(lConnection, Data.ConvertToDataTable(), DestinationTableName, Timeout)
        End Using
    End Sub

#End Region

#Region " Procedures "

    Public Function SqlExecProcedure(ByVal ProcedureCall As afProcedureCall, ByVal ConnectionString As String) As DataSetSurrogate
        Using lConnection = OpenConnection(ConnectionString)
            ' If ExecProcedure throws, Commit is skipped, and disposing the connection rolls back
            ' the open transaction.
            Dim lTransaction = If(ProcedureCall.UseTransaction, lConnection.BeginTransaction(), Nothing)
            Dim lDataSet As New DataSet
            ExecProcedure(lConnection, lTransaction, ProcedureCall, lDataSet)
            If lTransaction IsNot Nothing Then lTransaction.Commit()
            Return New DataSetSurrogate(lDataSet)
        End Using
    End Function

    ''' <summary>Runs the calls in one transaction; every result set is appended in order.</summary>
    Public Function SqlExecProcedures(ByVal ConnectionString As String, ByVal ParamArray ProcedureCalls() As afProcedureCall) As DataSetSurrogate
        Using lConnection = OpenConnection(ConnectionString)
            ' One transaction covers every call, whatever each call's UseTransaction says. A
            ' failure in any call skips the Commit.
            Dim lTransaction = lConnection.BeginTransaction()
            Dim lDataSet As New DataSet
            For Each lCall In ProcedureCalls
                ExecProcedure(lConnection, lTransaction, lCall, lDataSet)
            Next
            lTransaction.Commit()
            Return New DataSetSurrogate(lDataSet)
        End Using
    End Function

    Public Sub SqlChangePassword(ByVal ConnectionString As String, ByVal Password As String)
        ' SqlClient changes the password of the login named in the connection string; no
        ' connection of this class is involved.
        SqlConnection.ChangePassword(ConnectionString, Password)
    End Sub

    Public Sub SqlTestConnection(ByVal ConnectionString As String)
        ' Opening is the test itself: a failure comes out of OpenConnection as an exception, and a
        ' success is closed at once.
        OpenConnection(ConnectionString).Dispose()
    End Sub

    ''' <summary>This class caches nothing itself; the pooled connections are what is cached.</summary>
    Public Sub ClearCache()
        ' Clears the pools of every connection string in the process, not just one.
        SqlConnection.ClearAllPools()
    End Sub

#End Region

#Region " Helpers "

    ''' <summary>
    ''' Returns an open connection that the caller must dispose; each caller here does so with
    ''' Using.
    ''' </summary>
    Friend Shared Function OpenConnection(ByVal pConnectionString As String) As SqlConnection
        Dim lBuilder As New SqlConnectionStringBuilder(pConnectionString)
        Dim lContext As WindowsImpersonationContext = Nothing
        ' A domain account given with integrated security is logged on and impersonated while
        ' the connection opens (Windows only).
        If lBuilder.IntegratedSecurity AndAlso lBuilder.UserID.Contains("\") Then lContext = Impersonation.ImpersonateDomainUser(pConnectionString)
        ' The impersonation only has to last through Open. Undo in Finally restores the thread's
        ' identity whether Open succeeds or throws.
        Try
            Dim lConnection As New SqlConnection(pConnectionString)
            lConnection.Open()
            Return lConnection
        Finally
            If lContext IsNot Nothing Then lContext.Undo()
        End Try
    End Function

    Friend Shared Function QuoteName(ByVal pName As String) As String
        ' Brackets each dot-separated part after trimming its own brackets, and doubles any "]"
        ' inside. For example, "dbo.[My View]" becomes "[dbo].[My View]".
        Return String.Join(".", pName.Split("."c).Select(Function(p) "[" & p.Trim("["c, "]"c).Replace("]", "]]") & "]"))
    End Function

    Private Shared Function AddParameter(ByVal pCommand As SqlCommand, ByVal pPrefix As String, ByVal pValue As Object) As String
        ' The name uses the current parameter count, so it is unique within one command across
        ' prefixes. After two parameters, the prefix "k" gives "@k2".
        Dim lName = "@" & pPrefix & pCommand.Parameters.Count
        ' Nothing is sent as DBNull.Value.
        pCommand.Parameters.AddWithValue(lName, If(pValue, DBNull.Value))
        Return lName
    End Function

    ''' <summary>A user filter, checked as CriteriaValidator requires, with #yyyy-mm-dd# dates as text.</summary>
    Private Shared Function ValidFilter(ByVal pFilter As String) As String
        Call New CriteriaValidator().Validate(pFilter)
        ' Only #dddd-dd-dd# literals are turned into quoted text; any other form is left as
        ' written.
        Return Regex.Replace(pFilter, "\#([0-9]{4}-[0-9]{2}-[0-9]{2})\#", "'$1'")
    End Function

    ''' <summary>
    ''' The SELECT of a record source: its columns under their aliases (all when none; PrimKey too unless excluded,
    ''' distinct or aggregated), TOP for a limit of 0 or more, the where clause, the user's
    ''' filter and the master-child keys, GROUP BY and ORDER BY.
    ''' </summary>
    Private Shared Function BuildSelect(ByVal pRecordSource As afRecordSource, ByVal pCommand As SqlCommand, ByVal pMaxRecords As Integer, Optional ByVal pExtraCondition As String = Nothing) As String
        ' The parameters that the returned text refers to are added to pCommand, so the text and
        ' the command must be used together.
        Dim lSql As New StringBuilder("SELECT ")
        If pRecordSource.DistinctRows Then lSql.Append("DISTINCT ")
        ' Any value below 0 adds no TOP, and 0 returns no rows.
        If pMaxRecords >= 0 Then lSql.Append("TOP (" & pMaxRecords & ") ")

        Dim lColumns = pRecordSource.SelectColumns
        ' The select counts as aggregated when any column has an aggregate or any group column is
        ' given.
        Dim lAggregated = lColumns.Items.Any(Function(c) c.Aggregate > 0) OrElse pRecordSource.GroupByColumns.Count > 0
        If lColumns.Count = 0 Then
            lSql.Append("*")
        Else
            Dim lList As New List(Of String)
            For Each lColumn As afSelectColumn In lColumns
                Dim lAs = " AS " & QuoteName(If(String.IsNullOrEmpty(lColumn.FieldAlias), lColumn.Name, lColumn.FieldAlias))
                If lColumn.Aggregate > 0 Then
                    ' The name of the Aggregates enum member becomes the SQL function, and the
                    ' alias is always written, falling back to the column name.
                    lList.Add(CType(lColumn.Aggregate, Aggregates).ToString() & "(" & QuoteName(lColumn.Name) & ")" & lAs)
                Else
                    lList.Add(QuoteName(lColumn.Name) & If(String.IsNullOrEmpty(lColumn.FieldAlias), "", lAs))
                End If
            Next
            ' Adds PrimKey so each row carries its key. It is left out when the select is distinct
            ' or aggregated, because an extra key column would change the distinct rows or the
            ' grouping.
            If Not lColumns.ExcludePrimKey AndAlso Not pRecordSource.DistinctRows AndAlso Not lAggregated AndAlso Not lColumns.Contains("PrimKey") Then lList.Add("[PrimKey]")
            lSql.Append(String.Join(", ", lList))
        End If
        lSql.Append(" FROM " & QuoteName(pRecordSource.ViewName))

        Dim lWhere As New List(Of String)
        If Not String.IsNullOrEmpty(pRecordSource.WhereClause) Then
            Call New SimpleCriteriaValidator().Validate(pRecordSource.WhereClause)
            lWhere.Add("(" & pRecordSource.WhereClause & ")")
        End If
        ' The user's filter is validated more strictly than the where clause; see ValidFilter.
        If Not String.IsNullOrEmpty(pRecordSource.FilterString) Then lWhere.Add("(" & ValidFilter(pRecordSource.FilterString) & ")")
        For Each lCriteria In pRecordSource.MasterChildCriteria
            ' Each key becomes a parameter, for example "[C] = @mc0" when no parameter came before
            ' it.
            lWhere.Add(QuoteName(lCriteria.Key) & " = " & AddParameter(pCommand, "mc", lCriteria.Value))
        Next
        ' Added as written; callers build it from parameters they have already added.
        If pExtraCondition IsNot Nothing Then lWhere.Add(pExtraCondition)
        ' Every condition is ANDed. Where "A=1", filter "B=2" and key C give "WHERE (A=1) AND
        ' (B=2) AND [C] = @mc0".
        If lWhere.Count > 0 Then lSql.Append(" WHERE " & String.Join(" AND ", lWhere))

        If lAggregated Then
            ' Joins the group columns with every non-aggregated select column by name, not by
            ' alias, and drops duplicates ignoring case.
            Dim lGroupBy = pRecordSource.GroupByColumns.Select(Function(c) c.Name).
                Union(lColumns.Items.Where(Function(c) c.Aggregate = 0).Select(Function(c) c.Name), StringComparer.OrdinalIgnoreCase).ToList()
            ' When every column is an aggregate and no group columns are given, no GROUP BY is
            ' written.
            If lGroupBy.Count > 0 Then lSql.Append(" GROUP BY " & String.Join(", ", lGroupBy.Select(AddressOf QuoteName)))
        End If
        If pRecordSource.OrderByColumns.Count > 0 Then
            ' Desc gives DESC; every other direction gives ASC.
            lSql.Append(" ORDER BY " & String.Join(", ", pRecordSource.OrderByColumns.Select(Function(c) QuoteName(c.Name) & If(c.Direction = eDescAsc.Desc, " DESC", " ASC"))))
        End If
        Return lSql.ToString()
    End Function

    Private Shared Function GetTable(ByVal pRecordSource As afRecordSource, ByVal pConnectionString As String, ByVal pMaxRecords As Integer) As DataTable
        Using lConnection = OpenConnection(pConnectionString), lCommand = lConnection.CreateCommand()
            lCommand.CommandText = BuildSelect(pRecordSource, lCommand, pMaxRecords)
            ' Naming the table after the view means the surrogate carries that name.
            Return Fill(lCommand, pRecordSource.ViewName)
        End Using
    End Function

    Private Shared Function Fill(ByVal pCommand As SqlCommand, ByVal pTableName As String) As DataTable
        Dim lTable As New DataTable(pTableName)
        Using lAdapter As New SqlDataAdapter(pCommand)
            ' The connection is already open, so the adapter leaves it open after Fill.
            lAdapter.Fill(lTable)
        End Using
        Return lTable
    End Function

    ''' <summary>The saved row as the view shows it, with the columns asked for.</summary>
    Private Shared Function ReadRow(ByVal pConnection As SqlConnection, ByVal pRecordSource As String, ByVal pColumns As afSelectColumnCollection, ByVal pPrimKey As Object) As DataTableSurrogate
        ' Nothing is returned when there is no view or no columns were asked for.
        If pRecordSource Is Nothing OrElse pColumns Is Nothing Then Return Nothing
        Using lCommand = pConnection.CreateCommand()
            ' Only the columns and the view are set; the new record source keeps its defaults,
            ' with no limit, filter or criteria.
            Dim lRecordSource As New afRecordSource(pRecordSource) With {.SelectColumns = pColumns}
            ' The key parameter is added while the arguments are evaluated, before BuildSelect
            ' runs, so it is named @k0.
            lCommand.CommandText = BuildSelect(lRecordSource, lCommand, -1, "[PrimKey] = " & AddParameter(lCommand, "k", pPrimKey))
            Return New DataTableSurrogate(Fill(lCommand, pRecordSource))
        End Using
    End Function

    ''' <summary>
    ''' Bulk-copies the columns that the destination has, giving each row a PrimKey when it has
    ''' none; returns the keys.
    ''' </summary>
    Private Shared Function BulkCopy(ByVal pConnection As SqlConnection, ByVal pTable As DataTable, ByVal pDestination As String, ByVal pTimeout As Integer) As List(Of Guid)
        ' Adds a PrimKey column to the caller's table when it has none.
        If Not pTable.Columns.Contains("PrimKey") Then pTable.Columns.Add("PrimKey", GetType(Guid))
        Dim lKeys As New List(Of Guid)
        For Each lRow As DataRow In pTable.Rows
            If IsDBNull(lRow("PrimKey")) Then lRow("PrimKey") = Guid.NewGuid()
            ' Goes through ToString, so keys stored either as Guid or as text both parse.
            lKeys.Add(New Guid(lRow("PrimKey").ToString()))
        Next
        Dim lTarget As DataTable
        Using lCommand = pConnection.CreateCommand()
            ' Returns no rows and serves only to learn the destination's column names.
            lCommand.CommandText = "SELECT * FROM " & QuoteName(pDestination) & " WHERE 1=0"
            lTarget = Fill(lCommand, pDestination)
        End Using
        Using lBulkCopy As New SqlBulkCopy(pConnection)
            lBulkCopy.DestinationTableName = QuoteName(pDestination)
            lBulkCopy.BulkCopyTimeout = pTimeout
            For Each lColumn As DataColumn In pTable.Columns
                ' The name lookup ignores case, and the mapping uses the destination's own
                ' spelling. Columns the destination lacks are not copied.
                If lTarget.Columns.Contains(lColumn.ColumnName) Then lBulkCopy.ColumnMappings.Add(lColumn.ColumnName, lTarget.Columns(lColumn.ColumnName).ColumnName)
            Next
            lBulkCopy.WriteToServer(pTable)
        End Using
        Return lKeys
    End Function

    Private Shared Sub ExecProcedure(ByVal pConnection As SqlConnection, ByVal pTransaction As SqlTransaction, ByVal pCall As afProcedureCall, ByVal pDataSet As DataSet)
        ' The transaction may be Nothing, and the command then runs outside any transaction.
        Using lCommand As New SqlCommand(pCall.ProcedureName, pConnection, pTransaction)
            lCommand.CommandType = CommandType.StoredProcedure
            ' A timeout of 0 or less keeps the command's default.
            If pCall.Timeout > 0 Then lCommand.CommandTimeout = pCall.Timeout
            For Each lParameter As afProcedureParameter In pCall.Parameters
                Dim lSqlParameter = lCommand.Parameters.AddWithValue("@" & lParameter.Name, If(lParameter.Value, DBNull.Value))
                ' An explicit type replaces the one SqlClient inferred from the value.
                If lParameter.SqlDbType.HasValue Then lSqlParameter.SqlDbType = lParameter.SqlDbType.Value
                ' Keys are passed as text; Mono's SqlClient does not turn text into a uniqueidentifier.
                If lSqlParameter.SqlDbType = SqlDbType.UniqueIdentifier AndAlso TypeOf lSqlParameter.Value Is String Then lSqlParameter.Value = New Guid(CStr(lSqlParameter.Value))
                ' A size is set only when it is greater than 0.
                If lParameter.Size > 0 Then lSqlParameter.Size = lParameter.Size
            Next
            Dim lResults As New DataSet
            Using lAdapter As New SqlDataAdapter(lCommand)
                ' Fill creates one table per result set, so a procedure that returns no result
                ' sets adds nothing.
                lAdapter.Fill(lResults)
            End Using
            ' Appended after the tables of earlier calls, named Table, Table1, ... in order.
            Do While lResults.Tables.Count > 0
                Dim lTable = lResults.Tables(0)
                ' A DataTable can belong to only one DataSet, so it must be removed here before
                ' Add.
                lResults.Tables.Remove(lTable)
                ' For example, a first call with two result sets gives "Table" and "Table1", and a
                ' second call with one gives "Table2".
                lTable.TableName = "Table" & If(pDataSet.Tables.Count = 0, "", CStr(pDataSet.Tables.Count))
                pDataSet.Tables.Add(lTable)
            Loop
        End Using
    End Sub

#End Region

End Class
