' Exposes data operations as shared methods that forward through a set of shared delegates, which
' an init call binds to afSqlAccessLayer before authenticating the current user.
' InitAccessLayerSql or InitAccessLayerRemoteSql must run first. It picks the access method, sets
' the process proxy outside the web, binds every delegate, marks the layer initialized, then runs
' the authenticate procedure and copies its first row into UserSession.User. Most public wrappers
' check Initialized and then invoke their delegate, and GetData first adjusts the record source's
' row limit. The initialized, design-mode and row-limit flags live in the ASP.NET session during a
' web request and in shared fields otherwise, while the delegates are shared by the whole process.
Imports System.Data
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Data.SqlClient
Imports Braletix.Common.Data
Imports Braletix.Common.Data.Columns
Imports Braletix.Common.Utils
Imports System.Net
Imports System.Web

Namespace Data
Public Class afAccessLayer

    ''' <summary>
    ''' None is 0, WebService 1, SqlServer 2 and SqlRemoting 3; Sql and Remoting are aliases with
    ''' the same values, not separate methods.
    ''' </summary>
    Public Enum eAccessMethod
        None
        WebService
        SqlServer
        SqlRemoting
        Sql = SqlServer
        Remoting = SqlRemoting
    End Enum
    ''' <summary>
    ''' Converts the access method to and from its stored text form; the conversion is lossy,
    ''' because None turns into "SqlServer" and comes back as SqlServer.
    ''' </summary>
    Public Class AccessMethodHelper
        ''' <summary>
        ''' Aliases map like their targets, so Sql gives "SqlServer" and Remoting gives
        ''' "SqlRemoting"; None falls into the Else branch.
        ''' </summary>
        Public Function AccessMethodToString(ByVal pAccessMethod As eAccessMethod) As String
            Select Case pAccessMethod
                Case eAccessMethod.SqlRemoting
                    Return "SqlRemoting"
                Case eAccessMethod.WebService
                    Return "WebService"
                Case Else
                    Return "SqlServer"
            End Select
        End Function
        ''' <summary>
        ''' Only the exact texts "SqlRemoting" and "WebService" are recognised; any other string,
        ''' including Nothing, yields SqlServer.
        ''' </summary>
        Public Function AccessMethodFromString(ByVal pAccessMethod As String) As eAccessMethod
            Select Case pAccessMethod
                Case "SqlRemoting"
                    Return eAccessMethod.SqlRemoting
                Case "WebService"
                    Return eAccessMethod.WebService
                Case Else
                    Return eAccessMethod.SqlServer
            End Select
        End Function
    End Class

    ''' <summary>
    ''' Set by the init call to SqlServer or SqlRemoting and shared across all sessions in the
    ''' process, unlike the Initialized flag.
    ''' </summary>
    Public Shared AccessMethod As eAccessMethod = eAccessMethod.None
    ''' <summary>
    ''' Each delegate type below mirrors one afSqlAccessLayer method; its shared field stays Nothing
    ''' until an init call binds it, and the public wrapper of the same name invokes it.
    ''' </summary>
    Private Delegate Sub dlgTestConnection()
    Private Shared DoTestConnection As dlgTestConnection = Nothing
    Private Delegate Function dlgGetData(ByVal RecordSource As afRecordSource) As DataTable
    Private Shared DoGetData As dlgGetData = Nothing
    Private Delegate Function dlgGetReportData(ByVal ReportRecordSources As afReportRecordSourceCollection, ByVal pRSID As String) As DataTable
    Private Shared DoGetReportData As dlgGetReportData = Nothing
    Private Delegate Function dlgGetDataScalar(ByVal RecordSource As afRecordSource) As Object
    Private Shared DoGetDataScalar As dlgGetDataScalar = Nothing
    Private Delegate Function dlgGetRecordCount(ByVal ViewName As String) As Integer
    Private Shared DoGetRecordCount As dlgGetRecordCount = Nothing
    Private Delegate Function dlgPutData(ByVal RecordSource As String, ByVal SetFields As List(Of KeyValuePair(Of String, Object)), _
        ByVal PrimKey As String, ByVal TimeStamp As String, _
        ByVal ColumnstoRetrieve As afSelectColumnCollection, _
        ByVal UniqueViewName As String) As DataTable
    Private Shared DoPutData As dlgPutData = Nothing
    Private Delegate Function dlgAddData(ByVal RecordSource As String, ByVal InsertFields As List(Of KeyValuePair(Of String, Object)), _
                                         ByVal ColumnsToRetrieve As afSelectColumnCollection, _
                                         ByVal UniqueViewName As String) As DataTable
    Private Shared DoAddData As dlgAddData = Nothing
    Private Delegate Function dlgDelData(ByVal ViewName As String, ByVal PrimKey As System.Guid) As Integer
    Private Shared DoDelData As dlgDelData = Nothing
    Private Delegate Function dlgDelDataFilter(ByVal ViewName As String, ByVal Filter As String) As Integer
    Private Shared DoDelDataFilter As dlgDelDataFilter = Nothing
    Private Delegate Function dlgBulkCopy(ByVal Data As DataTable, ByVal DestinationTableName As String, ByVal afRecordSource As afRecordSource, ByVal Timeout As Integer) As DataTable
    Private Shared DoBulkCopy As dlgBulkCopy = Nothing
    Private Delegate Sub dlgBulkInsert(ByVal Data As DataTable, ByVal DestinationTableName As String, ByVal Timeout As Integer)
    Private Shared DoBulkInsert As dlgBulkInsert = Nothing
    Private Delegate Function dlgExecProcedure(ByVal ProcedureCall As afProcedureCall) As DataSet
    Private Shared DoExecProcedure As dlgExecProcedure = Nothing
    Private Delegate Function dlgExecProcedures(ByVal ProcedureCalls() As afProcedureCall) As DataSet
    Private Shared DoExecProcedures As dlgExecProcedures = Nothing
    Private Delegate Sub dlgClearCache()
    Private Shared DoClearCache As dlgClearCache = Nothing
    Private Delegate Function dlgGetSchema(ByVal ViewName As String) As Object
    Private Shared DoGetSchema As dlgGetSchema = Nothing
    Private Delegate Function dlgGetRecordSourceSchema(ByVal RecordSource As afRecordSource) As DataTable
    Private Shared DoGetRecordSourceSchema As dlgGetRecordSourceSchema = Nothing
    Private Delegate Sub dlgChangeSqlPassword(ByVal Password As String)
    Private Shared DoChangeSqlPassword As dlgChangeSqlPassword = Nothing
    Private Delegate Sub dlgLogActivity(ByVal Action As String, ByVal ModuleName As String, ByVal Group As String, ByVal ObjectName As String, ByVal Path As String, ByVal QueryString As String, ByVal Value1 As String, ByVal Value2 As String, ByVal TimeElapsed As Decimal)
    Private Shared DoLogActivity As dlgLogActivity = Nothing

    ''' <summary>
    ''' Fallback storage for the three properties below, used only when no HttpContext exists, as in
    ''' a desktop client.
    ''' </summary>
    Private Shared gInitialized As Boolean = False
    Private Shared gIsDesignMode As Boolean = False
    ''' <summary>
    ''' Starts at -1, and the MaxRecords getter reloads from the service only when the field is 0,
    ''' so -1 is returned as is until someone sets it.
    ''' </summary>
    Private Shared gMaxRecords As Integer = -1
    ''' <summary>
    ''' Configures the process-wide WebRequest.DefaultWebProxy from UserSession.ProxySettings; the
    ''' init call runs it only outside a web request.
    ''' </summary>
    Private Shared Sub SetProxySettings()
        ' A non-empty Domain makes the proxy apply only to users of that domain; an empty Domain
        ' applies it to everyone.
        Dim AddProxy = Not String.IsNullOrEmpty(UserSession.ProxySettings.Domain)
        If UserSession.ProxySettings.UseDefaultProxy Then
            WebRequest.DefaultWebProxy = WebRequest.GetSystemWebProxy
        ElseIf Not String.IsNullOrEmpty(UserSession.ProxySettings.ProxyServer) AndAlso UserSession.ProxySettings.ProxyPort <> 0 Then
            'Set Proxy settings
            If AddProxy AndAlso Environment.UserDomainName.Equals(UserSession.ProxySettings.Domain, StringComparison.OrdinalIgnoreCase) Then
            ElseIf AddProxy Then
                ' Reached when a Domain is configured and the current Windows domain differs from
                ' it (compared case-insensitively), so no proxy is used at all.
                System.Net.WebRequest.DefaultWebProxy = Nothing
                Exit Sub
            End If
            ' Built when no Domain is set or the domain matches; for example, server "proxy" with
            ' port 8080 is used only if the port is not 0.
            Dim ProxyServer As New System.Net.WebProxy(UserSession.ProxySettings.ProxyServer, UserSession.ProxySettings.ProxyPort)

            'Set proxy credentials
            If Not String.IsNullOrEmpty(UserSession.ProxySettings.ProxyUsername) Then
                ProxyServer.Credentials = New System.Net.NetworkCredential(UserSession.ProxySettings.ProxyUsername, UserSession.ProxySettings.ProxyPassword)
            Else
                ProxyServer.Credentials = System.Net.CredentialCache.DefaultCredentials
            End If

            'Set proxy server
            System.Net.WebRequest.DefaultWebProxy = ProxyServer
        Else
            System.Net.WebRequest.DefaultWebProxy = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Reports whether this caller may use the layer: false whenever the shared delegates are
    ''' unbound, otherwise the per-session flag on the web or the shared field elsewhere.
    ''' </summary>
    Public Shared Property Initialized() As Boolean
        Get
            If DoGetData Is Nothing Then
                Return False
            Else
                ' On the web the flag is cleared in three cases: it was never stored, no init
                ' timestamp exists, or the shared session was written after this session last
                ' initialized.
                If HttpContext.Current IsNot Nothing Then
                    ' Relies on late-bound conversion, so a missing session value (Nothing) counts
                    ' as empty and is replaced by False; a stored Boolean never counts as empty.
                    If String.IsNullOrEmpty(HttpContext.Current.Session("afAccessLayer_Initialized")) Then HttpContext.Current.Session("afAccessLayer_Initialized") = False
                    If HttpContext.Current.Session("afAccessLayer_InitializedTime") Is Nothing Then
                        HttpContext.Current.Session("afAccessLayer_Initialized") = False
                    Else
                        'Force a reset of the session
                        If Internal.SharedSession.GetLastWriteTime() > CDate(HttpContext.Current.Session("afAccessLayer_InitializedTime")) Then
                            HttpContext.Current.Session("afAccessLayer_Initialized") = False
                        End If
                    End If
                    Return HttpContext.Current.Session("afAccessLayer_Initialized")
                Else
                    Return gInitialized
                End If
            End If
        End Get
        Set(ByVal value As Boolean)
            ' Storing the flag on the web also records the current shared-session write time,
            ' which the getter compares to detect later resets.
            If HttpContext.Current IsNot Nothing Then
                HttpContext.Current.Session("afAccessLayer_Initialized") = value
                HttpContext.Current.Session("afAccessLayer_InitializedTime") = Internal.SharedSession.GetLastWriteTime
            Else
                gInitialized = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Design mode is stored per session on the web and in a shared field elsewhere; a missing
    ''' session value reads as False.
    ''' </summary>
    Public Shared Property IsDesignMode() As Boolean
        Get
            If HttpContext.Current IsNot Nothing Then
                If String.IsNullOrEmpty(HttpContext.Current.Session("afAccessLayer_IsDesignMode")) Then HttpContext.Current.Session("afAccessLayer_IsDesignMode") = False
                Return HttpContext.Current.Session("afAccessLayer_IsDesignMode")
            Else
                Return gIsDesignMode
            End If
        End Get
        Set(ByVal value As Boolean)
            If HttpContext.Current IsNot Nothing Then
                HttpContext.Current.Session("afAccessLayer_IsDesignMode") = value
            Else
                gIsDesignMode = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' The row limit applied by GetData; on the web it is seeded once per session from the service
    ''' setting when absent.
    ''' </summary>
    Public Shared Property MaxRecords() As Integer
        Get
            If HttpContext.Current IsNot Nothing Then
                If String.IsNullOrEmpty(HttpContext.Current.Session("afAccessLayer_MaxRecords")) Then HttpContext.Current.Session("afAccessLayer_MaxRecords") = Common.UserSession.Service.MaxRecords
                Return HttpContext.Current.Session("afAccessLayer_MaxRecords")
            Else
                ' Only the value 0 triggers a reload from the service, so an explicit setting of 0
                ' is replaced on the next read.
                If gMaxRecords = 0 Then
                    gMaxRecords = Common.UserSession.Service.MaxRecords
                End If
                Return gMaxRecords
            End If
        End Get
        Set(ByVal value As Integer)
            If HttpContext.Current IsNot Nothing Then
                HttpContext.Current.Session("afAccessLayer_MaxRecords") = value
            Else
                gMaxRecords = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Both public entry points share one implementation and differ only in whether remoting is
    ''' switched on.
    ''' </summary>
    Public Shared Sub InitAccessLayerSql(ByVal ConnectionString As String)
        InitAccessLayerSql(ConnectionString, False)
    End Sub
    Public Shared Sub InitAccessLayerRemoteSql(ByVal ConnectionString As String)
        InitAccessLayerSql(ConnectionString, True)
    End Sub
    ''' <summary>
    ''' Does nothing if this caller is already initialized, so repeated calls neither rebind the
    ''' delegates nor authenticate again.
    ''' </summary>
    Private Shared Sub InitAccessLayerSql(ByVal ConnectionString As String, ByVal EnableRemoting As Boolean)
        If Initialized Then Exit Sub

        ' The proxy is process-wide state, so it is only touched when no web request is present.
        If HttpContext.Current Is Nothing Then SetProxySettings()

        ' Remoting mode binds the same afSqlAccessLayer methods as plain SQL; the only difference
        ' is the IsRemotingEnabled flag.
        If EnableRemoting Then
            AccessMethod = eAccessMethod.SqlRemoting
            afSqlAccessLayer.IsRemotingEnabled = True
        Else
            AccessMethod = eAccessMethod.SqlServer
        End If
        ' Must be set before any delegate is invoked, since the authenticate call below goes
        ' through the same layer.
        afSqlAccessLayer.ConnectionString = ConnectionString

        ' Every delegate is rebound here, including for a new web session while other sessions are
        ' already using them.
        DoGetData = New dlgGetData(AddressOf afSqlAccessLayer.SqlGetData)
        DoGetReportData = New dlgGetReportData(AddressOf afSqlAccessLayer.SqlGetReportData)
        DoGetDataScalar = New dlgGetDataScalar(AddressOf afSqlAccessLayer.SqlGetDataScalar)
        DoGetRecordCount = New dlgGetRecordCount(AddressOf afSqlAccessLayer.SqlGetRecordCount)
        DoPutData = New dlgPutData(AddressOf afSqlAccessLayer.SqlPutData)
        DoAddData = New dlgAddData(AddressOf afSqlAccessLayer.SqlAddData)
        DoDelData = New dlgDelData(AddressOf afSqlAccessLayer.SqlDelData)
        DoDelDataFilter = New dlgDelDataFilter(AddressOf afSqlAccessLayer.SqlDelDataFilter)
        DoBulkCopy = New dlgBulkCopy(AddressOf afSqlAccessLayer.SqlBulkCopy)
        DoBulkInsert = New dlgBulkInsert(AddressOf afSqlAccessLayer.SqlBulkInsert)
        DoExecProcedure = New dlgExecProcedure(AddressOf afSqlAccessLayer.SqlExecProcedure)
        DoExecProcedures = New dlgExecProcedures(AddressOf afSqlAccessLayer.SqlExecProcedures)
        DoTestConnection = New dlgTestConnection(AddressOf afSqlAccessLayer.SqlTestConnection)
        DoClearCache = New dlgClearCache(AddressOf afSqlAccessLayer.ClearCache)
        DoGetSchema = New dlgGetSchema(AddressOf afSqlAccessLayer.SqlGetSchema)
        DoGetRecordSourceSchema = New dlgGetRecordSourceSchema(AddressOf afSqlAccessLayer.SqlGetRecordSourceSchema)
        DoChangeSqlPassword = New dlgChangeSqlPassword(AddressOf afSqlAccessLayer.SqlChangePassword)
        DoLogActivity = New dlgLogActivity(AddressOf afSqlAccessLayer.SqlLogActivity)
        ' Must be set before the authenticate call below, because ExecProcedure throws while
        ' Initialized is False. If that call fails, the flag is set back to False so a later
        ' init call authenticates again.
        Initialized = True
        Try

        ' On the web, server, database and user name are taken from the connection strings rather
        ' than entered by the user.
        If HttpContext.Current IsNot Nothing Then
            Try
                ' Any exception is swallowed, so a failure here just leaves the authentication
                ' mode unchanged.
                Dim sb As New SqlClient.SqlConnectionStringBuilder(Internal.SharedSession.GetValue())
                If sb.IntegratedSecurity Then Common.UserSession.Service.AuthenticationMode = Global.Braletix.Common.Utils.AuthenticationMode.IntegratedSecurity
            Catch ex As Exception
                'GetValue not shared yet
            End Try
            ' Example: "Data Source=srv;Initial Catalog=db;User ID=u;Password=p" sets Server to
            ' srv and Database to db, and in SQLServer mode also sets user u and password p.
            Dim sb2 As New SqlConnectionStringBuilder(ConnectionString)
            Common.UserSession.Service.Server = sb2.DataSource
            Common.UserSession.Service.Database = sb2.InitialCatalog
            ' In integrated mode the user name is the Windows identity of the web request; no
            ' password is stored.
            If Common.UserSession.Service.AuthenticationMode = Global.Braletix.Common.Utils.AuthenticationMode.SQLServer Then
                Common.UserSession.User.Username = sb2.UserID
                Common.UserSession.User.Password = sb2.Password
            ElseIf Common.UserSession.Service.AuthenticationMode = Global.Braletix.Common.Utils.AuthenticationMode.IntegratedSecurity Then
                Common.UserSession.User.Username = HttpContext.Current.Request.LogonUserIdentity.Name
            End If
        End If

        ' Client type, name and version are fixed per host kind and identify a web or a Windows
        ' client to the authenticate procedure.
        Dim proc As New afProcedureCall("sstp_System_Authenticate")
        If HttpContext.Current IsNot Nothing Then
            proc.Parameters.Add("ClientType", "Web")
            proc.Parameters.Add("ClientName", "Web3")
            proc.Parameters.Add("ClientVersion", "3")
        Else
            proc.Parameters.Add("ClientType", "Windows")
            proc.Parameters.Add("ClientName", "VelrevanCR3")
            proc.Parameters.Add("ClientVersion", "3")
        End If
        ' Expects at least one table with at least one row; an empty result throws and so resets
        ' the Initialized flag in the Catch below.
        Dim dr As DataRow = ExecProcedure(proc).Tables(0).Rows(0)

        With UserSession.User
            .FirstName = dr("FirstName").ToString
            .LastName = dr("LastName").ToString
            .CurrentDomain = dr("CurrentDomain").ToString
            .Name = dr("Name").ToString
            .Email.DraftsRef = dr("DraftsRef").ToString
            .Email.SentItemsRef = dr("SentItemsRef").ToString
            .Email.SenderName = dr("SenderName").ToString
            .Email.SenderEmail = dr("SenderEmail").ToString
            ' Boolean.Parse accepts only "True" or "False", ignoring case and surrounding spaces;
            ' a NULL or any other text throws here and the initialization is undone.
            .IsDeveloper = Boolean.Parse(dr("IsDeveloper").ToString)
            .IsSecurityAdmin = Boolean.Parse(dr("IsSecurityAdmin").ToString)
            .Culture = dr("CultureName").ToString
            .UICulture = dr("UICultureName").ToString
            .UserMode = dr("UserMode").ToString
            .DefaultCalendarRef = dr("DefaultCalendarRef").ToString
        End With
        Catch
            ' Clearing the flag makes the next init call bind and authenticate again; rethrowing
            ' keeps the original error for the caller.
            Initialized = False
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Adjusts the record source's MaxRecords in place before the query, so the caller sees the
    ''' changed limit afterwards.
    ''' </summary>
    Public Shared Function GetData(ByVal RecordSource As afRecordSource) As DataTable
        If Not Initialized Then Throw New Exception("AccessLayer not initialized!")
        ' This branch wins even in design mode: with auto-load disabled during init, the query is
        ' limited to 0 rows.
        If RecordSource.DisableAutoLoad AndAlso RecordSource.InitMode Then
            RecordSource.MaxRecords = 0
        ElseIf IsDesignMode AndAlso Not RecordSource.IgnoreDesignTimeMaxRecords Then
            RecordSource.MaxRecords = 5
        ElseIf Not IsDesignMode AndAlso RecordSource.MaxRecords = 0 And Not RecordSource.MaxRecords = MaxRecords Then
            RecordSource.MaxRecords = MaxRecords
        End If
        ' No null check on RecordSource; a Nothing argument fails on the property reads above.
        Return DoGetData.Invoke(RecordSource)
    End Function
    Public Shared Function GetReportData(ByVal pReportRecordSources As afReportRecordSourceCollection, ByVal pRSID As String) As DataTable
        If Not Initialized Then Throw New Exception("AccessLayer not initialized!")
        Return DoGetReportData.Invoke(pReportRecordSources, pRSID)
    End Function
    Public Shared Function GetRecordSourceSchema(ByVal RecordSource As afRecordSource) As DataTable
        If Not Initialized Then Throw New Exception("AccessLayer not initialized!")
        Return DoGetRecordSourceSchema.Invoke(RecordSource)
    End Function
    ''' <summary>
    ''' The bound method returns Object, which is converted to DataTable on return, so a result of
    ''' another type fails here with a cast error.
    ''' </summary>
    Public Shared Function GetSchema(ByVal ViewName As String) As DataTable
        If Not Initialized Then Throw New Exception("AccessLayer not initialized!")
        Return DoGetSchema.Invoke(ViewName)
    End Function
    Public Shared Function GetRecordCount(ByVal ViewName As String) As Integer
        If Not Initialized Then Throw New Exception("AccessLayer not initialized!")
        Return DoGetRecordCount.Invoke(ViewName)
    End Function
    Public Shared Function GetDataScalar(ByVal RecordSource As afRecordSource) As Object
        If Not Initialized Then Throw New Exception("AccessLayer not initialized!")
        Return DoGetDataScalar.Invoke(RecordSource)
    End Function
    ''' <summary>
    ''' Forwards the update unchanged; the row key and TimeStamp are passed as strings to the bound
    ''' method.
    ''' </summary>
    Public Shared Function PutData(ByVal RecordSource As String, _
                                   ByVal SetFields As List(Of KeyValuePair(Of String, Object)), _
                                   ByVal PrimKey As String, _
                                   ByVal TimeStamp As String, _
                                   ByVal ColumnsToRetrieve As afSelectColumnCollection, _
                                   ByVal UniqueViewName As String) As DataTable
        If Not Initialized Then Throw New Exception("AccessLayer not initialized!")
        Return DoPutData.Invoke(RecordSource, SetFields, PrimKey, TimeStamp, ColumnsToRetrieve, UniqueViewName)
    End Function
    Public Shared Function AddData(ByVal RecordSource As String, _
                                   ByVal InsertFields As List(Of KeyValuePair(Of String, Object)), _
                                   ByVal ColumnsToRetrieve As afSelectColumnCollection, _
                                   ByVal UniqueViewName As String) As DataTable
        If Not Initialized Then Throw New Exception("AccessLayer not initialized!")
        Return DoAddData.Invoke(RecordSource, InsertFields, ColumnsToRetrieve, UniqueViewName)
    End Function
    Public Shared Function DelData(ByVal RecordSource As String, ByVal PrimKey As Guid) As Integer
        If Not Initialized Then Throw New Exception("AccessLayer not initialized!")
        Return DoDelData.Invoke(RecordSource, PrimKey)
    End Function
    Public Shared Function DelData(ByVal RecordSource As String, ByVal Filter As String) As Integer
        If Not Initialized Then Throw New Exception("AccessLayer not initialized!")
        Return DoDelDataFilter.Invoke(RecordSource, Filter)
    End Function
    ''' <summary>
    ''' This overload passes a timeout of 0 to the bound method; use the overload below to give one
    ''' explicitly.
    ''' </summary>
    Public Shared Function BulkCopy(ByVal Data As DataTable, ByVal DestinationTableName As String, ByVal afRecordSource As afRecordSource) As DataTable
        If Not Initialized Then Throw New Exception("AccessLayer not initialized!")
        Return DoBulkCopy.Invoke(Data, DestinationTableName, afRecordSource, 0)
    End Function
    Public Shared Function BulkCopy(ByVal Data As DataTable, ByVal DestinationTableName As String, ByVal afRecordSource As afRecordSource, ByVal Timeout As Integer) As DataTable
        If Not Initialized Then Throw New Exception("AccessLayer not initialized!")
        Return DoBulkCopy.Invoke(Data, DestinationTableName, afRecordSource, Timeout)
    End Function
    ''' <summary>
    ''' Passes a timeout of 0 to the bound method, like the short BulkCopy overload.
    ''' </summary>
    Public Shared Sub BulkInsert(ByVal Data As DataTable, ByVal DestinationTableName As String)
        If Not Initialized Then Throw New Exception("AccessLayer not initialized!")
        DoBulkInsert.Invoke(Data, DestinationTableName, 0)
    End Sub
    Public Shared Sub BulkInsert(ByVal Data As DataTable, ByVal DestinationTableName As String, ByVal Timeout As Integer)
        If Not Initialized Then Throw New Exception("AccessLayer not initialized!")
        DoBulkInsert.Invoke(Data, DestinationTableName, Timeout)
    End Sub
    ''' <summary>
    ''' The init call itself depends on this check passing, which is why Initialized is set true
    ''' before authentication.
    ''' </summary>
    Public Shared Function ExecProcedure(ByVal ProcedureName As afProcedureCall) As DataSet
        If Not Initialized Then Throw New Exception("AccessLayer not initialized!")
        Return DoExecProcedure.Invoke(ProcedureName)
    End Function
    Public Shared Function ExecProcedures(ByVal ProcedureName() As afProcedureCall) As DataSet
        If Not Initialized Then Throw New Exception("AccessLayer not initialized!")
        Return DoExecProcedures.Invoke(ProcedureName)
    End Function
    ''' <summary>
    ''' Skips the Initialized check, so it works even after a session's flag is reset, as long as an
    ''' init call has bound the delegate in this process.
    ''' </summary>
    Public Shared Sub ChangeSqlPassword(ByVal Password As String)
        DoChangeSqlPassword.Invoke(Password)
    End Sub
    Public Shared Sub TestConnection()
        If Not Initialized Then Throw New Exception("AccessLayer not initialized!")
        DoTestConnection.Invoke()
    End Sub
    ''' <summary>
    ''' Also skips the Initialized check and relies only on an earlier init call having bound the
    ''' delegate.
    ''' </summary>
    Public Shared Sub ClearCache()
        DoClearCache.Invoke()
    End Sub
    ''' <summary>
    ''' The shorter overloads fill the omitted module, group, object, path and query arguments with
    ''' Nothing.
    ''' </summary>
    Public Shared Sub LogActivity(ByVal Action As String, ByVal Value1 As String, ByVal Value2 As String, ByVal TimeElapsed As Decimal)
        LogActivity(Action, Nothing, Nothing, Nothing, Nothing, Nothing, Value1, Value2, TimeElapsed)
    End Sub
    Public Shared Sub LogActivity(ByVal Action As String, ByVal ModuleName As String, ByVal Group As String, ByVal ObjectName As String, ByVal Value1 As String, ByVal Value2 As String, ByVal TimeElapsed As Decimal)
        LogActivity(Action, ModuleName, Group, ObjectName, Nothing, Nothing, Value1, Value2, TimeElapsed)
    End Sub
    ''' <summary>
    ''' The only overload that checks Initialized; the others reach this check by delegating here.
    ''' </summary>
    Public Shared Sub LogActivity(ByVal Action As String, ByVal ModuleName As String, ByVal Group As String, ByVal ObjectName As String, ByVal Path As String, ByVal QueryString As String, ByVal Value1 As String, ByVal Value2 As String, ByVal TimeElapsed As Decimal)
        If Not Initialized Then Throw New Exception("AccessLayer not initialized!")
        DoLogActivity.Invoke(Action, ModuleName, Group, ObjectName, Path, QueryString, Value1, Value2, TimeElapsed)
    End Sub
End Class
End Namespace
