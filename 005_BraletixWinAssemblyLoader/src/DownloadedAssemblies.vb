Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Reflection
Imports System.Deployment.Application
Imports Braletix.Common

''' <summary>
''' Holds a collection of downloaded assemblies
''' </summary>
<Serializable()>
<XmlRoot("DownloadedAssemblies")>
Public NotInheritable Class DownloadedAssemblies
    Implements ICollection(Of DownloadedAssembly)

    ''' <summary>
    ''' Backing list for every collection member; enumeration, lookups and cleanup all walk it in
    ''' its current order.
    ''' </summary>
    Private gAssemblies As New List(Of DownloadedAssembly)
    ''' <summary>
    ''' The process-wide instance; Load swaps it for the one read from disk, so callers should read
    ''' Instance again after each Load.
    ''' </summary>
    Private Shared gInstance As DownloadedAssemblies = New DownloadedAssemblies


    Public Shared ReadOnly Property ConfigFileName() As String
        Get
            ' Reading this property creates the private bin folder if it is missing. The file sits
            ' in the per-service root, not in a status subfolder.
            Return IO.Path.Combine(AssemblyStore.VerifyPrivateBinPath, "DownloadedAssemblies.xml")
        End Get
    End Property

    Private Sub New()

    End Sub

    ''' <summary>
    ''' Gets the latest downloaded assembly
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal pAssemblyName As String) As DownloadedAssembly
        Get
            Dim result As DownloadedAssembly = Nothing
            ' Returns the first record whose full assembly name matches, whatever its version, or
            ' Nothing if none matches.
            For Each entry As DownloadedAssembly In Me
                If entry.AssemblyName = pAssemblyName Then
                    result = entry
                    Exit For
                End If
            Next
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Gets the specified downloaded assembly
    ''' </summary>
    Public Function GetAssembly(ByVal pAssemblyName As String,
                                ByVal pMajorVersion As Integer,
                                ByVal pMinorVersion As Integer) As DownloadedAssembly
        Dim result As DownloadedAssembly = Nothing
        ' Only an exact match on name, major and minor version is returned. Otherwise the result
        ' stays Nothing.
        For Each entry As DownloadedAssembly In Me
            With entry
                If .AssemblyName = pAssemblyName AndAlso
                    .MajorVersion = pMajorVersion AndAlso
                    .MinorVersion = pMinorVersion Then

                    Return entry
                End If
            End With
        Next
        Return result
    End Function

    ''' <summary>
    ''' Gets the singleton config for assemblies
    ''' </summary>
    Public Shared ReadOnly Property Instance() As DownloadedAssemblies
        Get
            Return gInstance
        End Get
    End Property

    ''' <summary>
    ''' Saves the configuration of downloaded assemblies
    ''' </summary>
    Friend Sub Save()
        ' The file is overwritten, not appended, with the whole list serialized as UTF-8 XML.
        Using writer As New StreamWriter(ConfigFileName, False, System.Text.Encoding.UTF8)
            Dim serializer As New XmlSerializer(GetType(DownloadedAssemblies))
            serializer.Serialize(writer, Me)
        End Using
    End Sub

    ''' <summary>
    ''' Loads the configuration of downloaded assemblies
    ''' </summary>
    Public Shared Sub Load()
        ' When the file is missing, the current in-memory instance is kept unchanged.
        If File.Exists(ConfigFileName) Then
            Dim s As String = My.Computer.FileSystem.ReadAllText(ConfigFileName)
            Try
                ' If the file cannot be deserialized, the catch below keeps the previous instance,
                ' so a corrupt file acts like an empty or stale list until the next Save.
                gInstance = CType(Common.Serialization.DeSerializeObject(s, GetType(DownloadedAssemblies)), DownloadedAssemblies)
                ' Pruning right after loading can delete old files and rewrite the XML file,
                ' because Remove saves.
                gInstance.CleanUpPreviousVersions()
            Catch
                'Corrupted file
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Adds a new downloaded assembly
    ''' </summary>
    Public Sub Add(ByVal pProjectName As String,
                   ByVal pFileName As String,
                   ByVal pAssemblyName As String,
                   ByVal pMajorVersion As Integer,
                   ByVal pMinorVersion As Integer,
                   ByVal pStatus As AssemblyStatus,
                   Optional ByVal pUsesRoot As Boolean = False)
        ' Older versions of the same project are removed first. For example, with 2.3 recorded,
        ' adding 2.5 drops 2.3 and its file, while adding 2.1 keeps 2.3. No duplicate check
        ' happens here.
        CleanUpPreviousVersions(pProjectName, pMajorVersion, pMinorVersion)
        Me.Add(New DownloadedAssembly() With {.ProjectName = pProjectName,
                                              .FileName = pFileName,
                                              .AssemblyName = pAssemblyName,
                                              .MajorVersion = pMajorVersion,
                                              .MinorVersion = pMinorVersion,
                                              .Status = pStatus,
                                              .UsesRoot = pUsesRoot})
        ' Each Add is written to disk at once, so a crash does not lose the record of a file
        ' already downloaded.
        Save()
    End Sub

    ''' <summary>
    ''' Cleans up previous Major/Minor combinations
    ''' </summary>
    Private Sub CleanUpPreviousVersions()
        Dim latestVersions As New Dictionary(Of String, DownloadedAssembly)
        Dim cleanUpList As New List(Of DownloadedAssembly)
        ' Sorting first lets the loop see the versions of each project in list order. An entry
        ' that comes after a higher version of its project is neither kept as latest nor removed.
        gAssemblies.Sort()
        For Each entry As DownloadedAssembly In gAssemblies
            If latestVersions.ContainsKey(entry.ProjectName) Then
                Dim latestAssembly As DownloadedAssembly = latestVersions.Item(entry.ProjectName)
                ' With A 1.2, A 1.5 and A 2.0 in that order, 1.2 and then 1.5 are replaced as
                ' latest and removed, leaving only 2.0. Project names are compared
                ' case-sensitively here.
                If latestAssembly.MajorVersion < entry.MajorVersion OrElse
                   (latestAssembly.MajorVersion = entry.MajorVersion AndAlso
                   latestAssembly.MinorVersion < entry.MinorVersion) Then

                    cleanUpList.Add(latestAssembly)
                    latestVersions.Item(entry.ProjectName) = entry
                End If
            Else
                latestVersions.Add(entry.ProjectName, entry)
            End If
        Next
        ' Removal happens after the loop, so the list is not changed while it is enumerated.
        If cleanUpList.Count > 0 Then
            Remove(cleanUpList)
        End If
    End Sub

    ''' <summary>
    ''' Cleans up previous Major/Minor combinations of the given project and version
    ''' </summary>
    ''' <param name="pProjectName">The project to clean up</param>
    ''' <param name="pMajorVersion">The major version up to which clean up must be executed</param>
    ''' <param name="pMinorVersion">The minor version up to which clean up must be executed</param>
    Private Sub CleanUpPreviousVersions(ByVal pProjectName As String,
                                        ByVal pMajorVersion As Integer,
                                        ByVal pMinorVersion As Integer)

        Dim cleanUpList = New List(Of DownloadedAssembly)
        gAssemblies.Sort()
        For Each entry As DownloadedAssembly In gAssemblies
            ' Project names are compared ignoring case. Only entries strictly below the given
            ' version are removed, so an entry with the same major and minor survives.
            If entry.ProjectName.Equals(pProjectName, StringComparison.OrdinalIgnoreCase) Then
                If entry.MajorVersion < pMajorVersion OrElse
                   (entry.MajorVersion = pMajorVersion AndAlso
                   entry.MinorVersion < pMinorVersion) Then

                    cleanUpList.Add(entry)
                End If
            End If
        Next
        If cleanUpList.Count > 0 Then
            Remove(cleanUpList)
        End If
    End Sub

    ''' <summary>
    ''' Drops every root-installed record whose major version differs from the server's current one,
    ''' whether the server's version is higher or lower, and deletes its file.
    ''' </summary>
    Public Sub CleanupRootLibraries()
        Dim cleanUpList As New List(Of DownloadedAssembly)
        ' the server versions
        Dim serverVersions As New Dictionary(Of String, Integer)
        ' The remote assemblies to check
        Dim procs As New List(Of Data.afProcedureCall)
        For Each entry In gAssemblies
            If entry.UsesRoot Then
                ' One call is queued per root library, and all calls run as a single batch below.
                Dim procCall As New Data.afProcedureCall("sstp_Assemblies_GetCurrentAssembly")
                procCall.Parameters.Add("AssemblyName", entry.AssemblyName)
                procCall.Timeout = 3600
                procs.Add(procCall)
            End If
        Next
        ' We get the server versions
        Dim ds As DataSet
        If procs.Count = 0 Then
            Return
        End If
        ' Each call is expected to yield its own table. Empty tables are skipped, so libraries the
        ' server no longer knows are kept.
        ds = Data.afAccessLayer.ExecProcedures(procs.ToArray)
        If ds.Tables.Count = 0 Then
            Return
        End If
        For Each dt As DataTable In ds.Tables
            If dt.Rows.Count > 0 Then
                ' The name returned by the server is the key, so it must match the stored full
                ' name exactly for the comparison below to apply.
                serverVersions.Add(dt.Rows(0)("AssemblyName").ToString, CInt(dt.Rows(0)("MajorVersion")))
            End If
        Next
        For Each entry In gAssemblies
            If entry.UsesRoot AndAlso
                serverVersions.ContainsKey(entry.AssemblyName) AndAlso
                serverVersions(entry.AssemblyName) <> entry.MajorVersion Then
                cleanUpList.Add(entry)
            End If
        Next
        If cleanUpList.Count > 0 Then
            Remove(cleanUpList)
        End If
    End Sub

    ''' <summary>
    ''' Removes each item, deleting its file where possible, then saves the list once.
    ''' </summary>
    Private Sub Remove(ByVal pAssemblies As IEnumerable(Of DownloadedAssembly))
        For Each entry As DownloadedAssembly In pAssemblies
            Remove(entry)
        Next
        Save()
    End Sub

    ''' <summary>
    ''' Matches by full assembly name alone, so any recorded version counts.
    ''' </summary>
    Public Function Contains(ByVal pAssemblyName As String) As Boolean
        For Each entry As DownloadedAssembly In gAssemblies
            If entry.AssemblyName = pAssemblyName Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Verfies if the given assembly has already been downloaded
    ''' </summary>
    Public Function Contains(ByVal pAssemblyName As String,
                              ByVal pMajorVersion As Integer,
                              ByVal pMinorVersion As Integer) As Boolean
        For Each entry As DownloadedAssembly In gAssemblies
            With entry
                If .AssemblyName = pAssemblyName AndAlso
                    .MajorVersion = pMajorVersion AndAlso
                    .MinorVersion = pMinorVersion Then

                    Return True
                End If
            End With
        Next
        Return False
    End Function

