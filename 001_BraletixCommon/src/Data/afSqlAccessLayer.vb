Imports System.Data.SqlClient
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Reflection
Imports System.Diagnostics

Imports Braletix.Common.Data.Columns
Imports Braletix.Common.Data.Utils
Imports System.Web.HttpContext
Imports System.Web.HttpApplication


Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Http
Imports System.Runtime.Serialization.Formatters


Namespace Data
''' <summary>
''' Static gateway for all database work. Each public entry point traces "begin", calls
''' InitializeRemoting, records debug info, then calls the loader from GetLoader inside a Try.
''' Failures pass through VelrevanException and the returned exception is rethrown. A transport
''' surrogate coming back is converted into a DataTable or DataSet, a Nothing surrogate gives
''' Nothing, and the method traces "end". Overloads without a connection string pass the
''' ConnectionString property.
''' </summary>
<Serializable()> _
Public Class afSqlAccessLayer

    ''' <summary>
    ''' Snapshot of one data call, built by AddDebugInfo, kept in DebugQueue and passed to the
    ''' Execute event.
    ''' </summary>
    Public Class DebugInfo
        Public Property StartTime As DateTime
        Public Property LoginName As String
        Public Property FunctionName As String
        Public Property Text As String
    End Class

    ''' <summary>
    ''' Tells VelrevanException which kind of operation failed. Only AddData, PutData, DelData and
    ''' BulkInsert trigger the foreign-key constraint lookup; BulkCopy, GetData, Procedure and Other
    ''' do not.
    ''' </summary>
    Private Enum SQLAction
        GetData
        AddData
        PutData
        DelData
        BulkCopy
        BulkInsert
        Procedure
        Other
    End Enum

    ''' <summary>
    ''' Process-wide connection string. It is the value the getter returns when no HTTP context
    ''' exists.
    ''' </summary>
    Private Shared gConnectionString As String = Nothing
    ''' <summary>
    ''' Inside a web request the connection string is stored per session, so each user session can
    ''' point at its own database. Outside a request one shared value serves every caller.
    ''' </summary>
    Public Shared Property ConnectionString() As String
        Get
            ' When a request is present the shared field is ignored, so a session that never set
            ' the value gets Nothing, because CStr(Nothing) is Nothing, even if another caller set
            ' gConnectionString.
            If (Current IsNot Nothing) Then
                Return CStr(HttpContext.Current.Session("afSqlAccessLayer_ConnectionString"))
            Else
                Return gConnectionString
            End If
        End Get
        Set(value As String)
            ' The setter writes the session slot when there is a request and always updates the
            ' shared field, so later non-web callers see the last value assigned anywhere.
            If (Current IsNot Nothing) Then
                HttpContext.Current.Session("afSqlAccessLayer_ConnectionString") = value
            End If
            gConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' Switches between an in-process loader and a remote proxy. It must be set before the first
    ''' data call, because InitializeRemoting sets up the channel only once, when CurrentChannel is
    ''' still Nothing.
    ''' </summary>
    Public Shared IsRemotingEnabled As Boolean = False

    ''' <summary>
    ''' Pass-through to UserSession.Service, so the host lives with the session service rather than
    ''' in this class.
    ''' </summary>
    Public Shared Property RemotingHost() As String
        Get
            Return UserSession.Service.RemotingHost
        End Get
        Set(value As String)
            UserSession.Service.RemotingHost = value
        End Set
    End Property

    Private Shared ReadOnly Property RemotingUrl() As String
        Get
            Return RemotingHost + "afRemotingLoader.rem"
        End Get
    End Property

    ''' <summary>
    ''' Holds the HTTP channel once remoting is initialised. Its being non-Nothing is what stops
    ''' InitializeRemoting from running again.
    ''' </summary>
    Private Shared gCurrentChannel As System.Runtime.Remoting.Channels.IChannel

    Private Shared Property CurrentChannel() As System.Runtime.Remoting.Channels.IChannel
        Get
            Return gCurrentChannel
        End Get
        Set(value As System.Runtime.Remoting.Channels.IChannel)
            gCurrentChannel = value
        End Set
    End Property

    ''' <summary>
    ''' Builds and registers a client/server HTTP remoting channel the first time it is needed in
    ''' remoting mode. In local mode it does nothing, and every entry point can call it freely.
    ''' </summary>
    Private Shared Sub InitializeRemoting()
        If IsRemotingEnabled AndAlso CurrentChannel Is Nothing Then

            Dim RemotingChannelName As String = "VelrevanRemoteAssemblyLoaderChannel"
            Dim Properties As IDictionary = New Hashtable()
            Properties("name") = RemotingChannelName
            ' At most 25 simultaneous HTTP connections to the remote host. useDefaultCredentials
            ' sends the process's Windows credentials with each request.
            Properties("clientConnectionLimit") = 25
            Properties("useDefaultCredentials") = True

            Dim ServerFormatter As BinaryServerFormatterSinkProvider = New Channels.BinaryServerFormatterSinkProvider()
            ' Low filter level limits which types the server-side binary formatter will
            ' deserialize.
            ServerFormatter.TypeFilterLevel = TypeFilterLevel.Low
            Dim ClientFormatter As BinaryClientFormatterSinkProvider = New Channels.BinaryClientFormatterSinkProvider()
            ' Chains the response-closing sink after the client binary formatter, so every
            ' outgoing call passes through it.
            ClientFormatter.Next = New Global.Braletix.Common.Remoting.afResponseClosingSinkProvider()

            Dim CustomHttpChannel As HttpChannel = New HttpChannel(Properties, ClientFormatter, ServerFormatter)

            ' Register Channel
            If ChannelServices.GetChannel(RemotingChannelName) Is Nothing Then
                ' Not secured: Mono's HTTP channel cannot be (setting IsSecured throws).
                ChannelServices.RegisterChannel(CustomHttpChannel, False)
            End If

            ' Set even when a channel with this name was already registered, so later calls skip
            ' initialisation.
            CurrentChannel = CustomHttpChannel
            TraceInfo(System.Reflection.MethodBase.GetCurrentMethod(), "afRemotingLoader Initialized")
        End If
    End Sub

    ''' <summary>
    ''' In remoting mode Activator.GetObject returns a transparent proxy for the URL, and no network
    ''' traffic happens until a method is called. Otherwise a fresh local loader is created on every
    ''' call.
    ''' </summary>
    Private Shared Function GetLoader() As RemotingLoader.afRemotingLoader
        If (IsRemotingEnabled = True) Then
            Return CType(Activator.GetObject(GetType(RemotingLoader.afRemotingLoader), RemotingUrl), RemotingLoader.afRemotingLoader)
        Else
            Return New RemotingLoader.afRemotingLoader
        End If
    End Function


#Region " Entry points for data access procedures "


    ''' <summary>
    ''' Inserts one record using the session or shared connection string.
    ''' </summary>
    Public Shared Function SqlAddData(ByVal RecordSource As String, ByVal InsertFields As System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, Object)), ByVal ColmnsToRetrieve As afSelectColumnCollection, ByVal UniqueViewName As String) As DataTable
        Return SqlAddData(RecordSource, InsertFields, ColmnsToRetrieve, UniqueViewName, ConnectionString)
    End Function

    ''' <summary>
    ''' Sends the insert to the loader and returns the columns named in ColmnsToRetrieve, presumably
    ''' the stored row, as a DataTable. UniqueViewName is what an error message reports as the
    ''' object.
    ''' </summary>
    Public Shared Function SqlAddData(ByVal RecordSource As String, ByVal InsertFields As System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, Object)), ByVal ColmnsToRetrieve As afSelectColumnCollection, ByVal UniqueViewName As String, ByVal pConnectionString As String) As DataTable
        TraceInfo(System.Reflection.MethodBase.GetCurrentMethod(), "begin", RecordSource)
        ' A Nothing field list returns Nothing at once, with no trace end, remoting set-up or
        ' debug entry. SqlPutData throws in the same situation.
        If InsertFields Is Nothing Then
            Return Nothing
        End If

        InitializeRemoting()

        AddDebugInfo(DebugInfoEnum.AddData, RecordSource, InsertFields, ColmnsToRetrieve, UniqueViewName)

        Dim Results As DataTableSurrogate
        Try
            Dim Loader As RemotingLoader.afRemotingLoader = GetLoader()
            Results = Loader.SqlAddData(RecordSource, InsertFields, pConnectionString, ColmnsToRetrieve, UniqueViewName)
        Catch ex As Exception
            Throw VelrevanException(ex, SQLAction.AddData, UniqueViewName)
        End Try

        Dim DS As DataSet = Nothing
        Dim Data As DataTable = Nothing
        If Results IsNot Nothing Then
            ' Only this method copies the converted table, so the caller gets a table detached
            ' from whatever ConvertToDataTable returned.
            Data = Results.ConvertToDataTable.Copy()
        End If
        TraceInfo(System.Reflection.MethodBase.GetCurrentMethod(), "end", RecordSource)
        Return Data
    End Function

    ''' <summary>
    ''' Filter-based delete using the default connection string. It forwards to the three-argument
    ''' SqlDelData overload, which takes a filter string.
    ''' </summary>
    Public Shared Function SqlDelDataFilter(ByVal RecordSource As String, ByVal Filter As String) As Integer
        Return SqlDelData(RecordSource, Filter, ConnectionString)
    End Function

    Public Shared Function SqlDelData(ByVal RecordSource As String, ByVal PrimKey As Guid) As Integer
        Return SqlDelData(RecordSource, PrimKey, ConnectionString)
    End Function

    ''' <summary>
    ''' Deletes by primary key Guid and returns the integer the loader reports, typically an
    ''' affected-row count.
    ''' </summary>
    Public Shared Function SqlDelData(ByVal RecordSource As String, ByVal PrimKey As Guid, ByVal pConnectionString As String) As Integer
        TraceInfo(System.Reflection.MethodBase.GetCurrentMethod(), "begin", RecordSource)
        InitializeRemoting()

        AddDebugInfo(DebugInfoEnum.DelData, RecordSource, PrimKey)

        Dim RetVal As Integer
        Try
            Dim Loader As RemotingLoader.afRemotingLoader = GetLoader()
            RetVal = Loader.SqlDelData(RecordSource, PrimKey, pConnectionString)
        Catch ex As Exception
            Throw VelrevanException(ex, SQLAction.DelData, RecordSource)
        End Try
        TraceInfo(System.Reflection.MethodBase.GetCurrentMethod(), "end", RecordSource)
        Return RetVal
    End Function


    ''' <summary>
    ''' Deletes the rows matching a filter string. The filter is passed to the loader as is.
    ''' </summary>
    Public Shared Function SqlDelData(ByVal RecordSource As String, ByVal Filter As String, ByVal pConnectionString As String) As Integer
        TraceInfo(System.Reflection.MethodBase.GetCurrentMethod(), "begin", RecordSource)
        InitializeRemoting()

        AddDebugInfo(DebugInfoEnum.DelData, RecordSource, Filter)

        Dim RetVal As Integer
        Try
            Dim Loader As RemotingLoader.afRemotingLoader = GetLoader()
            RetVal = Loader.SqlDelData(RecordSource, Filter, pConnectionString)
        Catch ex As Exception
            Throw VelrevanException(ex, SQLAction.DelData, RecordSource)
        End Try
        TraceInfo(System.Reflection.MethodBase.GetCurrentMethod(), "end", RecordSource)
        Return RetVal
    End Function


    ''' <summary>
    ''' Bulk insert with the default connection string; the argument order differs from the full
    ''' overload, where the connection string comes before Timeout.
    ''' </summary>
    Public Shared Sub SqlBulkInsert(ByVal Data As System.Data.DataTable, ByVal DestinationTableName As String, ByVal Timeout As Integer)
        SqlBulkInsert(Data, DestinationTableName, ConnectionString, Timeout)
    End Sub


    ''' <summary>
    ''' Pushes a whole DataTable into DestinationTableName and returns nothing. Timeout is passed
    ''' straight to the loader.
    ''' </summary>
    Public Shared Sub SqlBulkInsert(ByVal Data As System.Data.DataTable, ByVal DestinationTableName As String, ByVal pConnectionString As String, ByVal Timeout As Integer)
        TraceInfo(System.Reflection.MethodBase.GetCurrentMethod(), "begin", DestinationTableName)
        InitializeRemoting()

        AddDebugInfo(DebugInfoEnum.BulkCopy, Data, DestinationTableName)

        ' DataTable is wrapped in a surrogate for transport, both across remoting and in local
        ' mode.
        Dim DTSurrogate As New DataTableSurrogate(Data)
        Try
            Dim Loader As RemotingLoader.afRemotingLoader = GetLoader()
            Loader.SqlBulkInsert(DTSurrogate, DestinationTableName, pConnectionString, Timeout)
        Catch ex As Exception
            ' Reported as BulkInsert so that a foreign-key violation is looked up with action "I".
            Throw VelrevanException(ex, SQLAction.BulkInsert, DestinationTableName)
        End Try
        TraceInfo(System.Reflection.MethodBase.GetCurrentMethod(), "end", DestinationTableName)
        Dim Dt As DataTable = Nothing
    End Sub

    ''' <summary>
    ''' Bulk copy with the default connection string; afRecordSource is forwarded unchanged.
    ''' </summary>
    Public Shared Function SqlBulkCopy(ByVal Data As System.Data.DataTable, ByVal DestinationTableName As String, ByVal afRecordSource As afRecordSource, ByVal Timeout As Integer) As DataTable
        Return SqlBulkCopy(Data, DestinationTableName, ConnectionString, afRecordSource, Timeout)
    End Function

    ''' <summary>
    ''' Like SqlBulkInsert, but it also passes a record source and returns a result table from the
    ''' loader, which may be Nothing.
    ''' </summary>
    Public Shared Function SqlBulkCopy(ByVal Data As System.Data.DataTable, ByVal DestinationTableName As String, ByVal pConnectionString As String, ByVal afRecordSource As afRecordSource, ByVal Timeout As Integer) As DataTable
        TraceInfo(System.Reflection.MethodBase.GetCurrentMethod(), "begin", DestinationTableName)
        InitializeRemoting()
        AddDebugInfo(DebugInfoEnum.BulkCopy, Data, DestinationTableName, afRecordSource)

        Dim Results As DataTableSurrogate
        Dim DTSurrogate As New DataTableSurrogate(Data)
        Try
            Dim Loader As RemotingLoader.afRemotingLoader = GetLoader()
            Results = Loader.SqlBulkCopy(DTSurrogate, DestinationTableName, pConnectionString, afRecordSource, Timeout)
        Catch ex As Exception
            ' BulkCopy is not in VelrevanException's constraint-lookup lists, so a foreign-key
            ' error here comes back without the looked-up constraint text.
            Throw VelrevanException(ex, SQLAction.BulkCopy, DestinationTableName)
        End Try
        TraceInfo(System.Reflection.MethodBase.GetCurrentMethod(), "end", DestinationTableName)

        Dim Dt As DataTable = Nothing
        If Results IsNot Nothing Then
            Dt = Results.ConvertToDataTable()
        End If
        Return Dt
    End Function

    Public Shared Function SqlExecProcedure(ByVal ProcedureCall As afProcedureCall) As DataSet
        Return SqlExecProcedure(ProcedureCall, ConnectionString)
    End Function

    ''' <summary>
    ''' Runs one stored procedure and returns every result set as a DataSet. ProcedureCall must not
    ''' be Nothing, because its name is read before the call.
    ''' </summary>
    Public Shared Function SqlExecProcedure(ByVal ProcedureCall As afProcedureCall, ByVal pConnectionString As String) As DataSet
        TraceInfo(System.Reflection.MethodBase.GetCurrentMethod(), "begin", ProcedureCall.ProcedureName)
        InitializeRemoting()

        AddDebugInfo(DebugInfoEnum.ExecProcedure, ProcedureCall)

        Dim DsSurrogate As DataSetSurrogate
        Try
            Dim Loader As RemotingLoader.afRemotingLoader = GetLoader()
            DsSurrogate = Loader.SqlExecProcedure(ProcedureCall, pConnectionString)
        Catch ex As Exception
            ' ProcedureName becomes DBObjectID in the developer error details.
            Throw VelrevanException(ex, SQLAction.Procedure, ProcedureCall.ProcedureName)
        End Try
        Dim DS As DataSet = Nothing
        If DsSurrogate IsNot Nothing Then
            DS = DsSurrogate.ConvertToDataSet()
        End If
        TraceInfo(System.Reflection.MethodBase.GetCurrentMethod(), "end", ProcedureCall.ProcedureName)
        Return DS
    End Function

    Public Shared Function SqlExecProcedures(ByVal ParamArray ProcedureCalls() As afProcedureCall) As DataSet
        Return SqlExecProcedures(ConnectionString, ProcedureCalls)
    End Function

    ''' <summary>
    ''' The connection string comes first because a ParamArray must be the last parameter. All calls
    ''' go to the loader in one request and come back as one DataSet.
    ''' </summary>
    Public Shared Function SqlExecProcedures(ByVal pConnectionString As String, ByVal ParamArray ProcedureCalls() As afProcedureCall) As DataSet
        ' Emits one "begin" trace per procedure, and the matching "end" traces are emitted after
        ' conversion in the same order.
        For ix As Integer = 0 To ProcedureCalls.Length - 1
            TraceInfo(System.Reflection.MethodBase.GetCurrentMethod(), "begin", ProcedureCalls(ix).ProcedureName)
        Next
        InitializeRemoting()

        AddDebugInfo(DebugInfoEnum.ExecProcedures, ProcedureCalls)

        Dim DsSurrogate As DataSetSurrogate
        Try
            Dim Loader As RemotingLoader.afRemotingLoader = GetLoader()
            DsSurrogate = Loader.SqlExecProcedures(pConnectionString, ProcedureCalls)
        Catch ex As Exception
            ' No single object is blamed, so DBObjectID shows empty in developer details.
            Throw VelrevanException(ex, SQLAction.Procedure, Nothing)
        End Try
        Dim DS As DataSet = Nothing
        If DsSurrogate IsNot Nothing Then
            DS = DsSurrogate.ConvertToDataSet()
        End If

        For ix As Integer = 0 To ProcedureCalls.Length - 1
            TraceInfo(System.Reflection.MethodBase.GetCurrentMethod(), "end", ProcedureCalls(ix).ProcedureName)
        Next
        Return DS
    End Function

    Public Shared Function SqlGetDataScalar(ByVal RecordSource As afRecordSource) As Object
        Return SqlGetDataScalar(RecordSource, ConnectionString)
    End Function

    ''' <summary>
    ''' Returns the single value the loader computes for the record source, as an untyped Object.
    ''' </summary>
    Public Shared Function SqlGetDataScalar(ByVal RecordSource As afRecordSource, ByVal pConnectionString As String) As Object
        TraceInfo(System.Reflection.MethodBase.GetCurrentMethod(), "begin", RecordSource.ViewName)
        InitializeRemoting()

        AddDebugInfo(DebugInfoEnum.GetDataScalar, RecordSource)
        Dim RetVal As Object
        Try
            Dim Loader As RemotingLoader.afRemotingLoader = GetLoader()
            RetVal = Loader.SqlGetDataScalar(RecordSource, pConnectionString)
        Catch ex As Exception
            Throw VelrevanException(ex, SQLAction.GetData, RecordSource.ViewName)
        End Try

        TraceInfo(System.Reflection.MethodBase.GetCurrentMethod(), "end", RecordSource.ViewName)

        Return RetVal
    End Function

    Public Shared Function SqlGetRecordCount(ByVal ViewName As String) As Integer
        Return SqlGetRecordCount(ViewName, ConnectionString)
    End Function

    ''' <summary>
    ''' Debug info is logged as GetDataScalar, so its Text is the fixed placeholder rather than the
    ''' view name.
    ''' </summary>
    Public Shared Function SqlGetRecordCount(ByVal ViewName As String, ByVal pConnectionString As String) As Integer
        TraceInfo(System.Reflection.MethodBase.GetCurrentMethod(), "begin", ViewName)
        InitializeRemoting()

        AddDebugInfo(DebugInfoEnum.GetDataScalar, ViewName)
        Dim RetVal As Object
        Try
            Dim Loader As RemotingLoader.afRemotingLoader = GetLoader()
            RetVal = Loader.SqlGetRecordCount(ViewName, pConnectionString)
        Catch ex As Exception
            Throw VelrevanException(ex, SQLAction.GetData, ViewName)
        End Try

        TraceInfo(System.Reflection.MethodBase.GetCurrentMethod(), "end", ViewName)

        ' CInt converts the Object result; a Nothing result becomes 0, while a non-numeric value
        ' throws outside the Try.
        Return CInt(RetVal)
    End Function

    Public Shared Function SqlGetData(ByVal RecordSource As afRecordSource) As DataTable
        Return SqlGetData(RecordSource, ConnectionString)
    End Function

    ''' <summary>
    ''' Main read path: the record source describes the view and query. Its ToString becomes the
    ''' debug Text, because GetData is one of the two DebugInfoEnum cases with real text.
    ''' </summary>
    Public Shared Function SqlGetData(ByVal RecordSource As afRecordSource, ByVal pConnectionString As String) As DataTable
        TraceInfo(System.Reflection.MethodBase.GetCurrentMethod(), "begin", RecordSource.ViewName)
        InitializeRemoting()

        AddDebugInfo(DebugInfoEnum.GetData, RecordSource)

        Dim DtSurrogate As DataTableSurrogate
        Try
            Dim Loader As RemotingLoader.afRemotingLoader = GetLoader()
            DtSurrogate = Loader.SqlGetData(RecordSource, pConnectionString)
        Catch ex As Exception
            Throw VelrevanException(ex, SQLAction.GetData, RecordSource.ViewName)
        End Try
        Dim DS As DataSet = Nothing
        Dim Data As DataTable = Nothing
        ' A Nothing surrogate means the loader returned no table, and the caller then receives
        ' Nothing rather than an empty table.
        If DtSurrogate IsNot Nothing Then
            Data = DtSurrogate.ConvertToDataTable()
        End If
        TraceInfo(System.Reflection.MethodBase.GetCurrentMethod(), "end", RecordSource.ViewName)
        Return Data
    End Function

    Public Shared Function SqlGetReportData(ByVal pReportRecordSources As afReportRecordSourceCollection, ByVal pRSID As String) As DataTable
        Return SqlGetReportData(pReportRecordSources, pRSID, ConnectionString)
    End Function

    ''' <summary>
    ''' Fetches the table for one report record source, chosen by pRSID from the collection; pRSID
    ''' is traced but not passed as DBObjectID on error.
    ''' </summary>
    Public Shared Function SqlGetReportData(ByVal pReportRecordSources As afReportRecordSourceCollection, ByVal pRSID As String, ByVal pConnectionString As String) As DataTable
        TraceInfo(System.Reflection.MethodBase.GetCurrentMethod(), "begin", pRSID)
        InitializeRemoting()

        AddDebugInfo(DebugInfoEnum.GetReportData, pReportRecordSources, pRSID)

        Dim DtSurrogate As DataTableSurrogate
        Try
            Dim Loader As RemotingLoader.afRemotingLoader = GetLoader()
            DtSurrogate = Loader.SqlGetReportData(pReportRecordSources, pRSID, pConnectionString)
        Catch ex As Exception
            Throw VelrevanException(ex, SQLAction.GetData, Nothing)
        End Try
        Dim Data As DataTable = Nothing
        If DtSurrogate IsNot Nothing Then
            Data = DtSurrogate.ConvertToDataTable()
        End If
        TraceInfo(System.Reflection.MethodBase.GetCurrentMethod(), "end", pRSID)
        Return Data
    End Function

    Public Shared Function SqlGetRecordSourceSchema(ByVal RecordSource As afRecordSource) As DataTable
        Return SqlGetRecordSourceSchema(RecordSource, ConnectionString)
    End Function


    ''' <summary>
    ''' Returns schema information for the record source's view; no debug info is recorded for this
    ''' call.
    ''' </summary>
    Public Shared Function SqlGetRecordSourceSchema(ByVal RecordSource As afRecordSource, ByVal pConnectionString As String) As DataTable
        TraceInfo(System.Reflection.MethodBase.GetCurrentMethod(), "begin", RecordSource.ViewName)

        InitializeRemoting()

        Dim DtSurrogate As DataTableSurrogate
        Try
            Dim Loader As RemotingLoader.afRemotingLoader = GetLoader()
            DtSurrogate = Loader.SqlGetRecordSourceSchema(RecordSource, pConnectionString)


        Catch ex As Exception
            Throw VelrevanException(ex, SQLAction.GetData, RecordSource.ViewName)
        End Try
        Dim Data As DataTable = Nothing
        If DtSurrogate IsNot Nothing Then
            Data = DtSurrogate.ConvertToDataTable()
        End If
        TraceInfo(System.Reflection.MethodBase.GetCurrentMethod(), "end", RecordSource.ViewName)
        Return Data
    End Function

    Public Shared Function SqlGetSchema(ByVal ViewName As String) As DataTable
        Return SqlGetSchema(ViewName, ConnectionString)
    End Function


    ''' <summary>
    ''' Schema lookup by view name with no trace or debug entry. The loader takes the connection
    ''' string first and the view name second, the reverse of this method.
    ''' </summary>
    Public Shared Function SqlGetSchema(ByVal ViewName As String, ByVal pConnectionString As String) As DataTable
        InitializeRemoting()

        Dim DtSurrogate As DataTableSurrogate
        Try
            Dim Loader As RemotingLoader.afRemotingLoader = GetLoader()
            DtSurrogate = Loader.SqlGetSchema(pConnectionString, ViewName)

        Catch ex As Exception
            Throw VelrevanException(ex, SQLAction.GetData, ViewName)
        End Try
        Dim DS As DataSet = Nothing
        Dim Data As DataTable = Nothing
        If DtSurrogate IsNot Nothing Then
            Data = DtSurrogate.ConvertToDataTable()
        End If
        Return Data
    End Function


    Public Shared Function SqlPutData(ByVal RecordSource As String, ByVal SetFields As System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, Object)), ByVal PrimKey As String, ByVal TimeStamp As String, ByVal ColumnsToRetrieve As afSelectColumnCollection, ByVal UniqueViewName As String) As DataTable
        Return SqlPutData(RecordSource, SetFields, PrimKey, TimeStamp, ColumnsToRetrieve, UniqueViewName, ConnectionString)
    End Function

    ''' <summary>
    ''' Updates one record identified by PrimKey. TimeStamp is forwarded to the loader, presumably
    ''' for a concurrency check, and the result table holds the requested columns.
    ''' </summary>
    Public Shared Function SqlPutData(ByVal RecordSource As String, ByVal SetFields As System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, Object)), ByVal PrimKey As String, ByVal TimeStamp As String, ByVal ColumnsToRetrieve As afSelectColumnCollection, ByVal UniqueViewName As String, ByVal pConnectionString As String) As DataTable
        TraceInfo(System.Reflection.MethodBase.GetCurrentMethod(), "begin", RecordSource)
        ' Both checks run before remoting set-up, so invalid input never reaches the loader or the
        ' debug queue.
        If SetFields Is Nothing Then
            Throw New Exception("No update fields defined")
        End If
        If String.IsNullOrEmpty(PrimKey) Then
            Throw New Exception("PrimKey not specified!")
        End If

        InitializeRemoting()

        AddDebugInfo(DebugInfoEnum.PutData, RecordSource, SetFields, PrimKey, ColumnsToRetrieve, UniqueViewName)

        Dim Results As DataTableSurrogate
        Try
            Dim Loader As RemotingLoader.afRemotingLoader = GetLoader()
            Results = Loader.SqlPutData(RecordSource, SetFields, PrimKey, TimeStamp, pConnectionString, ColumnsToRetrieve, UniqueViewName)

        Catch ex As Exception
            Throw VelrevanException(ex, SQLAction.PutData, UniqueViewName)
        End Try

        Dim DS As DataSet = Nothing
        Dim Data As DataTable = Nothing
        If Results IsNot Nothing Then
            Data = Results.ConvertToDataTable()
        End If
        TraceInfo(System.Reflection.MethodBase.GetCurrentMethod(), "end", RecordSource)
        Return Data
    End Function

    Public Shared Sub SqlChangePassword(ByVal pPassword As String)
        SqlChangePassword(pPassword, ConnectionString)
    End Sub


    ''' <summary>
    ''' Changes the password for the login behind the connection string. The debug entry records
    ''' only a placeholder Text for this call.
    ''' </summary>
    Public Shared Sub SqlChangePassword(ByVal pPassword As String, ByVal pConnectionString As String)
        InitializeRemoting()

        AddDebugInfo(DebugInfoEnum.ChangePassword, pPassword)
        Try
            Dim Loader As RemotingLoader.afRemotingLoader = GetLoader()
            ' The loader expects the connection string before the password, the reverse of this
            ' method's parameters.
            Loader.SqlChangePassword(pConnectionString, pPassword)
        Catch ex As Exception
            Throw VelrevanException(ex, SQLAction.Other, Nothing)
        End Try
    End Sub

    Public Shared Sub SqlTestConnection()
        SqlTestConnection(ConnectionString)
    End Sub

    ''' <summary>
    ''' Asks the loader to open the given connection; success is silent, and any failure arrives as
    ''' an exception after VelrevanException processing.
    ''' </summary>
    Public Shared Sub SqlTestConnection(ByVal pConnectionString As String)
        InitializeRemoting()
        Try
            Dim Loader As RemotingLoader.afRemotingLoader = GetLoader()
            Loader.SqlTestConnection(pConnectionString)
        Catch ex As Exception
            Throw VelrevanException(ex, SQLAction.Other, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the loader's cache; in remoting mode this is the server-side loader's cache, not this
    ''' process's.
    ''' </summary>
    Public Shared Sub ClearCache()
        InitializeRemoting()
        Try
            Dim Loader As RemotingLoader.afRemotingLoader = GetLoader()
            Loader.ClearCache()
        Catch ex As Exception
            Throw VelrevanException(ex, SQLAction.Other, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Writes one activity-log row through the insert procedure. It always uses the
    ''' ConnectionString property and calls the loader directly, so no separate ExecProcedure trace
    ''' or debug entry is produced for the insert.
    ''' </summary>
    Public Shared Sub SqlLogActivity(ByVal Action As String, ByVal ModuleName As String, ByVal Group As String,
                                     ByVal ObjectName As String, ByVal Path As String, ByVal QueryString As String,
                                     ByVal Value1 As String, ByVal Value2 As String, ByVal TimeElapsed As Decimal)
        InitializeRemoting()
        AddDebugInfo(DebugInfoEnum.LogActivity, Action, ModuleName, Group, ObjectName, Path, QueryString, Value1, Value2, TimeElapsed)
        Dim pc As afProcedureCall
        Dim ClientIP As String
        Dim ClientType As String
        Dim SessionID As String = String.Empty
        ' In a web request the client address and session ID come from the request. Otherwise
        ' SessionID stays empty and the machine's own address is used.
        If Current IsNot Nothing Then
            ClientIP = Current.Request.UserHostAddress
            SessionID = Current.Session.SessionID
            ClientType = "WebFramework3"
        Else
            ' Resolves the local host name twice and takes the last entry of its address list;
            ' with addresses A, B, C, the upper bound is 2 and C is used.
            ClientIP = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName()).AddressList(System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName()).AddressList.GetUpperBound(0)).ToString()
            ClientType = "Windows"
        End If
        ' The procedure parameters are filled positionally by name; UserSession.User must be set,
        ' or reading Username throws before the call.
        pc = New afProcedureCall("sstp_System_ActivityLog_Insert")
        pc.Parameters.Add("Login", UserSession.User.Username)
        pc.Parameters.Add("ClientType", ClientType)
        pc.Parameters.Add("ClientName", "Braletix.Common.Data")
        pc.Parameters.Add("ClientVersion", "3")
        pc.Parameters.Add("ClientIP", ClientIP)
        pc.Parameters.Add("Action", Action)
        pc.Parameters.Add("Module", ModuleName)
        pc.Parameters.Add("Group", Group)
        pc.Parameters.Add("Object", ObjectName)
        pc.Parameters.Add("Path", Path)
        pc.Parameters.Add("QueryString", QueryString)
        pc.Parameters.Add("Value1", Value1)
        pc.Parameters.Add("Value2", Value2)
        pc.Parameters.Add("SessionID", SessionID)
        pc.Parameters.Add("TimeElapsed", TimeElapsed)

        Try
            Dim Loader As RemotingLoader.afRemotingLoader = GetLoader()
            ' Errors from the log insert are translated like any other call and rethrown to the
            ' caller.
            Loader.SqlExecProcedure(pc, ConnectionString)
        Catch ex As Exception
            Throw VelrevanException(ex, SQLAction.Other, Nothing)
        End Try
    End Sub

#End Region

#Region "Trace info"

    ''' <summary>
    ''' Short form: the category defaults to "TypeName.MethodName" of the traced method.
    ''' </summary>
    Private Shared Sub TraceInfo(pMethod As MethodBase, pMessage As String)
        Dim Category As String = pMethod.DeclaringType.Name + "." + pMethod.Name
        TraceInfo(pMethod, Category, pMessage)
    End Sub

    ''' <summary>
    ''' Composes a label such as "afSqlAccessLayer.SqlGetData (begin)" from the method and category.
    ''' </summary>
    Private Shared Sub TraceInfo(pMethod As MethodBase, pCategory As String, pMessage As String)

        Dim TraceMessage As String = pMethod.DeclaringType.Name + "." + pMethod.Name + " (" + pCategory + ")"
    End Sub
#End Region

#Region "Generate VelreVan exceptions"
    ''' <summary>
    ''' Turns a failure into the exception callers rethrow. It reduces the chain to its innermost
    ''' exception, and only a SqlException gets the special treatment. For a SqlException, a
    ''' developer (or no user) first gets per-error details, then known error numbers add localized
    ''' text or side effects. If formatting itself fails, the innermost exception is returned.
    ''' </summary>
    Private Shared Function VelrevanException(ByVal ex As System.Exception, ByVal Action As SQLAction, ByVal DBObjectID As String) As System.Exception

        Try
            Dim SQLExceptionString As New StringBuilder

            ' Walks to the root cause, so a remoting or wrapper exception around a SqlException is
            ' still recognised.
            Do While Not ex.InnerException Is Nothing
                ex = ex.InnerException
            Loop

            If TypeOf ex Is SqlException Then
                Dim ex1 As SqlException
                ex1 = CType(ex, SqlException)
                Dim Count As Integer
                ' Detailed server diagnostics are shown only when there is no user or the user is
                ' a developer; other users see only the friendly text added below.
                If (UserSession.User Is Nothing OrElse UserSession.User.IsDeveloper) Then
                    For Count = 0 To ex1.Errors.Count - 1
                        SQLExceptionString.Append(String.Format("Index #{1}{0}Message: {2}{0}LineNumber: {3}{0}Source: {4}{0}Procedure: {5}{0}Severity Level: {6}{0}{0}", Environment.NewLine, Count.ToString(), ex1.Errors(Count).Message, ex1.Errors(Count).LineNumber, ex1.Errors(Count).Source, ex1.Errors(Count).Procedure, ex1.Errors(Count).Class))
                    Next
                    ' Appended after all errors, so DBObjectID appears once even when several SQL
                    ' errors are listed.
                    SQLExceptionString.AppendLine(String.Format("DBObjectID: {0}{1}", DBObjectID, Environment.NewLine))
                    SQLExceptionString.Append(Environment.NewLine)
                    SQLExceptionString.Append(Environment.NewLine)
                End If

                ' Over remoting Errors arrive empty: the server keeps the number in Data (afSqlErrorNumberSinkProvider).
                Select Case If(ex1.Errors.Count > 0, ex1.Number, CInt(ex1.Data("SqlErrorNumber")))
                    ' 515 is the SQL Server "cannot insert NULL" error. Splitting the message on
                    ' single quotes and taking index 1 extracts the first quoted name, for example
                    ' "Name" from "...into column 'Name', table ...".
                    Case 515
                        SQLExceptionString.Append(String.Format(Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afVelrevanException_ColumnNULLValueException), ex.Message.Split("'"c)(1)))
                        SQLExceptionString.AppendLine(Environment.NewLine)
                        Return New Exception(SQLExceptionString.ToString(), ex)
                    ' The constraint name is the first double-quoted token of the message, index 1
                    ' after splitting on the double quote.
                    Case 547                      'Foreign Key Violation
                        Dim Subaction As String = String.Empty
                        Dim ConstraintName As String = ex.Message.Split(""""c)(1)

                        ' Maps the operation to the action code the lookup procedure expects:
                        ' inserts and bulk inserts give "I", updates "U", deletes "D"; other
                        ' actions leave it empty.
                        Select Case Action
                            Case SQLAction.AddData, SQLAction.BulkInsert
                                Subaction = "I"
                            Case SQLAction.PutData
                                Subaction = "U"
                            Case SQLAction.DelData
                                Subaction = "D"
                        End Select

                        ' The friendly constraint text is looked up only for write operations.
                        Select Case Action
                            Case SQLAction.AddData, SQLAction.PutData, SQLAction.DelData, SQLAction.BulkInsert
                                Try
                                    Dim pc As New afProcedureCall("sstp_Database_GetConstraintError")
                                    pc.Parameters.Add("ConstraintName", ConstraintName)
                                    pc.Parameters.Add("Action", Subaction)
                                    ' Appends the first cell of the first result table. Any
                                    ' failure of the lookup, including an empty result, is
                                    ' swallowed, so the original error still comes back.
                                    SQLExceptionString.Append(afAccessLayer.ExecProcedure(pc).Tables(0).Rows(0)(0).ToString())
                                Catch
                                End Try
                        End Select

                        Dim ErrorString As String = SQLExceptionString.ToString().Trim
                        ' With nothing to add, the root exception itself is returned instead of a
                        ' wrapper.
                        If String.IsNullOrEmpty(ErrorString) Then
                            Return ex
                        Else
                            ErrorString = ErrorString + Environment.NewLine + Environment.NewLine
                            Return New Exception(ErrorString, ex)
                        End If
                    ' 2601 and 2627 are duplicate-key errors; the localized "already exists" text
                    ' always appears, after any developer details.
                    Case 2601, 2627
                        Dim ErrorString As String = SQLExceptionString.ToString().Trim
                        If String.IsNullOrEmpty(ErrorString) Then
                            ErrorString = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afVelrevanException_RecordAlreadyExists)
                        Else
                            ErrorString = ErrorString + Environment.NewLine + Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afVelrevanException_RecordAlreadyExists)
                        End If
                        Return New Exception(ErrorString, ex)
                    ' 18487 and 18488 are the password-expired or must-change login errors. The
                    ' flag is set on the current user and the exception is returned unwrapped;
                    ' UserSession.User must exist here.
                    Case 18487, 18488
                        Common.UserSession.User.PasswordExpired = True
                        Return ex
                    ' Any other SQL error number is returned unchanged, and the developer details
                    ' built above are discarded.
                    Case Else
                        Return ex
                End Select
            Else
                Return ex
            End If
        Catch exInside As Exception
            ' Returns the root exception when building the message fails, for example when a split
            ' finds no quote and indexing throws.
            Return ex
        End Try

        Return ex
    End Function
#End Region

    ''' <summary>
    ''' Names for the debug entries. The values run 0 to 10 in declaration order, which AddDebugInfo
    ''' relies on to turn a value back into its name.
    ''' </summary>
    Enum DebugInfoEnum
        AddData
        BulkCopy
        ChangePassword
        DelData
        ExecProcedure
        ExecProcedures
        GetData
        GetDataScalar
        GetReportData
        LogActivity
        PutData
    End Enum

    Public Delegate Sub ExecuteEventHandler(ByVal pDebugInfo As DebugInfo)

    ''' <summary>
    ''' Raised synchronously after each debug entry is queued, on the thread making the data call.
    ''' </summary>
    Public Shared Event Execute As ExecuteEventHandler

    ''' <summary>
    ''' Shared across all callers and threads and guarded by gDebugInfoQueueLock; it is created
    ''' lazily by DebugQueue.
    ''' </summary>
    Private Shared gDebugInfoQueue As Queue(Of DebugInfo)
    Private Shared ReadOnly gDebugInfoQueueLock As New Object()
    ''' <summary>
    ''' Every read trims the queue to 100 entries by dropping the oldest. AddDebugInfo reads it
    ''' before enqueuing, so the queue can hold 101 right after an add: 101 entries are trimmed to
    ''' 100, and the enqueue makes 101.
    ''' </summary>
    Public Shared ReadOnly Property DebugQueue() As Queue(Of DebugInfo)
        Get
            SyncLock gDebugInfoQueueLock
                If gDebugInfoQueue Is Nothing Then gDebugInfoQueue = New Queue(Of DebugInfo)
                Do While gDebugInfoQueue.Count > 100
                    gDebugInfoQueue.Dequeue()
                Loop
                Return gDebugInfoQueue
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' Records one debug entry per data call and notifies listeners. Exceptions while describing
    ''' the call are caught and end up in Text, and the entry is queued and raised in Finally
    ''' whatever happened.
    ''' </summary>
    Private Shared Sub AddDebugInfo(ByVal pFunctionType As DebugInfoEnum, ByVal ParamArray pArgs() As Object)
        ' only handle exceptions in here, so debug info can never fail calls instead of application...
        Dim pDebugInfo As New DebugInfo
        Try
            pDebugInfo.StartTime = DateTime.Now
            pDebugInfo.LoginName = UserSession.User.Username
            ' Indexes the sorted names array with the enum value, for example PutData = 10 gives
            ' names(10) = "PutData". This works only while the values stay contiguous from 0.
            pDebugInfo.FunctionName = [Enum].GetNames(GetType(DebugInfoEnum))(pFunctionType)

            ' Only ExecProcedure and GetData produce a real description via ToString; the other
            ' cases store fixed text.
            Select Case pFunctionType
                Case DebugInfoEnum.AddData
                    pDebugInfo.Text = "AddData Not implmemented!"
                Case DebugInfoEnum.BulkCopy
                    pDebugInfo.Text = "BulkCopy Not implmemented!"
                Case DebugInfoEnum.ChangePassword
                    pDebugInfo.Text = "ChangePassword Not implmemented!"
                Case DebugInfoEnum.DelData
                    pDebugInfo.Text = "DelData Not implmemented!"
                Case DebugInfoEnum.ExecProcedure
                    pDebugInfo.Text = CType(pArgs(0), afProcedureCall).ToString()
                Case DebugInfoEnum.ExecProcedures
                    pDebugInfo.Text = "ExecProcedures Not implmemented!"
                Case DebugInfoEnum.GetData
                    pDebugInfo.Text = CType(pArgs(0), afRecordSource).ToString()
                Case DebugInfoEnum.GetDataScalar
                    pDebugInfo.Text = "GetDataScalar Not implmemented!"
                Case DebugInfoEnum.GetReportData
                    pDebugInfo.Text = "GetReportData Not implmemented!"
                Case DebugInfoEnum.LogActivity
                    pDebugInfo.Text = "LogActivity Not implmemented!"
                Case DebugInfoEnum.PutData
                    pDebugInfo.Text = "PutData Not implmemented!"
                Case Else
                    pDebugInfo.Text = "(XXX) Not implmemented!"
            End Select
        Catch ex As Exception
            ' Fields set before the failure are kept. If UserSession.User is Nothing, StartTime is
            ' kept, LoginName stays empty and Text holds the error message.
            pDebugInfo.Text = "ERROR: " & ex.Message
        Finally
            ' The outer lock and the one inside DebugQueue are the same Monitor on one thread, so
            ' re-entering is allowed. Trimming and enqueuing happen as one step for other threads.
            SyncLock gDebugInfoQueueLock
                DebugQueue.Enqueue(pDebugInfo)
            End SyncLock
            RaiseEvent Execute(pDebugInfo)
        End Try
    End Sub

End Class
End Namespace
