' Routes file-store calls either to an afRemoteFilestoreLayer2 object living in a separate
' AppDomain or to a local afRemoteFileStoreLayer, depending on whether the InternalRemotingHost
' app setting is non-empty. The constructor reads that setting and, when it is set, has
' InitializeDMZRemoting create the domain, load Braletix.Common.Remoting2.dll from the bin folder
' and keep the remote instance and its Type in Shared fields. Each file method then either looks
' up the same-named method on that Type and invokes it by reflection with an argument array, or
' creates a local layer and calls it directly.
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
Public Class afFileRemotingLoader
    Inherits MarshalByRefObject

    ''' <summary>
    ''' Cache of the InternalRemotingHost setting; Nothing means not yet read, so a missing key is
    ''' looked up again on every access, while an empty string is cached like any other value.
    ''' </summary>
    Private Shared gRemotingHost As String = Nothing

    ''' <summary>
    ''' Instance property over a Shared cache: once a non-Nothing value is read it serves every
    ''' later instance, so a later change to the setting is not picked up in this domain.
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
    ''' These four Shared fields are set together by InitializeDMZRemoting under gInitLock and are
    ''' read by every instance's methods.
    ''' </summary>
    Private Shared gAppDomain As AppDomain
    Private Shared gAppDomainAssembly As Assembly
    Private Shared gFileRemotingLoader As Object
    Private Shared gFileRemotingLoaderType As System.Type
    Private Shared ReadOnly gInitLock As New Object()

    ''' <summary>
    ''' Shared, so each constructor overwrites it for all instances; the most recently built
    ''' instance decides the route that every instance takes.
    ''' </summary>
    Private Shared gUseDMZRemoting As Boolean

    Public Sub New()
        MyBase.New()
        ' Both Nothing and an empty string select the local route, and no domain is created.
        If Not String.IsNullOrEmpty(RemotingHost) Then
            gUseDMZRemoting = True
            InitializeDMZRemoting()
        Else
            gUseDMZRemoting = False
        End If

    End Sub

    ''' <summary>
    ''' An initial lease time of TimeSpan.Zero gives a remoted instance an infinite lease, so it is
    ''' not collected by lease expiry; lease properties can only be changed in the Initial state,
    ''' hence the check.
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
        ' The lock serializes concurrent constructors so that only one domain and one remote
        ' instance are built.
        SyncLock gInitLock
        ' Setup is skipped only when all four Shared fields are filled. If any one is Nothing,
        ' the existing domain is reused (or a fresh one created) and the other fields are reassigned.
        If Not gAppDomain Is Nothing Then
            If Not gAppDomainAssembly Is Nothing Then
                If Not gFileRemotingLoader Is Nothing Then
                    If Not gFileRemotingLoaderType Is Nothing Then
                        Return
                    End If
                End If
            End If
        End If
        'Launch the new AppDomain
        Dim libPath As AppDomainSetup = New AppDomainSetup()
        ' For example, a BaseDirectory of C:\app\ gives C:\app\bin\ as the new domain's base, so
        ' the new domain resolves Remoting2 and its dependencies from bin.
        libPath.ApplicationBase = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "bin") & IO.Path.DirectorySeparatorChar
        ' The domain is kept if already set, so a rerun after a partial setup reuses it.
        If gAppDomain Is Nothing Then gAppDomain = AppDomain.CreateDomain("RemotingFileLoader", Nothing, libPath)
        Dim assemblypath As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "bin", "Braletix.Common.Remoting2.dll")
        If File.Exists(assemblypath) Then
            ' Loads the DLL into the current domain to read its full display name; the new domain
            ' then loads it by that name from its own base.
            Dim memberAsm As Assembly = Assembly.LoadFrom(assemblypath)
            gAppDomainAssembly = gAppDomain.Load(memberAsm.FullName)
            ' The instance is created inside the new domain, so calls on it cross the domain
            ' boundary.
            gFileRemotingLoader = gAppDomain.CreateInstanceAndUnwrap(memberAsm.FullName, "Braletix.Common.Remoting2.afRemoteFilestoreLayer2")
            ' Assembly.GetType returns Nothing for an unknown name, which leaves the early-return
            ' check unmet on the next call.
            gFileRemotingLoaderType = gAppDomainAssembly.GetType("Braletix.Common.Remoting2.afRemoteFilestoreLayer2")
        Else
            ' Unloading and clearing the domain lets the next construction start from scratch
            ' instead of reusing a domain that has no loader in it.
            AppDomain.Unload(gAppDomain)
            gAppDomain = Nothing
            Throw New Exception("afRemoteFilestoreLayer2 does not exist at: " & assemblypath)
        End If
        End SyncLock
    End Sub

    Overloads Function InsertFile(ByVal Filename As String, ByVal Viewname As String, ByVal PrimKey As String, ByVal ConnectionString As String) As FileStoreFileData
        If gUseDMZRemoting Then
            ' A lookup by name alone needs exactly one public InsertFile on the target; with
            ' overloads, GetMethod would throw AmbiguousMatchException.
            Dim mbinfo As MethodInfo = gFileRemotingLoaderType.GetMethod("InsertFile")
            ' Invoke binds arguments by position, so this order must match the target's parameter
            ' list.
            Dim inputs(3) As Object
            inputs(0) = Filename
            inputs(1) = Viewname
            inputs(2) = PrimKey
            inputs(3) = ConnectionString

            ' Exceptions thrown by the target arrive wrapped in TargetInvocationException.
            Return CType(mbinfo.Invoke(gFileRemotingLoader, inputs), FileStoreFileData)
        Else
            ' A new layer is created on each call, so this loader keeps no state between calls;
            ' anything that links calls must travel in the arguments.
            Dim oAFRemoteFilestoreLayer As New afRemoteFileStoreLayer
            Return oAFRemoteFilestoreLayer.InsertFile(Filename, Viewname, PrimKey, ConnectionString)
        End If

    End Function

    Overloads Sub InsertFileData(ByVal File As FileStoreFileData, ByVal Data() As Byte, ByVal Length As Integer, ByVal Done As Boolean)
        If gUseDMZRemoting Then
            ' The same name-only lookup applies here; Length and Done are passed through
            ' unchanged.
            Dim mbinfo As MethodInfo = gFileRemotingLoaderType.GetMethod("InsertFileData")
            Dim inputs(3) As Object
            inputs(0) = File
            inputs(1) = Data
            inputs(2) = Length
            inputs(3) = Done
            mbinfo.Invoke(gFileRemotingLoader, inputs)
        Else
            Dim oAFRemoteFilestoreLayer As New afRemoteFileStoreLayer
            oAFRemoteFilestoreLayer.InsertFileData(File, Data, Length, Done)
        End If
    End Sub

    Overloads Function GetFile(ByVal Viewname As String, ByVal PrimKey As String, ByVal ConnectionString As String) As FileStoreFileData
        If gUseDMZRemoting Then
            Dim mbinfo As MethodInfo = gFileRemotingLoaderType.GetMethod("GetFile")
            Dim inputs(2) As Object
            inputs(0) = Viewname
            inputs(1) = PrimKey
            inputs(2) = ConnectionString

            Return CType(mbinfo.Invoke(gFileRemotingLoader, inputs), FileStoreFileData)
        Else
            Dim oAFRemoteFilestoreLayer As New afRemoteFileStoreLayer
            Return oAFRemoteFilestoreLayer.GetFile(Viewname, PrimKey, ConnectionString)
        End If
    End Function

    Overloads Function GetFileData(ByVal File As FileStoreFileData, ByVal OffsetPosition As Long, ByVal MaxBufferSize As Integer) As Byte()
        If gUseDMZRemoting Then
            Dim mbinfo As MethodInfo = gFileRemotingLoaderType.GetMethod("GetFileData")
            Dim inputs(2) As Object
            inputs(0) = File
            inputs(1) = OffsetPosition
            inputs(2) = MaxBufferSize

            ' The result is cast back to Byte(); a Nothing result passes through as Nothing.
            Return CType(mbinfo.Invoke(gFileRemotingLoader, inputs), Byte())
        Else
            Dim oAFRemoteFilestoreLayer As New afRemoteFileStoreLayer
            Return oAFRemoteFilestoreLayer.GetFileData(File, OffsetPosition, MaxBufferSize)
        End If
    End Function

End Class