#Region "ICollection"

    ''' <summary>
    ''' Adds to the list only, with no version cleanup and no save, unlike the Add overload above.
    ''' </summary>
    Public Sub Add(ByVal item As DownloadedAssembly) Implements System.Collections.Generic.ICollection(Of DownloadedAssembly).Add
        gAssemblies.Add(item)
    End Sub

    Public Sub Clear() Implements System.Collections.Generic.ICollection(Of DownloadedAssembly).Clear
        gAssemblies.Clear()
    End Sub

    Public Function Contains(ByVal item As DownloadedAssembly) As Boolean Implements System.Collections.Generic.ICollection(Of DownloadedAssembly).Contains
        Return gAssemblies.Contains(item)
    End Function

    Public Sub CopyTo(ByVal array() As DownloadedAssembly, ByVal arrayIndex As Integer) Implements System.Collections.Generic.ICollection(Of DownloadedAssembly).CopyTo
        gAssemblies.CopyTo(array, arrayIndex)
    End Sub

    Public ReadOnly Property Count() As Integer Implements System.Collections.Generic.ICollection(Of DownloadedAssembly).Count
        Get
            Return gAssemblies.Count
        End Get
    End Property

    Public ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.Generic.ICollection(Of DownloadedAssembly).IsReadOnly
        Get
            Return False
        End Get
    End Property

    Public Function Remove(ByVal item As DownloadedAssembly) As Boolean Implements System.Collections.Generic.ICollection(Of DownloadedAssembly).Remove
        ' Satellite resource files are deleted only for ClickOnce-deployed clients.
        If ApplicationDeployment.IsNetworkDeployed = True Then
            'Remove any version dependent Satellite Assemblies
            RemoveSatelliteAssemblies(item.AssemblyName)
        End If

        Dim assemblyFile As String
        Dim assemblyPath As String
        ' The file is looked for in the executable's folder for root libraries when no shared path
        ' is set. In every other case it is looked for in the private bin root, not in a status
        ' subfolder.
        If item.UsesRoot AndAlso String.IsNullOrEmpty(UserSession.SharedBinPath) Then
            assemblyPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly.Location)
        Else
            assemblyPath = AssemblyStore.VerifyPrivateBinPath
        End If
        assemblyFile = System.IO.Path.Combine(assemblyPath,
                                              item.FileName)
        ' A missing file only drops the record. If the delete fails, for example because the file
        ' is loaded and locked, the record stays and False is returned so a later cleanup can try
        ' again.
        If Not File.Exists(assemblyFile) Then
            Return gAssemblies.Remove(item)
        Else
            Try
                File.Delete(assemblyFile)
                Return gAssemblies.Remove(item)
            Catch ex As Exception
            End Try
        End If
        Return False
    End Function

    ''' <summary>
    ''' Deletes "&lt;simple name&gt;.resources.dll" from every direct subfolder of the executable's
    ''' folder. The name must contain a comma, and delete errors are ignored file by file.
    ''' </summary>
    Private Shared Sub RemoveSatelliteAssemblies(ByVal pAssemblyName As String)
        'Remove any version dependent Satellite Assemblies
        Dim paths As IO.DirectoryInfo() = Directory.GetParent(Assembly.GetEntryAssembly.Location).GetDirectories
        Dim lAsmName As String = pAssemblyName.Substring(0, pAssemblyName.IndexOf(","c)) & ".resources.dll"
        For Each lPath As IO.DirectoryInfo In paths
            Dim assemblyPath As String = IO.Path.Combine(lPath.FullName, lAsmName)
            If File.Exists(assemblyPath) Then
                Try
                    File.Delete(assemblyPath)
                Catch ex As Exception
                End Try
            End If
        Next
    End Sub

#End Region

#Region "IEnumerable"

    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of DownloadedAssembly) Implements System.Collections.Generic.IEnumerable(Of DownloadedAssembly).GetEnumerator
        ' Enumerates the live list, so the list must not be changed while a For Each over the
        ' collection is running.
        Return gAssemblies.GetEnumerator
    End Function

    Public Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return gAssemblies.GetEnumerator
    End Function

#End Region

End Class
