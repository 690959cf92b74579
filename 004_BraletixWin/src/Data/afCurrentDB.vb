' Turns view names, column lists, filter and sort strings and stored-procedure parameter strings
' into afRecordSource or afProcedureCall objects and passes them to afAccessLayer, whose results
' are returned unchanged. Each overload that takes a built object skips the string parsing and
' calls afAccessLayer directly. The asynchronous procedure call hands its name and parameter text
' to an ExecuteAsyncWatch on a new thread and returns at once. No state is kept between calls.
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel


Imports Braletix.Common.Data

Namespace Data
Public Class afCurrentDB

#Region "Constructor(s)"

#End Region

#Region "Public Methods"

    <Description("Use this method to retrieve a single value from a view")> _
    Public Function GetValue(ByVal ViewName As String, ByVal SelectColumn As String, ByVal WhereClause As String) As Object
        Dim RS As New afRecordSource(ViewName)
        RS.SelectColumns.Add(SelectColumn)
        ' The primary key is excluded so that the scalar query is built from the one requested
        ' column.
        RS.SelectColumns.ExcludePrimKey = True
        RS.WhereClause = WhereClause
        Return afAccessLayer.GetDataScalar(RS)
    End Function


    <Description("Use this method to retrieve a single value from a view")> _
    Public Function GetValue(ByVal afRecordSource As afRecordSource) As Object
        Return afAccessLayer.GetDataScalar(afRecordSource)
    End Function

    <Description("Use this method to retrieve a datatable from the database")> _
     Public Function GetData(ByVal ViewName As String, ByVal SelectColumns As String, ByVal WhereClause As String, _
     ByVal OrderBy As String) As DataTable
        ' Passes a MaxRecords of 0 to the full overload.
        Return GetData(ViewName, SelectColumns, WhereClause, OrderBy, 0)
    End Function

    <Description("Use this method to retrieve a datatable from the database")> _
    Public Function GetData(ByVal ViewName As String, ByVal SelectColumns As String, ByVal WhereClause As String, _
    ByVal OrderBy As String, ByVal MaxRecords As Integer) As DataTable

        Dim RS As New afRecordSource(ViewName)

        'Set the SelectColumns
        For Each Columns As String In SelectColumns.Split(",")
            ' Each comma-separated entry is trimmed, so "Name, City" adds the columns "Name" and
            ' "City".
            RS.SelectColumns.Add(Columns.Trim)
        Next

        'If the OrderBy is not empty, add an ORDER BY clause
        If Not String.IsNullOrEmpty(OrderBy) Then
            For Each Columns As String In OrderBy.Split(",")
                ' "Name DESC" splits into "Name" and "DESC". The check below is case-sensitive, so
                ' "desc" or any other second word sorts ascending.
                Dim Column() As String = Columns.Trim.Split(" ")
                Dim Direction As Braletix.Common.Data.Utils.eDescAsc = Braletix.Common.Data.Utils.eDescAsc.asc

                'Is sort direction defined? 
                If Column.Length > 1 Then
                    If Column(1) = "DESC" Then
                        Direction = Braletix.Common.Data.Utils.eDescAsc.desc
                    Else
                        Direction = Braletix.Common.Data.Utils.eDescAsc.asc
                    End If
                End If
                RS.OrderByColumns.Add(Column(0), Direction)
            Next
        End If

        RS.WhereClause = WhereClause
        RS.MaxRecords = MaxRecords

        Return afAccessLayer.GetData(RS)

    End Function

    <Description("Use this method to retrieve a datatable from the database")> _
     Public Function GetData(ByVal afRecordSource As afRecordSource) As DataTable
        Return afAccessLayer.GetData(afRecordSource)
    End Function


    <Description("Use this method to execute a stored procedure")> _
    Public Function ExecuteProcedure(ByVal ProcedureName As String, ByVal Parameters As String) As DataSet

        Dim ProcedureCall As New afProcedureCall(ProcedureName)
        Dim Param As String
        ' Every space and "@" is removed from the whole string, inside values too. For example,
        ' "@Id = 5, @Name = 'Bob'" becomes "Id=5" and "Name='Bob'".
        For Each Param In Parameters.Replace(" ", "").Replace("@", "").Split(",")
            Dim Pair() As String = Param.Split("=")
            Dim Value As String = Pair(1)
            ' At most one leading and one trailing single quote are removed, so 'Bob' is passed as
            ' Bob.
            If Value.StartsWith("'") Then Value = Value.Remove(0, 1)
            If Value.EndsWith("'") Then Value = Value.Remove(Value.Length - 1, 1)
            ProcedureCall.Parameters.Add(Pair(0), Value)
        Next
        Return afAccessLayer.ExecProcedure(ProcedureCall)

    End Function

    <Description("Use this method to execute a stored procedure")> _
    Public Function ExecuteProcedure(ByVal afProcedureCall As afProcedureCall) As DataSet
        Return afAccessLayer.ExecProcedure(afProcedureCall)
    End Function

    <Description("Use this method to execute a stored procedure asynchronous. Subscribe to the ExecuteProcedureAsync_Completed event to be notified when the procedure has completed")> _
    Public Sub ExecuteProcedureAsync(ByVal ProcedureName As String, ByVal Parameters As String, ByVal CompletedHandler As Win.Data.Utils.ExecuteAsyncWatch.ExecuteAsync_Completed)
        ' The watcher keeps the completion handler. The call returns before the procedure runs, so
        ' results reach the caller only through that handler.
        Dim Watcher As New Win.Data.Utils.ExecuteAsyncWatch(CompletedHandler)
        Dim ExecuteThread As New Threading.Thread(AddressOf Watcher.DoWork)
        ' The argument passed to DoWork is a two-element string array: the procedure name, then
        ' the raw parameter text.
        ExecuteThread.Start(New String() {ProcedureName, Parameters})
    End Sub



#End Region

#Region "Private Methods"

#End Region
End Class
End Namespace
