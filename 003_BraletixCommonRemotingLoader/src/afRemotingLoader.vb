' Forwards SQL data-access and cache calls either to an afRemoteSqlAccessLayer2 object in a
' separate AppDomain or to a local afRemoteSqlAccessLayer, depending on whether the
' InternalRemotingHost app setting is non-empty. The constructor fixes the route for each instance
' and, on the remote route, calls InitializeDMZRemoting, which builds the domain once, loads
' Braletix.Common.Remoting2.dll from the bin folder and stores the remote instance and its Type in
' Shared fields used by all instances. Each data method packs its arguments into an object array
' in the target's parameter order and invokes the same-named method by reflection, or calls a
' fresh local layer directly with the same arguments. The remote and local targets therefore need
' matching method names and parameter lists.
Imports Braletix.Common.Data.Utils
Imports Braletix.Common.Remoting
Imports Braletix.Common.Data
Imports System.Reflection
Imports System.Security.Permissions
Imports System.Runtime.Remoting.Lifetime
Imports System.Configuration
Imports Braletix.Common.Data.Columns
Imports System.IO
Imports System.Security.Policy
''' <summary>
''' IMPORTANT: DO NOT CODE ANY METHODS OR SHARED PROPERTIES IN THIS CLASS.... IT IS NOT OBJECT ACTIVATED.
''' </summary>
<Serializable()> _
Public Class afRemotingLoader
    Inherits MarshalByRefObject

    ''' <summary>
    ''' Cache of the InternalRemotingHost setting; Nothing means not yet read, so a missing key is
    ''' read again on each access, while an empty string stays cached.
    ''' </summary>
    Private Shared gRemotingHost As String = Nothing

    ''' <summary>
    ''' Instance property over a Shared cache: the first non-Nothing value read holds for every
    ''' later instance in this domain.
    ''' </summary>
    Private ReadOnly Property RemotingHost() As String
        Get
            If gRemotingHost Is Nothing Then
                Dim set1 As Specialized.NameValueCollection = ConfigurationSettings.AppSettings
                gRemotingHost = set1.Item("InternalRemotingHost")
            End If
            Return gRemotingHost
        End Get
    End Property

    ''' <summary>
    ''' Set as one unit by InitializeDMZRemoting and shared by every instance; no instance method
    ''' changes them.
    ''' </summary>
    Private Shared gAppDomain As AppDomain
    Private Shared gAppDomainAssembly As Assembly
    Private Shared gRemotingLoader As Object
    Private Shared gRemotingLoaderType As System.Type
    ''' <summary>
    ''' Guards the four fields above so that concurrent constructors build only one domain and one
    ''' remote instance.
    ''' </summary>
    Private Shared ReadOnly gInitLock As New Object()

    ''' <summary>
    ''' Per-instance here, so each object keeps the route chosen in its own constructor.
    ''' </summary>
    Private gUseDMZRemoting As Boolean

    Public Sub New()
        MyBase.New()
        ' Both Nothing and an empty string select the local route, and the remote domain is never
        ' created.
        If Not String.IsNullOrEmpty(RemotingHost) Then
            gUseDMZRemoting = True
            ' Runs on every remote-route construction; after the first successful setup it returns
            ' at once through the early-return check.
            InitializeDMZRemoting()
        Else
            gUseDMZRemoting = False
        End If
    End Sub

    ''' <summary>
    ''' An initial lease time of TimeSpan.Zero means the remoted instance's lease never expires; the
    ''' value can only be set while the lease is still in the Initial state.
    ''' </summary>
    <SecurityPermission(SecurityAction.Demand, Flags:=SecurityPermissionFlag.Infrastructure)> _
    Public Overrides Function InitializeLifetimeService() As Object
        Dim lease As ILease
        lease = CType(MyBase.InitializeLifetimeService(), ILease)

        ' Always return an instance with a disabled lease. 
        If (lease.CurrentState = LeaseState.Initial) Then
            lease.InitialLeaseTime = TimeSpan.Zero
        End If
        Return lease
    End Function
    Public Sub InitializeDMZRemoting()
        SyncLock gInitLock
        ' The early return needs all four Shared fields. If any one is Nothing, the existing
        ' domain is reused (or a fresh one created) and the other fields are reassigned.
        If Not gAppDomain Is Nothing Then
            If Not gAppDomainAssembly Is Nothing Then
                If Not gRemotingLoader Is Nothing Then
                    If Not gRemotingLoaderType Is Nothing Then
                        Return
                    End If
                End If
            End If
        End If
        'Launch the new AppDomain
        Dim libPath As AppDomainSetup = New AppDomainSetup()
        ' For example, a BaseDirectory of C:\app\ gives C:\app\bin\, so the new domain probes bin
        ' for Remoting2 and its dependencies.
        libPath.ApplicationBase = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "bin") & IO.Path.DirectorySeparatorChar
        ' An existing domain is reused, so a rerun after a partial setup only reloads the assembly
        ' and the instance.
        If gAppDomain Is Nothing Then gAppDomain = AppDomain.CreateDomain("RemotingLoader", Nothing, libPath)
        Dim assemblypath As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "bin", "Braletix.Common.Remoting2.dll")
        If File.Exists(assemblypath) Then
            ' Loading the DLL here only yields its full display name, which the new domain then
            ' resolves from its own base.
            Dim memberAsm As Assembly = Assembly.LoadFrom(assemblypath)
            gAppDomainAssembly = gAppDomain.Load(memberAsm.FullName)
            ' Created inside the new domain; calls on this object cross the domain boundary.
            gRemotingLoader = gAppDomain.CreateInstanceAndUnwrap(memberAsm.FullName, "Braletix.Common.Remoting2.afRemoteSqlAccessLayer2")
            ' Assembly.GetType returns Nothing for an unknown name, which leaves the early-return
            ' check unmet on later calls.
            gRemotingLoaderType = gAppDomainAssembly.GetType("Braletix.Common.Remoting2.afRemoteSqlAccessLayer2")
        Else
            ' The domain is left in place, so the next attempt reuses it through the check at the
            ' top and only retries the load.
            Throw New Exception("afRemoteSqlAccessLayer2 does not exist at: " & assemblypath)
        End If
        End SyncLock
    End Sub

