Imports System.Data.SqlClient
Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' Starts the SQL Server stand-in (stubs/SqlServer, copied next to the tests) once per test run on a free port,
''' loaded with the schema in db/; the stand-in ends when the test process ends (--parent).
''' </summary>
Public Module TestDatabase
    Public Const Login As String = "velrevan"
    Public Const Password As String = "Velrevan#2026"
    Public Const Server As String = "127.0.0.1"
    Private ReadOnly mPort As New Lazy(Of Integer)(AddressOf Start)

    Public ReadOnly Property Port As Integer
        Get
            Return mPort.Value
        End Get
    End Property

    Public ReadOnly Property ConnectionString As String
        Get
            Return New SqlConnectionStringBuilder With {.DataSource = Server & "," & Port, .InitialCatalog = "Braletix", .UserID = Login, .Password = Password}.ConnectionString
        End Get
    End Property

    Public ReadOnly Property RepositoryRoot As String
        Get
            Dim lRoot = AppDomain.CurrentDomain.BaseDirectory
            While Not File.Exists(Path.Combine(lRoot, "Braletix.sln"))
                lRoot = Path.GetDirectoryName(lRoot.TrimEnd(Path.DirectorySeparatorChar))
                If lRoot Is Nothing Then Throw New InvalidOperationException("Braletix.sln not found above " & AppDomain.CurrentDomain.BaseDirectory)
            End While
            Return lRoot
        End Get
    End Property

    Private Function Start() As Integer
        Dim lPort = FreePort()
        StartServer("SqlServer.exe", String.Format("{0} {1} ""{2}"" --parent {3}", Server, lPort, Path.Combine(RepositoryRoot, "db"), Process.GetCurrentProcess().Id))
        Return lPort
    End Function

    Public Function FreePort() As Integer
        Dim lFree As New TcpListener(IPAddress.Loopback, 0)
        lFree.Start()
        Dim lPort = CType(lFree.LocalEndpoint, IPEndPoint).Port
        lFree.Stop()
        Return lPort
    End Function

    ''' <summary>
    ''' Starts a server, a program copied next to the tests (under mono) or a script of the
    ''' repository, and waits for its "listening" line; it ends with the tests.
    ''' </summary>
    Public Sub StartServer(ByVal pExe As String, ByVal pArguments As String)
        Dim lScript = Path.Combine(RepositoryRoot, pExe)
        Dim lIsScript = File.Exists(lScript)
        Dim lInfo = If(lIsScript, New ProcessStartInfo(lScript, pArguments),
                       New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, pExe) & """ " & pArguments))
        lInfo.UseShellExecute = False
        lInfo.RedirectStandardOutput = True
        lInfo.RedirectStandardError = True
        Dim lReady As New ManualResetEventSlim()
        Dim lErrors As New Text.StringBuilder()
        Dim lProcess As New Process With {.StartInfo = lInfo}
        AddHandler lProcess.OutputDataReceived, Sub(s, e) If e.Data IsNot Nothing AndAlso e.Data.StartsWith("listening") Then lReady.Set()
        AddHandler lProcess.ErrorDataReceived, Sub(s, e)
                                                   SyncLock lErrors
                                                       lErrors.AppendLine(e.Data)
                                                   End SyncLock
                                               End Sub
        AddHandler lProcess.Exited, Sub(s, e) lReady.Set()
        lProcess.EnableRaisingEvents = True
        lProcess.Start()
        lProcess.BeginOutputReadLine()
        lProcess.BeginErrorReadLine()
        ' A script ends its servers itself once the tests' process is gone (--parent): killing it
        ' would leave them running.
        If Not lIsScript Then
            AddHandler AppDomain.CurrentDomain.ProcessExit, Sub(s, e)
                                                                Try
                                                                    If Not lProcess.HasExited Then lProcess.Kill()
                                                                Catch
                                                                End Try
                                                            End Sub
        End If
        If Not lReady.Wait(TimeSpan.FromSeconds(60)) OrElse lProcess.HasExited Then
            Throw New InvalidOperationException(pExe & " did not start: " & lErrors.ToString())
        End If
    End Sub
End Module
