' Resolves assemblies the runtime cannot find by itself, acting as a handler for the application
' domain's AssemblyResolve event. Lookup tables loaded from XML streams by Init and InitForwarding
' map a simple assembly name either to a ClickOnce file group or to a replacement file name.
' Resolve tries, in order, a DLL beside the entry assembly or in the private bin path, a forwarded
' file, a ClickOnce group download, and finally AssemblyStore. When one particular assembly
' resolves, ReinitResolver fetches a resolver instance from it through reflection, copies both
' tables into it and hands the event over to that instance.
Imports System.IO
Imports System.Collections.Generic
Imports System.Resources
Imports System.Reflection
Imports System.Deployment.Application
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports Braletix.Common

''' <summary>
''' Resolve required AssemblieS.
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class AssemblyResolverInt
    Inherits _
    MarshalByRefObject

#Region " Public "


    ''' <summary>
    ''' Created once when the class is first used; the protected constructor leaves any further
    ''' instances to derived types.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As AssemblyResolverInt
        Get
            Return gInstance
        End Get
    End Property

    ''' <summary>
    ''' Stored only; this class never reads it, so any use is up to derived classes.
    ''' </summary>
    Public Property CanSetStatus() As Boolean
        Get
            Return gCanSetStatus
        End Get
        Set(ByVal Value As Boolean)
            gCanSetStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' Set by ReinitResolver to the resolver taken from the loaded assembly, which can be Nothing
    ''' if that assembly's Instance property returned Nothing.
    ''' </summary>
    Public Shared Property Current() As AssemblyResolverInt
        Get
            Return gCurrent
        End Get
        Protected Set(ByVal value As AssemblyResolverInt)
            gCurrent = value
        End Set
    End Property

#End Region

#Region " Constructors"

    ''' <summary>
    ''' It's a singleton class
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub New()
        MyBase.New()
    End Sub

#End Region

#Region " Shared"

    Private Shared gCurrent As AssemblyResolverInt
    ''' <summary>
    ''' Full names currently being resolved, shared by every instance; a name already present makes
    ''' Resolve return Nothing, so a load that raises the event again for the same assembly does not
    ''' recurse.
    ''' </summary>
    Private Shared gResolverHeap As New List(Of String)
    Private Shared ReadOnly gInstance As New AssemblyResolverInt()

#End Region

#Region " Private "

    ''' <summary>
    ''' Simple assembly name to ClickOnce file group name.
    ''' </summary>
    Private gClickOnceMapping As New Dictionary(Of String, String)
    ''' <summary>
    ''' Simple assembly name to the replacement file name, which is looked up under the startup
    ''' folder.
    ''' </summary>
    Private gForwardMapping As New Dictionary(Of String, String)
    Private gCanSetStatus As Boolean


#End Region

#Region " Protected "

    ''' <summary>
    ''' Replaces rather than merges: both tables are cleared, then filled from the given
    ''' dictionaries, whose keys are already unique, so Add cannot hit a duplicate.
    ''' </summary>
    Protected Sub Init(ByVal pClickOnceMapping As Dictionary(Of String, String), ByVal pForwardMapping As Dictionary(Of String, String))
        Me.gClickOnceMapping.Clear()
        For Each item As KeyValuePair(Of String, String) In pClickOnceMapping
            Me.gClickOnceMapping.Add(item.Key, item.Value)
        Next

        Me.gForwardMapping.Clear()
        For Each item As KeyValuePair(Of String, String) In pForwardMapping
            Me.gForwardMapping.Add(item.Key, item.Value)
        Next
    End Sub

#End Region