#Region "SQL Functions"

    Overloads Function SqlAddData(ByVal RecordSource As String, ByVal InsertFields As System.Collections.Generic.List(Of KeyValuePair(Of String, Object)), ByVal ConnectionString As String, ByVal ColmnsToRetrieve As Braletix.Common.Data.Columns.afSelectColumnCollection, ByVal UniqueViewName As String) As DataTableSurrogate
        If gUseDMZRemoting Then
            ' A name-only lookup needs exactly one public SqlAddData on the target; with
            ' overloads, GetMethod throws AmbiguousMatchException.
            Dim mbinfo As MethodInfo = gRemotingLoaderType.GetMethod("SqlAddData")
            ' Invoke binds by position, so these five slots follow the target's parameter order,
            ' not names.
            Dim inputs(4) As Object
            inputs(0) = RecordSource
            inputs(1) = InsertFields
            inputs(2) = ConnectionString
            inputs(3) = ColmnsToRetrieve
            inputs(4) = UniqueViewName

            ' Exceptions from the target arrive wrapped in TargetInvocationException rather than
            ' as the original type.
            Return CType(mbinfo.Invoke(gRemotingLoader, inputs), DataTableSurrogate)
        Else
            ' A fresh layer is created on each call, so this loader holds no data-access state
            ' between calls.
            Dim oAFRemoteSQLAccessLayer As New afRemoteSqlAccessLayer
            Return oAFRemoteSQLAccessLayer.SqlAddData(RecordSource, InsertFields, ConnectionString, ColmnsToRetrieve, UniqueViewName)
        End If
    End Function

    Overloads Function SqlDelData(ByVal RecordSource As String, ByVal PrimKey As Guid, ByVal ConnectionString As String) As Integer
        If gUseDMZRemoting Then
            ' The type array picks the (String, Guid, String) form, so the lookup still resolves
            ' when the target declares several SqlDelData overloads, where a name-only lookup
            ' would throw.
            Dim mbinfo As MethodInfo = gRemotingLoaderType.GetMethod("SqlDelData", New Type() {GetType(String), GetType(Guid), GetType(String)})
            Dim inputs(2) As Object
            inputs(0) = RecordSource
            ' Boxed as a Guid, which matches the parameter type selected above.
            inputs(1) = PrimKey
            inputs(2) = ConnectionString

            Return CType(mbinfo.Invoke(gRemotingLoader, inputs), Integer)
        Else
            Dim oAFRemoteSQLAccessLayer As New afRemoteSqlAccessLayer
            Return oAFRemoteSQLAccessLayer.SqlDelData(RecordSource, PrimKey, ConnectionString)
        End If
    End Function

    Overloads Function SqlDelData(ByVal RecordSource As String, ByVal Filter As String, ByVal ConnectionString As String) As Integer
        If gUseDMZRemoting Then
            ' Selects the form that takes a String filter in place of the Guid key; the local call
            ' at the other branch resolves the same way by ordinary overload rules.
            Dim mbinfo As MethodInfo = gRemotingLoaderType.GetMethod("SqlDelData", New Type() {GetType(String), GetType(String), GetType(String)})
            Dim inputs(2) As Object
            inputs(0) = RecordSource
            inputs(1) = Filter
            inputs(2) = ConnectionString

            Return CType(mbinfo.Invoke(gRemotingLoader, inputs), Integer)
        Else
            Dim oAFRemoteSQLAccessLayer As New afRemoteSqlAccessLayer
            Return oAFRemoteSQLAccessLayer.SqlDelData(RecordSource, Filter, ConnectionString)
        End If
    End Function

    Function SqlBulkCopy(ByVal Data As DataTableSurrogate, ByVal DestinationTableName As String, ByVal ConnectionString As String, ByVal afRecordSource As Braletix.Common.Data.afRecordSource, ByVal Timeout As Integer) As DataTableSurrogate
        If gUseDMZRemoting Then
            ' The returned table is the target's own result; Timeout goes through as a boxed
            ' Integer in the last slot.
            Dim mbinfo As MethodInfo = gRemotingLoaderType.GetMethod("SqlBulkCopy")
            Dim inputs(4) As Object
            inputs(0) = Data
            inputs(1) = DestinationTableName
            inputs(2) = ConnectionString
            inputs(3) = afRecordSource
            inputs(4) = Timeout

            Return CType(mbinfo.Invoke(gRemotingLoader, inputs), DataTableSurrogate)
        Else
            Dim oAFRemoteSQLAccessLayer As New afRemoteSqlAccessLayer
            Return oAFRemoteSQLAccessLayer.SqlBulkCopy(Data, DestinationTableName, ConnectionString, afRecordSource, Timeout)
        End If
    End Function

    Overloads Sub SqlBulkInsert(ByVal Data As DataTableSurrogate, ByVal DestinationTableName As String, ByVal ConnectionString As String, ByVal Timeout As Integer)
        If gUseDMZRemoting Then
            ' A Sub, so the result of Invoke is discarded; only exceptions reach the caller.
            Dim mbinfo As MethodInfo = gRemotingLoaderType.GetMethod("SqlBulkInsert")

            Dim inputs(3) As Object
            inputs(0) = Data
            inputs(1) = DestinationTableName
            inputs(2) = ConnectionString
            inputs(3) = Timeout

            mbinfo.Invoke(gRemotingLoader, inputs)
        Else
            Dim oAFRemoteSQLAccessLayer As New afRemoteSqlAccessLayer

            oAFRemoteSQLAccessLayer.SqlBulkInsert(Data, DestinationTableName, ConnectionString, Timeout)
        End If
    End Sub

    Overloads Function SqlExecProcedure(ByVal ProcedureCall As afProcedureCall, ByVal ConnectionString As String) As DataSetSurrogate
        If gUseDMZRemoting Then
            Dim mbinfo As MethodInfo = gRemotingLoaderType.GetMethod("SqlExecProcedure")
            Dim inputs(1) As Object
            inputs(0) = ProcedureCall
            inputs(1) = ConnectionString

            Return CType(mbinfo.Invoke(gRemotingLoader, inputs), DataSetSurrogate)
        Else
            Dim oAFRemoteSQLAccessLayer As New afRemoteSqlAccessLayer
            Return oAFRemoteSQLAccessLayer.SqlExecProcedure(ProcedureCall, ConnectionString)
        End If
    End Function

    Overloads Function SqlExecProcedures(ByVal ConnectionString As String, ByVal ParamArray ProcedureCalls() As afProcedureCall) As DataSetSurrogate
        If gUseDMZRemoting Then
            Dim mbinfo As MethodInfo = gRemotingLoaderType.GetMethod("SqlExecProcedures")
            ' ProcedureCalls arrives as a single array and goes into a single slot, because Invoke
            ' does not spread it: SqlExecProcedures(cs, a, b) gives inputs = {cs, {a, b}}, and a
            ' call with no procedures passes an empty array.
            Dim inputs(1) As Object
            inputs(0) = ConnectionString
            inputs(1) = ProcedureCalls

            Return CType(mbinfo.Invoke(gRemotingLoader, inputs), DataSetSurrogate)
        Else
            Dim oAFRemoteSQLAccessLayer As New afRemoteSqlAccessLayer
            Return oAFRemoteSQLAccessLayer.SqlExecProcedures(ConnectionString, ProcedureCalls)
        End If
    End Function

    Overloads Function SqlGetDataScalar(ByVal RecordSource As afRecordSource, ByVal ConnectionString As String) As Object
        If gUseDMZRemoting Then
            Dim mbinfo As MethodInfo = gRemotingLoaderType.GetMethod("SqlGetDataScalar")
            Dim inputs(1) As Object
            inputs(0) = RecordSource
            inputs(1) = ConnectionString

            ' No cast: the scalar comes back as whatever object the target returned, Nothing
            ' included.
            Return mbinfo.Invoke(gRemotingLoader, inputs)
        Else
            Dim oAFRemoteSQLAccessLayer As New afRemoteSqlAccessLayer
            Return oAFRemoteSQLAccessLayer.SqlGetDataScalar(RecordSource, ConnectionString)
        End If
    End Function

    Overloads Function SqlGetRecordCount(ByVal ViewName As String, ByVal ConnectionString As String) As Integer
        If gUseDMZRemoting Then
            ' The count is cast to Integer after the call crosses the domain boundary.
            Dim mbinfo As MethodInfo = gRemotingLoaderType.GetMethod("SqlGetRecordCount")
            Dim inputs(1) As Object
            inputs(0) = ViewName
            inputs(1) = ConnectionString

            Return CType(mbinfo.Invoke(gRemotingLoader, inputs), Integer)
        Else
            Dim oAFRemoteSQLAccessLayer As New afRemoteSqlAccessLayer
            Return oAFRemoteSQLAccessLayer.SqlGetRecordCount(ViewName, ConnectionString)
        End If
    End Function

    Overloads Function SqlGetData(ByVal RecordSource As afRecordSource, ByVal ConnectionString As String) As DataTableSurrogate
        If gUseDMZRemoting Then
            Dim mbinfo As MethodInfo = gRemotingLoaderType.GetMethod("SqlGetData")
            Dim inputs(1) As Object
            inputs(0) = RecordSource
            inputs(1) = ConnectionString

            Return CType(mbinfo.Invoke(gRemotingLoader, inputs), DataTableSurrogate)
        Else
            Dim oAFRemoteSQLAccessLayer As New afRemoteSqlAccessLayer
            Return oAFRemoteSQLAccessLayer.SqlGetData(RecordSource, ConnectionString)
        End If
    End Function

    Overloads Function SqlGetReportData(ByVal ReportRecordSources As afReportRecordSourceCollection, ByVal RSID As String, ByVal ConnectionString As String) As DataTableSurrogate
        If gUseDMZRemoting Then
            ' RSID goes in the middle slot, between the collection and the connection string, as
            ' in the target's signature.
            Dim mbinfo As MethodInfo = gRemotingLoaderType.GetMethod("SqlGetReportData")
            Dim inputs(2) As Object
            inputs(0) = ReportRecordSources
            inputs(1) = RSID
            inputs(2) = ConnectionString

            Return CType(mbinfo.Invoke(gRemotingLoader, inputs), DataTableSurrogate)
        Else
            Dim oAFRemoteSQLAccessLayer As New afRemoteSqlAccessLayer
            Return oAFRemoteSQLAccessLayer.SqlGetReportData(ReportRecordSources, RSID, ConnectionString)
        End If
    End Function

    Function SqlGetRecordSourceSchema(ByVal RecordSource As afRecordSource, ByVal ConnectionString As String) As DataTableSurrogate
        If gUseDMZRemoting Then
            ' Same shape as SqlGetData: the record source and connection string, returning the
            ' schema as a table surrogate.
            Dim mbinfo As MethodInfo = gRemotingLoaderType.GetMethod("SqlGetRecordSourceSchema")
            Dim inputs(1) As Object
            inputs(0) = RecordSource
            inputs(1) = ConnectionString

            Return CType(mbinfo.Invoke(gRemotingLoader, inputs), DataTableSurrogate)
        Else
            Dim oAFRemoteSQLAccessLayer As New afRemoteSqlAccessLayer
            Return oAFRemoteSQLAccessLayer.SqlGetRecordSourceSchema(RecordSource, ConnectionString)
        End If
    End Function

    Overloads Function SqlGetSchema(ByVal ConnectionString As String, ByVal ViewName As String) As DataTableSurrogate
        If gUseDMZRemoting Then
            ' Here the connection string comes first and the view name second, the reverse of
            ' SqlGetRecordCount, so the slot order must not be copied between methods.
            Dim mbinfo As MethodInfo = gRemotingLoaderType.GetMethod("SqlGetSchema")
            Dim inputs(1) As Object
            inputs(0) = ConnectionString
            inputs(1) = ViewName

            Return CType(mbinfo.Invoke(gRemotingLoader, inputs), DataTableSurrogate)
        Else
            Dim oAFRemoteSQLAccessLayer As New afRemoteSqlAccessLayer
            Return oAFRemoteSQLAccessLayer.SqlGetSchema(ConnectionString, ViewName)
        End If
    End Function

    Function SqlPutData(ByVal RecordSource As String, ByVal SetFields As System.Collections.Generic.List(Of KeyValuePair(Of String, Object)), ByVal PrimKey As String, ByVal TimeStamp As String, ByVal ConnectionString As String, ByVal ColumnsToRetrieve As Braletix.Common.Data.Columns.afSelectColumnCollection, ByVal UniqueViewName As String) As DataTableSurrogate
        If gUseDMZRemoting Then
            Dim mbinfo As MethodInfo = gRemotingLoaderType.GetMethod("SqlPutData")
            ' Seven slots in target order; PrimKey and TimeStamp pass through as strings without
            ' any checks here.
            Dim inputs(6) As Object
            inputs(0) = RecordSource
            inputs(1) = SetFields
            inputs(2) = PrimKey
            inputs(3) = TimeStamp
            inputs(4) = ConnectionString
            inputs(5) = ColumnsToRetrieve
            inputs(6) = UniqueViewName

            Return CType(mbinfo.Invoke(gRemotingLoader, inputs), DataTableSurrogate)
        Else
            Dim oAFRemoteSQLAccessLayer As New afRemoteSqlAccessLayer
            Return oAFRemoteSQLAccessLayer.SqlPutData(RecordSource, SetFields, PrimKey, TimeStamp, ConnectionString, ColumnsToRetrieve, UniqueViewName)
        End If
    End Function

    Sub SqlChangePassword(ByVal ConnectionString As String, ByVal Password As String)
        If gUseDMZRemoting Then
            ' A Sub: nothing is returned, and any failure surfaces as an exception from Invoke.
            Dim mbinfo As MethodInfo = gRemotingLoaderType.GetMethod("SqlChangePassword")
            Dim inputs(1) As Object
            inputs(0) = ConnectionString
            inputs(1) = Password

            mbinfo.Invoke(gRemotingLoader, inputs)
        Else
            Dim oAFRemoteSQLAccessLayer As New afRemoteSqlAccessLayer
            oAFRemoteSQLAccessLayer.SqlChangePassword(ConnectionString, Password)
        End If
    End Sub
    Sub SqlTestConnection(ByVal ConnectionString As String)
        If gUseDMZRemoting Then
            Dim mbinfo As MethodInfo = gRemotingLoaderType.GetMethod("SqlTestConnection")
            ' A one-slot array, because the target takes only the connection string.
            Dim inputs(0) As Object
            inputs(0) = ConnectionString

            mbinfo.Invoke(gRemotingLoader, inputs)
        Else
            Dim oAFRemoteSQLAccessLayer As New afRemoteSqlAccessLayer
            oAFRemoteSQLAccessLayer.SqlTestConnection(ConnectionString)
        End If
    End Sub

#End Region

#Region "Cache Functions"
    Sub ClearCache()
        If gUseDMZRemoting Then
            Dim mbinfo As MethodInfo = gRemotingLoaderType.GetMethod("ClearCache")
            ' Passing Nothing as the argument list is accepted for a method that takes no
            ' parameters.
            mbinfo.Invoke(gRemotingLoader, Nothing)
        Else
            ' A new layer is created just to make this call, so this loader holds no cache of its
            ' own.
            Dim oAFRemoteSQLAccessLayer As New afRemoteSqlAccessLayer
            oAFRemoteSQLAccessLayer.ClearCache()
        End If
    End Sub
#End Region

End Class
