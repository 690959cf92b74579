Imports System.Diagnostics
Imports System.IO
Imports Braletix.Common
Imports Braletix.Common.Data

''' <summary>
''' Logs on as the log-on screen does: the service and user go into UserSession, then the access
''' layer is initialised over UserSession's connection string. The web application of 003 is
''' served by ./serve-web (ASP.NET under Debian's FastCGI host of xsp) for the calls that go over
''' remoting (files always do).
''' </summary>
Public Module TestSession
    Private ReadOnly mRemotingHost As New Lazy(Of String)(
        Function()
            Dim lPort = TestDatabase.FreePort()
            TestDatabase.StartServer("serve-web", String.Format("""{0}"" {1} {2} --parent {3}", Path.Combine(TestDatabase.RepositoryRoot, "003_BraletixCommonRemotingLoader", "src"), TestDatabase.Server, lPort, Process.GetCurrentProcess().Id))
            Return String.Format("http://{0}:{1}/", TestDatabase.Server, lPort)
        End Function)

    Public ReadOnly Property RemotingHost As String
        Get
            Return mRemotingHost.Value
        End Get
    End Property

    Public Sub LogOn()
        If afAccessLayer.Initialized AndAlso Not afSqlAccessLayer.IsRemotingEnabled Then Return
        With UserSession.Service
            .Server = TestDatabase.Server & "," & TestDatabase.Port
            .Database = "Braletix"
            .AuthenticationMode = Utils.AuthenticationMode.SQLServer
            .RemotingHost = RemotingHost
        End With
        UserSession.User.Username = TestDatabase.Login
        UserSession.User.Password = TestDatabase.Password
        afSqlAccessLayer.IsRemotingEnabled = False
        afAccessLayer.Initialized = False
        afAccessLayer.InitAccessLayerSql(UserSession.ConnectionString)
    End Sub
End Module