#Region " Public Methods"


    Public Sub Init(ByVal pXmlData As Stream)
        Dim deployInfoList As New List(Of AssemblyDeployInfo)
        Dim deployInfoXML As New XmlSerializer(deployInfoList.GetType())

        ' Entries are merged into the existing table, and a repeated name overwrites the earlier
        ' group because the indexer is used instead of Add.
        deployInfoList = CType(deployInfoXML.Deserialize(pXmlData), List(Of AssemblyDeployInfo))
        For Each deployInfoItem As AssemblyDeployInfo In deployInfoList
            Me.gClickOnceMapping.Item(deployInfoItem.Name) = deployInfoItem.Group
        Next
    End Sub
    Public Sub InitForwarding(ByVal pXmlData As Stream)
        Dim forwardInfoList As New List(Of AssemblyForwardInfo)
        Dim forwardInfoXML As New XmlSerializer(forwardInfoList.GetType())
        forwardInfoList = CType(forwardInfoXML.Deserialize(pXmlData), List(Of AssemblyForwardInfo))
        For Each forwardInfoItem As AssemblyForwardInfo In forwardInfoList
            ' Follows the same merge rule as Init: the last entry for an old assembly name wins.
            Me.gForwardMapping.Item(forwardInfoItem.OldAssembly) = forwardInfoItem.NewAssembly
        Next

    End Sub

    Public Overridable Function Resolve(ByVal pSender As Object, ByVal pArgs As System.ResolveEventArgs) As System.Reflection.Assembly
        If pArgs Is Nothing Then Return Nothing
        Dim fullAssemblyName As String = pArgs.Name


        Dim assembly As System.Reflection.Assembly = Nothing
        Dim assemblyName As String
        Dim assemblyFileName As String
        Dim fwAssemblyName As String
        Dim fwAssemblyPath As String
        Dim groupName As String

        ' The lock is on a shared list, so resolutions on all threads run one at a time; a nested
        ' event on the same thread re-enters the lock and is stopped by the Contains check
        ' instead.
        SyncLock gResolverHeap
            If gResolverHeap.Contains(fullAssemblyName) Then
                'Stop recursive calls.
                Return Nothing
            End If

            'Entered the resolver. There is a 3 phase process. You can stop at any stage.
            gResolverHeap.Add(fullAssemblyName)

            'Determine the DLL name.
            assemblyName = pArgs.Name.Split(","c)(0)

            'Check for exclusions. Some times, when the dll is missing, .NET bombs because of the following.
            If (assemblyName.EndsWith("DataDynamics.Licenses") _
                        OrElse assemblyName.StartsWith("System.")) _
                            Then

                Return Nothing
            End If

            SetStatus(String.Format("Loading {0}...", assemblyName))

            'Check for the existence of the file.
            assemblyFileName = Path.Combine(Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly().Location), assemblyName & ".dll")
            ' The private bin path is tried only when the file is missing beside the entry
            ' assembly and a shared bin path is set; if the file is missing there too, the
            ' branches below decide.
            If Not File.Exists(assemblyFileName) AndAlso Not String.IsNullOrEmpty(UserSession.SharedBinPath) Then
                assemblyFileName = Path.Combine(AssemblyStore.VerifyPrivateBinPath(), assemblyName & ".dll")
            End If
            If File.Exists(assemblyFileName) Then
                Try
                    ' Loads by the identity read from the file's manifest rather than by path.
                    assembly = System.Reflection.Assembly.Load(System.Reflection.AssemblyName.GetAssemblyName(assemblyFileName))
                Catch
                    ' The name is taken off the list before rethrowing, so a later request for the
                    ' same assembly is not blocked.
                    gResolverHeap.Remove(fullAssemblyName)
                    ClearStatus()
                    Throw
                End Try
            ElseIf Me.gForwardMapping.ContainsKey(assemblyName) Then
                'Check for forwarding
                fwAssemblyName = gForwardMapping(assemblyName)

                ' If the forwarded file is missing, assembly stays Nothing and the store lookup
                ' below runs.
                fwAssemblyPath = Path.Combine(Application.StartupPath, fwAssemblyName)
                If File.Exists(fwAssemblyPath) Then
                    Try
                        assembly = System.Reflection.Assembly.Load(System.Reflection.AssemblyName.GetAssemblyName(fwAssemblyPath))
                    Catch
                        gResolverHeap.Remove(fullAssemblyName)
                        ClearStatus()
                        Throw
                    End Try
                End If

            ElseIf ApplicationDeployment.IsNetworkDeployed AndAlso Me.gClickOnceMapping.ContainsKey(assemblyName) Then
                'Check the click once mapping.
                'Finally, just try to download the needed DLL file from the server through click once.

                groupName = Me.gClickOnceMapping(assemblyName)

                Try
                    ' This only downloads the group and loads nothing, so assembly stays Nothing
                    ' and the store lookup runs next; a failed download shows a message instead of
                    ' throwing.
                    ApplicationDeployment.CurrentDeployment.DownloadFileGroup(groupName)
                Catch ex As DeploymentException
                    ClearStatus()
                    MessageBox.Show("Could not download file group from Web server. Contact administrator. Group name: " & groupName & "; DLL name: " & assemblyName)
                End Try
            End If

            'Check for self contained assembly.
            If assembly Is Nothing Then
                Try
                    ' Any failure from the store is treated as not found.
                    assembly = AssemblyStore.GetLibrary(fullAssemblyName)
                Catch
                    assembly = Nothing
                End Try
            End If

            'Replace internal methods.
            If assembly IsNot Nothing AndAlso TypeOf Me Is AssemblyResolverInt _
                AndAlso assemblyName.Equals("Braletix.Win") Then
                ' Once Braletix.Win itself resolves, the resolver it contains takes over.
                Me.ReinitResolver(assembly)
            End If

            gResolverHeap.Remove(fullAssemblyName)
        End SyncLock
        ClearStatus()
        ' Returning Nothing leaves the runtime to report the load failure itself.
        Return assembly

    End Function

    Private Sub ReinitResolver(ByVal pAssembly As System.Reflection.Assembly)
        ' The resolved assembly must expose this type with a public shared Instance property;
        ' otherwise the handover is skipped and this resolver stays registered.
        Dim resolverType As Type = pAssembly.GetType("Braletix.Win.AssemblyLoader.AssemblyResolver")
        If resolverType Is Nothing Then Return
        Dim instanceProperty As PropertyInfo = resolverType.GetProperty("Instance", System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public)
        If instanceProperty Is Nothing Then Return

        ' The cast requires the returned object to be an AssemblyResolverInt or a type derived
        ' from it.
        Dim instance As AssemblyResolverInt = CType(instanceProperty.GetValue(Nothing, Nothing), AssemblyResolverInt)
        Current = instance
        If instance Is Nothing Then Return

        instance.Init(gClickOnceMapping, gForwardMapping)

        ' This instance's handler is removed and the new one added, so later events go only to the
        ' new resolver; the current call still completes and returns its assembly.
        RemoveHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf Resolve
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf instance.Resolve
    End Sub

    ''' <summary>
    ''' Empty hooks that derived classes override to show progress: SetStatus receives a "Loading
    ''' name..." text, and ClearStatus runs after a lookup finishes and before any rethrow.
    ''' </summary>
    Protected Overridable Sub ClearStatus()

    End Sub

    Protected Overridable Sub SetStatus(ByVal pMessage As String)

    End Sub


#End Region

End Class
