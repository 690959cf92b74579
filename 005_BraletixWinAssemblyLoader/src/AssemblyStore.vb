Imports System.Threading
Imports System.Deployment.Application
Imports Braletix.Common
Imports Braletix.Common.Data
Imports Braletix.Common.Data.Parameters
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.ServiceProcess
Imports System.Reflection
Imports System.Security.Principal

''' <summary>
''' Host class for loading assemblies
''' </summary>
Public NotInheritable Class AssemblyStore

    Private Shared gIsInTerminalServer As Boolean?

    ''' <summary>
    ''' Private so the type is only used through its shared members.
    ''' </summary>
    Private Sub New()

    End Sub

    ''' <summary>
    ''' Verify if this application is being executed in a Terminal Server
    ''' </summary>
    Private Shared ReadOnly Property IsInTerminalServer() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Local path to where assemblies will be stored
    ''' </summary>
    Public Shared ReadOnly Property PrivateBinPath() As String
        Get
            Dim result As String
            If ApplicationDeployment.IsNetworkDeployed = False Then
                ' IsInTerminalServer returns True, so the shared folder is chosen whenever
                ' UserSession.SharedBinPath is non-empty, and each Windows user then gets a
                ' subfolder of it.
                If Not String.IsNullOrEmpty(UserSession.SharedBinPath) AndAlso IsInTerminalServer Then
                    result = UserSession.SharedBinPath
                    Dim userName As String = WindowsIdentity.GetCurrent.Name
                    userName = Regex.Replace(userName, "[^\w\d]+", "_")
                    result = IO.Path.Combine(result, userName)
                Else
                    ' Without a shared path, files go under two fixed subfolders of the user's
                    ' local application data folder.
                    result = String.Join(Path.DirectorySeparatorChar, Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Fabrikam", "CR3")
                End If
            Else
                ' A ClickOnce-deployed client keeps its files in an "Objects" folder beside the
                ' executable instead.
                result = IO.Path.Combine(Application.StartupPath, "Objects")
            End If

            ' Appending the service name gives each service its own folder, and therefore its own
            ' DownloadedAssemblies.xml, under the same root.
            If Not String.IsNullOrEmpty(UserSession.Service.Name) Then
                result = IO.Path.Combine(result, UserSession.Service.Name)
            End If
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Loads the configuration of downloaded assemblies
    ''' </summary>
    Public Shared Sub Load()
        DownloadedAssemblies.Load()
    End Sub

    ''' <summary>
    ''' Saves the configuration of downloaded assemblies
    ''' </summary>
    Public Shared Sub Save()
        DownloadedAssemblies.Instance.Save()
    End Sub

    ''' <summary>
    ''' Verifies if the path to download exists, if not creates it
    ''' </summary>
    ''' <returns>The path to download the assemblies</returns>
    Friend Shared Function VerifyPrivateBinPath() As String
        ' PrivateBinPath is recomputed on each read, so the folder that is created is the one for
        ' the current UserSession values.
        If Not Directory.Exists(PrivateBinPath) Then
            Directory.CreateDirectory(PrivateBinPath)
        End If

        Return PrivateBinPath
    End Function

    ''' <summary>
    ''' Gets the path to the assembly, according to its status
    ''' </summary>
    ''' <param name="pStatus">Status of the assembly</param>
    ''' <returns>The path to an assembly</returns>
    Private Shared Function BuildAssemblyPath(ByVal pStatus As AssemblyStatus) As String
        ' Everything returned here sits below the private bin path, which is created first if it
        ' is missing.
        Dim result As String = VerifyPrivateBinPath()
        ' For Development the result is "<root>\Development\", for Test "<root>\Test\", and for
        ' Production "<root>\". Any other value returns the root with no trailing separator, which
        ' Path.Combine in the callers still handles.
        Select Case pStatus
            Case AssemblyStatus.Development
                result &= WrapPath("Development")
            Case AssemblyStatus.Test
                result &= WrapPath("Test")
            Case AssemblyStatus.Production
                result &= Path.DirectorySeparatorChar
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Wraps a path with the directory separator characters
    ''' </summary>
    ''' <param name="pPath">The path to where wrap the separator characters</param>
    ''' <returns>The path wrapped with separator characters</returns>
    Private Shared Function WrapPath(ByVal pPath As String) As String
        Return Path.DirectorySeparatorChar & pPath & Path.DirectorySeparatorChar
    End Function

    ''' <summary>
    ''' Builds the file name including version information
    ''' </summary>
    Private Shared Function BuildName(ByVal pFileName As String,
                                      ByVal pMajorVersion As Integer,
                                      ByVal pMinorVersion As Integer) As String
        ' The directory and extension are dropped before the version is added, so "Orders.dll"
        ' with 3 and 7 becomes "Orders.v3.7.dll".
        Return String.Format("{0}.v{1}.{2}.dll",
                             IO.Path.GetFileNameWithoutExtension(pFileName),
                             pMajorVersion,
                             pMinorVersion)
    End Function

    ''' <summary>
    ''' Clears the data layer cache
    ''' </summary>
    Private Shared Sub ClearCache()
        Common.Data.afAccessLayer.ClearCache()
    End Sub

    ''' <summary>
    ''' Gets the most recently published assembly
    ''' </summary>
    Public Shared Function GetAssembly(ByVal pProjectName As String,
                                       ByVal pAssemblyName As String,
                                       ByVal pMajorVersion As Integer,
                                       ByVal pMinorVersion As Integer,
                                       ByVal pStatus As AssemblyStatus) As Assembly
        ' The list is reloaded from disk so that records written by other processes are seen, and
        ' older versions are pruned on the way.
        DownloadedAssemblies.Load()
        Dim downloaded As DownloadedAssemblies = DownloadedAssemblies.Instance
        Dim result As Assembly = Nothing
        ' A local copy is used only when a record matches the exact name, major and minor version.
        ' Its folder comes from the caller's pStatus, not from the status stored in the record.
        If downloaded.Contains(pAssemblyName, pMajorVersion, pMinorVersion) Then
            Dim entry = downloaded.GetAssembly(pAssemblyName, pMajorVersion, pMinorVersion)
            Dim assemblyPath As String = IO.Path.Combine(BuildAssemblyPath(pStatus),
                                                         entry.FileName)
            ' A Nothing result here means the file is neither loaded nor present on disk, and it
            ' leads to a fresh download.
            result = GetAssembly(pAssemblyName, assemblyPath)
        End If

        If result Is Nothing Then

            Dim newAssemblyName As AssemblyName = New AssemblyName(pAssemblyName)
            ' Only the major version is sent, so the server chooses the minor version. The
            ' download also records the assembly in DownloadedAssemblies.
            newAssemblyName.CodeBase = DownloadAssembly(pProjectName, pAssemblyName, pMajorVersion)

            ' The data layer cache is cleared after each download, right before the new file is
            ' loaded.
            ClearCache()
            result = Assembly.Load(newAssemblyName)
            ' If no assembly is returned, the resource message formatted with the requested name
            ' is raised as a FileNotFoundException.
            If result Is Nothing Then
                Throw New FileNotFoundException(String.Format(My.Resources.NotFound, pAssemblyName))
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Downloads and saves an assembly
    ''' </summary>
    Private Shared Function DownloadAssembly(ByVal pProjectName As String,
                                             ByVal pAssemblyName As String,
                                             ByVal pMajorVersion As Integer) As String

        ' The procedure returns the assembly row in the first table. Because LoadSatellites is
        ' set, it may also return satellite resource rows for the user's UI culture in a second
        ' table.
        Dim procCall As New afProcedureCall("sstp_WinClient_LoadAssembly")
        With procCall.Parameters
            .Add("AssemblyName",
                 pAssemblyName,
                 SqlDbType.NVarChar,
                 255)
            .Add("UICulture",
                 UserSession.User.UICulture)
            .Add("MajorVersion",
                 pMajorVersion)
            .Add("LoadSatellites",
                 1)
        End With
        ' This procedure can take a long time to process
        procCall.Timeout = 3600

        Dim dsAssembly As DataSet = afAccessLayer.ExecProcedure(procCall)
        ' An empty result means the server does not know the name. A row with no AssemblyData
        ' means the assembly exists but has no published binary.
        If dsAssembly.Tables(0).Rows.Count = 0 Then
            Throw New ArgumentException(String.Format(My.Resources.InvalidName, pAssemblyName))
        End If
        Dim assemblyRow As DataRow = dsAssembly.Tables(0).Rows(0)
        If assemblyRow("AssemblyData") Is DBNull.Value OrElse assemblyRow("AssemblyData") Is Nothing Then
            Throw New AssemblyLoaderException(ExceptionType.NotPublished, pAssemblyName, Nothing)
        End If

        ' The status comes from the server row, so the file may land in a different status folder
        ' than the one the caller asked GetAssembly for.
        Dim status As AssemblyStatus = AssemblyStatusHelper.GetStatusFromString(assemblyRow("Status").ToString)
        Dim assemblyPath As String = BuildAssemblyPath(status)
        If Not Directory.Exists(assemblyPath) Then
            Directory.CreateDirectory(assemblyPath)
        End If
        Dim minorVersion As Integer = CInt(assemblyRow("MinorVersion"))
        ' For example, FileName "Orders.dll", major 3 and server minor 7 are written as
        ' "Orders.v3.7.dll".
        Dim fileName As String = BuildName(CStr(assemblyRow("FileName")), pMajorVersion, minorVersion)
        Dim filePath As String = IO.Path.Combine(assemblyPath, fileName)

        ' FileMode.Create replaces any earlier file with the same version name. FileShare.Read
        ' lets other readers open it while it is being written.
        Dim writer As New BinaryWriter(New FileStream(filePath, FileMode.Create, FileAccess.Write, FileShare.Read))
        Using writer
            Dim data As Byte() = DirectCast(assemblyRow("AssemblyData"), Byte())
            ' Boolean.Parse accepts only the text "True" or "False" (any case), so the Compressed
            ' column must hold a boolean or that text.
            If Boolean.Parse(CStr(assemblyRow("Compressed"))) Then
                writer.Write(Braletix.Common.Compression.Decompress(data))
            Else
                writer.Write(data)
            End If
        End Using
        ' A record with the same name and version is dropped first, so the list never holds two
        ' entries for one triple.
        If DownloadedAssemblies.Instance.Contains(pAssemblyName,
                                                  pMajorVersion,
                                                  minorVersion) Then
            DownloadedAssemblies.Instance.Remove(DownloadedAssemblies.Instance.GetAssembly(pAssemblyName,
                                                                                           pMajorVersion,
                                                                                           minorVersion))
        End If
        ' Adding also removes older versions of the same project and saves the list to disk.
        DownloadedAssemblies.Instance.Add(pProjectName,
                                          fileName,
                                          pAssemblyName,
                                          pMajorVersion,
                                          minorVersion,
                                          status)
        If dsAssembly.Tables.Count > 1 Then
            ' The simple name is the text before the first comma, so pAssemblyName must be a full
            ' name such as "Orders, Version=...". Without a comma, IndexOf returns -1 and
            ' Substring throws.
            Dim satelliteFileName As String = pAssemblyName.Substring(0, pAssemblyName.IndexOf(","c)) & ".resources.dll"
            ' Satellites go into culture subfolders next to the entry executable, for example
            ' "<exe folder>\de-DE\Orders.resources.dll".
            Dim binPath As String = Directory.GetParent(Assembly.GetEntryAssembly.Location).FullName
            For Each row As DataRow In dsAssembly.Tables(1).Rows
                Dim uiPath As String = IO.Path.Combine(binPath, row("UICulture").ToString)
                If Not Directory.Exists(uiPath) Then
                    Directory.CreateDirectory(uiPath)
                End If
                Dim satelliteFilePath As String = IO.Path.Combine(uiPath, satelliteFileName)
                Dim satelliteWriter As New BinaryWriter(New FileStream(satelliteFilePath, FileMode.Create, FileAccess.Write, FileShare.Read))
                Using satelliteWriter
                    satelliteWriter.Write(row("AssemblyData"))
                End Using
            Next
        End If
        ' The returned path becomes the CodeBase used by GetAssembly to load the main assembly.
        Return filePath
    End Function

    ''' <summary>
    ''' Obtains a library from the server
    ''' </summary>
    ''' <remarks>Only the production version is envisioned</remarks>
    Public Shared Function GetLibrary(ByVal pAssemblyName As String) As Assembly
        ' Framework assemblies are never looked up on the server, and the caller gets Nothing.
        If pAssemblyName.StartsWith("System.") Then
            Return Nothing
        End If

        DownloadedAssemblies.Load()
        Dim downloaded = DownloadedAssemblies.Instance

        Dim result As Assembly = Nothing
        ' Libraries are matched by full name only, whatever version is stored. Item returns the
        ' first matching record.
        If downloaded.Contains(pAssemblyName) Then
            Dim entry = downloaded.Item(pAssemblyName)
            ' The server version is 0 when the query fails or finds nothing, so the local copy is
            ' kept while the server is unreachable.
            Dim serverMajorVersion As Integer = GetLibraryDetails(pAssemblyName)
            ' For example, with server major 5 and local major 4 the local copy is skipped and
            ' version 5 is downloaded. With server major 4 or lower the local copy is used.
            If serverMajorVersion <= entry.MajorVersion Then
                Dim assemblyPath As String
                Dim libraryPath As String
                ' A root library is saved under the private path when a shared bin path is set.
                If entry.UsesRoot AndAlso String.IsNullOrEmpty(UserSession.SharedBinPath) Then
                    libraryPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly.Location)
                Else
                    libraryPath = BuildAssemblyPath(entry.Status)
                End If
                assemblyPath = IO.Path.Combine(libraryPath, entry.FileName)
                result = GetAssembly(pAssemblyName, assemblyPath)
            End If
        End If

        If result Is Nothing Then
            Dim assemblyPath As String = DownloadLibrary(pAssemblyName,
                                                         AssemblyStatus.Production)
            ' An empty path means the server had no row or no binary, and the caller gets Nothing
            ' rather than an exception.
            If String.IsNullOrEmpty(assemblyPath) Then
                Return Nothing
            End If
            Dim newAssemblyName = New AssemblyName(pAssemblyName)
            newAssemblyName.CodeBase = assemblyPath
            result = Assembly.Load(newAssemblyName)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Retrieves the current major version for a given assembly, from the server repository
    ''' </summary>
    Private Shared Function GetLibraryDetails(ByVal pAssemblyName As String) As Integer
        ' This is the same procedure DownloadLibrary uses, but without IncludeFileData, so only
        ' version details come back.
        Dim procCall As New Data.afProcedureCall("sstp_Assemblies_GetCurrentAssembly")
        procCall.Parameters.Add("AssemblyName", pAssemblyName)
        procCall.Timeout = 3600
        Dim dt As DataTable = Nothing
        Try
            dt = afAccessLayer.ExecProcedure(procCall).Tables(0)
        Catch ex As Exception
            Return 0
        End Try
        If dt.Rows.Count > 0 Then
            Return CInt(dt.Rows(0)("MajorVersion"))
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Downloads a library and stores it locally
    ''' </summary>
    Private Shared Function DownloadLibrary(ByVal pAssemblyName As String,
                                            Optional ByVal pStatus As AssemblyStatus = AssemblyStatus.Production) As String
        Dim procCall As New Data.afProcedureCall("sstp_Assemblies_GetCurrentAssembly")
        procCall.Parameters.Add("AssemblyName", pAssemblyName)
        ' IncludeFileData asks the server for the binary in AssemblyData, which the version check
        ' in GetLibraryDetails leaves out.
        procCall.Parameters.Add("IncludeFileData", 1)
        procCall.Timeout = 3600
        Dim dt As DataTable = afAccessLayer.ExecProcedure(procCall).Tables(0)
        If dt.Rows.Count = 0 Then
            Return Nothing
        End If
        Dim dr As DataRow = dt.Rows(0)
        If dr("AssemblyData") Is DBNull.Value OrElse dr("AssemblyData") Is Nothing Then
            Return Nothing
        End If

        ' Some librties should be installed @ Root, all assemblies
        ' coming from Developer Express company and also Velrevans
        ' CrystalDesktop reports won't load properly if the existing
        ' libraries aren't installed under entry point /bin directory 
        Dim isLibraryInReports As Boolean
        Dim libraryName As String = pAssemblyName.Split({","c}, 2)(0)

        ' A missing column or a DBNull value leaves the flag False instead of stopping the
        ' download.
        Try
            isLibraryInReports = CBool(dr("UsedInReports"))
        Catch ex As Exception
        End Try

        Dim isDevExpressLibrary As Boolean = libraryName.StartsWith("DevExpress.")
        Dim isVelrevansLibrary As Boolean = libraryName.StartsWith("Braletix.")

        ' Libraries used in Reports and those that purposessly start with
        ' 'DevExpress.'  or ' VelreVans3.' must be installed at entry point
        Dim installAtEntryPoint As Boolean = isLibraryInReports OrElse isDevExpressLibrary OrElse isVelrevansLibrary

        Dim libraryPath As String
        ' A root library goes to the executable's folder only when no shared bin path is set.
        ' Otherwise it goes to the status folder, though it keeps its unversioned name.
        If installAtEntryPoint AndAlso String.IsNullOrEmpty(UserSession.SharedBinPath) Then
            libraryPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly.Location)
        Else
            libraryPath = BuildAssemblyPath(pStatus)
        End If

        If Not System.IO.Directory.Exists(libraryPath) Then
            System.IO.Directory.CreateDirectory(libraryPath)
        End If
        ' Libraries are always tracked with minor version 0, so only the major version tells
        ' copies apart.
        Dim major = CInt(dr("MajorVersion"))
        Dim fileName As String

        ' Root-installed libraries keep their plain name, such as "Foo.Bar.dll", so that code
        ' loading them by name from the executable's folder finds them. Other libraries become
        ' "Foo.Bar.v5.0.dll" for major 5.
        fileName = libraryName & ".dll"

        ' Do not add major number to root installed libraries
        If Not installAtEntryPoint Then
            fileName = BuildName(fileName, major, 0)
        End If

        Dim filePath As String = IO.Path.Combine(libraryPath, fileName)
        Dim writer As New BinaryWriter(New FileStream(filePath, FileMode.Create, FileAccess.Write, FileShare.Read))
        Using writer
            Dim data As Byte() = CType(dr("AssemblyData"), Byte())
            ' A compressed assembly will be decompressed before writing it to disk
            If dr("Compressed") IsNot DBNull.Value AndAlso
                CBool(dr("Compressed")) Then
                writer.Write(Braletix.Common.Compression.Decompress(data))
            Else
                writer.Write(data)
            End If
        End Using

        ' Verify if assembly hasn't been added, so far
        If Not isDevExpressLibrary AndAlso
            Not DownloadedAssemblies.Instance.Contains(pAssemblyName,
                                                      major,
                                                      0) Then

            ' The library name serves as the project name, so each newer major version removes the
            ' older records and their files. UsesRoot is set only for report or "Braletix."
            ' libraries, matching the folder choice in GetLibrary and Remove.
            DownloadedAssemblies.Instance.Add(libraryName,
                                              fileName,
                                              pAssemblyName,
                                              major,
                                              0,
                                              pStatus,
                                              (isLibraryInReports Or isVelrevansLibrary))
        End If
        Return filePath
    End Function

    ''' <summary>
    ''' Gets an assembly from the private repository
    ''' </summary>
    Private Shared Function GetAssembly(ByVal pAssemblyName As String,
                                        ByVal pFilename As String) As Assembly
        ' An assembly already loaded from exactly this path is reused, so the same file is not
        ' loaded twice. Location is compared as an exact, case-sensitive string.
        Dim assemblies As Assembly() = AppDomain.CurrentDomain.GetAssemblies
        For Each loaded In assemblies
            If loaded.FullName = pAssemblyName AndAlso loaded.Location.Equals(pFilename) Then
                Return loaded
            End If
        Next

        ' A missing file returns Nothing, which the public callers take as the cue to download.
        If File.Exists(pFilename) Then
            Dim newAssemblyName As AssemblyName = New AssemblyName(pAssemblyName)
            newAssemblyName.CodeBase = pFilename
            Return Assembly.Load(newAssemblyName)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Makes sure every library a report needs exists on disk and returns the local file paths,
    ''' downloading from the server any file that is missing.
    ''' </summary>
    Public Shared Function VerifyReportDependencies(ByVal pReportID As String) As IEnumerable(Of String)
        Dim recordSource As New afRecordSource("stbv_WinClient_ReportsAssemblies")
        ' Single quotes are doubled so the report ID stays inside the quoted literal. A Nothing ID
        ' becomes an empty string.
        recordSource.WhereClause = String.Format("ReportID = '{0}'", If(pReportID, String.Empty).Replace("'", "''"))
        With recordSource
            .SelectColumns.Add("AssemblyName")
        End With
        Dim dt As DataTable = afAccessLayer.GetData(recordSource)
        Dim result As New List(Of String)
        ' A report with no listed libraries returns an empty list without touching the
        ' downloaded-assembly list.
        If dt.Rows.Count = 0 Then
            Return result
        End If

        DownloadedAssemblies.Load()
        Dim downloaded As DownloadedAssemblies = DownloadedAssemblies.Instance
        Dim binPath As String
        ' With a shared bin path, report libraries are looked up in the private bin root.
        ' Otherwise they are looked up next to the executable, matching where DownloadLibrary puts
        ' root libraries.
        If Not String.IsNullOrEmpty(UserSession.SharedBinPath) Then
            binPath = VerifyPrivateBinPath()
        Else
            binPath = IO.Path.GetDirectoryName(Assembly.GetEntryAssembly.Location)
        End If

        If Not Directory.Exists(binPath) Then
            Directory.CreateDirectory(binPath)
        End If

        For Each dr As DataRow In dt.Rows
            Dim libraryName As String = CStr(dr("AssemblyName"))
            Dim assemblyPath As String
            ' A recorded library is looked up by its stored file name. Otherwise the plain
            ' "<simple name>.dll" is tried, which is how root libraries are named.
            If downloaded.Contains(libraryName) Then
                assemblyPath = IO.Path.Combine(binPath, downloaded.Item(libraryName).FileName)
            Else
                assemblyPath = IO.Path.Combine(binPath, libraryName.Split(","c)(0) & ".dll")
            End If

            If Not File.Exists(assemblyPath) Then
                assemblyPath = DownloadLibrary(libraryName,
                                               AssemblyStatus.Production)
                ' A library the server cannot supply is left out of the result silently, so the
                ' list may be shorter than the report's list.
                If Not String.IsNullOrEmpty(assemblyPath) Then
                    result.Add(assemblyPath)
                End If
            Else
                result.Add(assemblyPath)
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Remove low versions of library assemblies
    ''' </summary>
    Public Shared Sub CleanupRootLibraries()
        ' The list is reloaded so the check runs against the records on disk.
        DownloadedAssemblies.Load()
        Dim downloaded As DownloadedAssemblies = DownloadedAssemblies.Instance
        downloaded.CleanupRootLibraries()
    End Sub
End Class
