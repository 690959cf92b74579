Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.Serialization
Imports Braletix.Common.Data.Columns

Namespace Global.Braletix.Common.Data

    ''' <summary>
    ''' What a data call reads: a view, its columns, the developer's where clause, the user's
    ''' filter, the order, grouping and row limit. It crosses remoting and is stored as XML.
    ''' </summary>
    <Serializable()>
    Public Class afRecordSource

        ''' <summary>
        ''' Used as the FROM target and as the name of the result DataTable. QuoteName brackets each
        ''' dot-separated part, so "dbo.View" becomes "[dbo].[View]".
        ''' </summary>
        Public Property ViewName As String
        Public Property UniqueTable As String
        ''' <summary>
        ''' When this is empty, BuildSelect writes SELECT *. A column's FieldAlias, when set,
        ''' becomes the result column name.
        ''' </summary>
        Public Property SelectColumns As New afSelectColumnCollection
        Public Property OrderByColumns As New afOrderByColumnCollection
        ''' <summary>
        ''' Any entry here makes BuildSelect group. The GROUP BY also takes every select column that
        ''' has no aggregate.
        ''' </summary>
        Public Property GroupByColumns As New List(Of afGroupByColumn)
        ''' <summary>
        ''' BuildSelect checks this with SimpleCriteriaValidator and inserts it as text in
        ''' parentheses, ANDed with the filter and the master-child keys.
        ''' </summary>
        Public Property WhereClause As String
        ''' <summary>-1 (the default) reads every row; 0 takes the session's limit in afAccessLayer.GetData.</summary>
        Public Property MaxRecords As Integer = -1
        ''' <summary>
        ''' Adds DISTINCT and stops the automatic PrimKey column, both in BuildSelect and in
        ''' GenerateEmptyDataTableFromSelectColumns.
        ''' </summary>
        Public Property DistinctRows As Boolean
        Public Property IgnoreDesignTimeMaxRecords As Boolean
        Public Property InitMode As Boolean
        Public Property DisableAutoLoad As Boolean
        Public Property IsFilterChanging As Boolean
        <XmlIgnore()>
        Public Property MasterChildCriteria As New List(Of KeyValuePair(Of String, Object))

        ''' <summary>
        ''' Backing field, so the setter can compare the old and new value. The copy constructor
        ''' writes it directly, so no FilterChanged is raised during construction.
        ''' </summary>
        Private gFilterString As String
        Public Property FilterString As String
            Get
                Return gFilterString
            End Get
            Set(value As String)
                ' An ordinal comparison in which Nothing and "" count as different, so changing
                ' Nothing to "" still raises FilterChanged.
                Dim lChanged = Not String.Equals(gFilterString, value)
                gFilterString = value
                ' Raised after the new value is stored, so a handler that reads FilterString sees
                ' the new text.
                If lChanged Then RaiseEvent FilterChanged(Me, New afRecordSourceFilterEventArgs(value))
            End Set
        End Property

        ' The handlers are controls, so they must not travel with the record source.
        <NonSerialized()>
        Private gFilterChanged As EventHandler(Of afRecordSourceFilterEventArgs)
        ''' <summary>
        ''' A custom event keeps its delegate in an explicit field that can carry NonSerialized.
        ''' Because of that, Clone's BinaryFormatter skips the handlers.
        ''' </summary>
        Public Custom Event FilterChanged As EventHandler(Of afRecordSourceFilterEventArgs)
            AddHandler(value As EventHandler(Of afRecordSourceFilterEventArgs))
                ' Combining with a Nothing list simply yields the new handler, so the first
                ' AddHandler needs no special case.
                gFilterChanged = CType([Delegate].Combine(gFilterChanged, value), EventHandler(Of afRecordSourceFilterEventArgs))
            End AddHandler
            RemoveHandler(value As EventHandler(Of afRecordSourceFilterEventArgs))
                gFilterChanged = CType([Delegate].Remove(gFilterChanged, value), EventHandler(Of afRecordSourceFilterEventArgs))
            End RemoveHandler
            RaiseEvent(sender As Object, e As afRecordSourceFilterEventArgs)
                ' Invoke calls every handler in the order the handlers were added.
                If gFilterChanged IsNot Nothing Then gFilterChanged.Invoke(sender, e)
            End RaiseEvent
        End Event

        Public Sub New()
        End Sub

        Public Sub New(ByVal pViewName As String)
            ViewName = pViewName
        End Sub

        ''' <summary>A copy of another record source, without its event handlers.</summary>
        Public Sub New(ByVal pRecordSource As afRecordSource)
            ' Copying through Clone means the new instance shares no lists with the source. The
            ' clone's lists are then taken over as they are.
            Dim lCopy = pRecordSource.Clone()
            ViewName = lCopy.ViewName
            UniqueTable = lCopy.UniqueTable
            SelectColumns = lCopy.SelectColumns
            OrderByColumns = lCopy.OrderByColumns
            GroupByColumns = lCopy.GroupByColumns
            WhereClause = lCopy.WhereClause
            gFilterString = lCopy.FilterString
            MaxRecords = lCopy.MaxRecords
            DistinctRows = lCopy.DistinctRows
            IgnoreDesignTimeMaxRecords = lCopy.IgnoreDesignTimeMaxRecords
            InitMode = lCopy.InitMode
            DisableAutoLoad = lCopy.DisableAutoLoad
            IsFilterChanging = lCopy.IsFilterChanging
            MasterChildCriteria = lCopy.MasterChildCriteria
        End Sub

        ''' <summary>
        ''' Makes a deep copy by a binary round trip, so every object reachable from here must be
        ''' serializable or Serialize throws. The runtime type is kept, so cloning an
        ''' afReportRecordSource yields an afReportRecordSource.
        ''' </summary>
        Public Function Clone() As afRecordSource
            Dim lFormatter As New BinaryFormatter
            Using lStream As New MemoryStream
                lFormatter.Serialize(lStream, Me)
                ' The stream is rewound so that Deserialize reads from the first byte that was
                ' written.
                lStream.Position = 0
                Return DirectCast(lFormatter.Deserialize(lStream), afRecordSource)
            End Using
        End Function

        ''' <summary>
        ''' Shared across all instances and threads, hence the SyncLock. It is keyed by runtime
        ''' type, so each subclass gets its own serializer.
        ''' </summary>
        Private Shared ReadOnly gXmlSerializers As New Dictionary(Of Type, XmlSerializer)
        Public Function ToXML() As String
            Using lWriter As New StringWriter
                ' A serializer made with extra types is not cached by the framework, so one is kept per type.
                Dim lSerializer As XmlSerializer = Nothing
                SyncLock gXmlSerializers
                    If Not gXmlSerializers.TryGetValue(Me.GetType(), lSerializer) Then
                        ' The extra type lets String() values be written where a member is typed
                        ' as Object.
                        lSerializer = New XmlSerializer(Me.GetType(), New Type() {GetType(String())})
                        gXmlSerializers.Add(Me.GetType(), lSerializer)
                    End If
                End SyncLock
                ' Serialization runs outside the lock; only the cache lookup and insert are
                ' guarded.
                lSerializer.Serialize(lWriter, Me)
                Return lWriter.ToString()
            End Using
        End Function

        ''' <summary>A table with one column per select column, typed from its DbType.</summary>
        Public Function GenerateEmptyDataTableFromSelectColumns() As DataTable
            Dim lTable As New DataTable(ViewName)
            For Each lColumn As afSelectColumn In SelectColumns
                ' The alias wins over the name. A second column with the same name or alias is
                ' skipped, so Columns.Add never throws DuplicateNameException.
                Dim lName = If(String.IsNullOrEmpty(lColumn.FieldAlias), lColumn.Name, lColumn.FieldAlias)
                If Not lTable.Columns.Contains(lName) Then
                    lTable.Columns.Add(lName, Utils.SQLHelper.GetTypeFromDbType(lColumn.DataType))
                End If
            Next
            ' Adds the Guid PrimKey column that BuildSelect also appends when neither
            ' ExcludePrimKey nor DistinctRows is set.
            If Not SelectColumns.ExcludePrimKey AndAlso Not DistinctRows AndAlso Not lTable.Columns.Contains("PrimKey") Then
                lTable.Columns.Add("PrimKey", GetType(Guid))
            End If
            Return lTable
        End Function

        ''' <summary>
        ''' Multi-line text for diagnostics. An empty where clause, filter or order is left out,
        ''' while MaxRecords is always printed.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim lText As New Text.StringBuilder
            lText.AppendLine("ViewName: " & ViewName)
            lText.AppendLine("SelectColumns: " & SelectColumns.ToString())
            If Not String.IsNullOrEmpty(WhereClause) Then lText.AppendLine("WhereClause: " & WhereClause)
            If Not String.IsNullOrEmpty(FilterString) Then lText.AppendLine("FilterString: " & FilterString)
            If OrderByColumns.Count > 0 Then lText.AppendLine("OrderBy: " & OrderByColumns.ToString())
            For Each lCriteria In MasterChildCriteria
                lText.AppendLine("MasterChild: " & lCriteria.Key & " = " & Convert.ToString(lCriteria.Value))
            Next
            lText.AppendLine("MaxRecords: " & MaxRecords)
            Return lText.ToString()
        End Function

    End Class

    ''' <summary>
    ''' Carries the new FilterString value, which may be Nothing.
    ''' </summary>
    Public Class afRecordSourceFilterEventArgs
        Inherits EventArgs

        Public Property Filter As String

        Public Sub New(ByVal pFilter As String)
            Filter = pFilter
        End Sub
    End Class

End Namespace
