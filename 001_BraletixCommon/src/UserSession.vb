Imports Braletix.Common.Utils
Imports System.Web
Imports Braletix.Common.Data
Imports Microsoft.Win32
Imports System.Data.SqlClient

''' <summary>
''' This class represents an implementation of a user session in Braletix.
''' </summary>
''' <remarks></remarks>
Public Class UserSession

    ''' <summary>
    ''' These shared fields hold desktop state only. Under a web host, User and Service live in
    ''' the ASP.NET session instead, and these fields are shared by every thread in the process.
    ''' </summary>
    Private Shared gUser As VelrevanUser
    Private Shared gService As VelrevanService

    Private Shared gProxySettings As ProxySettings
    Private Shared gSharedBinPath As String
    ''' <summary>
    ''' This field is read through DisableRegistry, which also reports True under any web host.
    ''' The registry methods check this field and the web host separately.
    ''' </summary>
    Private Shared gDisableRegistry As Boolean = False
    Private Shared gDevMode As Boolean = False

    ''' <summary>
    ''' This will disable the registry
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Property DisableRegistry() As Boolean
        Get
            ' A web host always reports the registry as disabled, whatever was assigned. The
            ' assigned value only takes effect when HttpContext.Current is Nothing.
            If HttpContext.Current Is Nothing = False Then Return True

            Return gDisableRegistry
        End Get
        Set(ByVal value As Boolean)
            gDisableRegistry = value
        End Set
    End Property

    ''' <summary>
    ''' This is set to true if this is running in a development environment. This should not be touched after the settings have been loaded from the registry. This should be set before the registry settings are being loaded
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Property DevMode() As Boolean
        Get
            Return gDevMode
        End Get
        Set(ByVal value As Boolean)
            gDevMode = value
        End Set
    End Property

    ''' <summary>
    ''' This property will return an object describing the user here
    ''' </summary>
    ''' <value></value>
    ''' <returns><see cref="VelrevanUser">VelrevanUser</see></returns>
    ''' <remarks></remarks>
    Public Shared Property User() As VelrevanUser
        Get
            ' Under a web host each ASP.NET session gets its own user, created on first read,
            ' so this getter never returns Nothing.
            If HttpContext.Current Is Nothing = False Then
                If HttpContext.Current.Session("VelrevanUser") Is Nothing Then
                    HttpContext.Current.Session("VelrevanUser") = New VelrevanUser
                End If
                Return CType(HttpContext.Current.Session("VelrevanUser"), VelrevanUser)
            Else
                If gUser Is Nothing Then
                    gUser = New VelrevanUser
                End If
                Return gUser
            End If

        End Get
        Set(ByVal value As VelrevanUser)
            ' Under a web host the value is stored in the session, otherwise in the shared field.
            If HttpContext.Current Is Nothing = False Then
                HttpContext.Current.Session("VelrevanUser") = value
            Else
                gUser = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' This property will return an object describing the service settings here.
    ''' </summary>
    ''' <value></value>
    ''' <returns><see cref="VelrevanService">VelrevanService</see></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property Service() As VelrevanService
        Get
            ' This uses the same per-session pattern as User. There is no setter, so the
            ' instance is only changed through its own properties.
            If HttpContext.Current Is Nothing = False Then
                If HttpContext.Current.Session("VelrevanService") Is Nothing Then
                    HttpContext.Current.Session("VelrevanService") = New VelrevanService
                End If
                Return CType(HttpContext.Current.Session("VelrevanService"), VelrevanService)
            Else
                If gService Is Nothing Then
                    gService = New VelrevanService
                End If
                Return gService
            End If
        End Get
    End Property

    ''' <summary>
    ''' A collection of settings to configure the usage of a proxy server
    ''' </summary>
    ''' <value>An instance of <see cref="ProxySettings">ProxySettings</see></value>
    ''' <returns>an instance of <see cref="ProxySettings">ProxySettings</see></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property ProxySettings() As ProxySettings
        Get
            ' Proxy settings exist only for desktop hosts. Web callers get Nothing and must
            ' check for it.
            If HttpContext.Current Is Nothing = False Then
                Return Nothing
            Else
                If gProxySettings Is Nothing Then
                    gProxySettings = New ProxySettings
                End If
                Return gProxySettings
            End If

        End Get
    End Property

    ''' <summary>
    ''' This will return a sql connection string based on the current session user
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property ConnectionString() As String
        Get
            ' A new builder is made on every read, so the result always reflects the current
            ' Service and User values.
            Dim vSqlConnectionStringBuilder As New SqlConnectionStringBuilder

            vSqlConnectionStringBuilder.DataSource = Service.Server
            vSqlConnectionStringBuilder.InitialCatalog = Service.Database
            ' Connection attempts give up after 5 seconds instead of the SqlClient default of
            ' 15.
            vSqlConnectionStringBuilder.ConnectTimeout = 5

            ' Desktop hosts tag the connection with the domain. For example, CurrentDomain
            ' "Sales" gives Application Name=Domain:Sales. Web hosts leave it unset.
            If Not User.CurrentDomain Is Nothing AndAlso HttpContext.Current Is Nothing Then
                vSqlConnectionStringBuilder.ApplicationName = "Domain:" & User.CurrentDomain
            End If

            If Service.AuthenticationMode = AuthenticationMode.SQLServer Then
                ' Username must not be Nothing in this mode, because IndexOf is called on it
                ' below.
                vSqlConnectionStringBuilder.UserID = User.Username
                vSqlConnectionStringBuilder.Password = User.Password
                ' A username containing a backslash is treated as a Windows account.
                ' Integrated security is switched on, and SqlClient then ignores the user ID
                ' and password.
                If User.Username.IndexOf("\") >= 0 Then
                    vSqlConnectionStringBuilder.IntegratedSecurity = True
                End If

            ElseIf Service.AuthenticationMode = AuthenticationMode.IntegratedSecurity Then
                vSqlConnectionStringBuilder.IntegratedSecurity = True

            Else

                ' Any other mode ends here, including Impersonate, which
                ' AuthenticationModeHelper can read from the registry.
                Throw New Exception("Authentication method not supported")

            End If

            Return vSqlConnectionStringBuilder.ConnectionString

        End Get
    End Property

    ''' <summary>
    ''' This will contain the path of the shared bin directory in a public deployment
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Property SharedBinPath() As String
        Get
            Return gSharedBinPath
        End Get

        Set(ByVal Value As String)
            gSharedBinPath = Value
        End Set
    End Property

#Region "RegistrySettings Entries  (To make these settings available on the to be instantiated components)"

    ''' <summary>
    ''' This function will save the cached objects to the registry
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub SaveToRegistry()
        ' Dont save to registry on disable registry
        If gDisableRegistry Then Exit Sub
        ' Under a web host nothing is written, even when gDisableRegistry is False.
        If HttpContext.Current Is Nothing = False Then Exit Sub

        ' Only the username is saved. The password and the current domain are not written.
        With New RegistrySettings
            .Authentication = New AuthenticationModeHelper().AuthenticationModeToString(Service.AuthenticationMode)
            .AccessMethod = New afAccessLayer.AccessMethodHelper().AccessMethodToString(Service.AccessMethod)
            .Database = Service.Database
            .MaxRecords = Service.MaxRecords
            .Server = Service.Server
            .ServiceByName = Service.Name
            .Username = User.Username
            .WebUIUrl = Service.WebUIUrl
            .DocHost = Service.DocHost
            .RemotingHost = Service.RemotingHost
            .SMTPServer = Service.SMTPServer
            .SMTPServerPort = Service.SMTPServerPort
            .IsR3Site = Service.IsR3Site
            .MainProjectName = Service.MainProjectName
            ' The list reference is passed as it is. If PublisherServiceUrls is Nothing,
            ' Nothing is passed on.
            .PublisherServiceUrl = Service.PublisherServiceUrls
        End With

    End Sub

    ''' <summary>
    ''' This function will save the dev connection settings to the registry
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub SaveDevConnectionString()
        ' Dont save to registry on disable registry
        If gDisableRegistry Then Exit Sub
        If HttpContext.Current Is Nothing = False Then Exit Sub

        With New RegistrySettings
            .DevConnectionString = Service.DevConnectionString
            .DevServiceName = Service.DevServiceName
            .DevAccessMethod = New afAccessLayer.AccessMethodHelper().AccessMethodToString(Service.DevAccessMethod)
            .DevWebUIUrl = Service.DevWebUIUrl
            .DevDocHost = Service.DevDocHost
            .DevRemotingHost = Service.DevRemotingHost
            .DevIsR3Site = Service.DevIsR3Site
        End With

    End Sub

    ''' <summary>
    ''' This function will get saved objects from the registry
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub LoadFromRegistry()
        ' Dont load from registry if disable registry
        If gDisableRegistry Then Exit Sub
        If HttpContext.Current Is Nothing = False Then Exit Sub

        ' Values are read into the Service instance already in use, so existing references to
        ' it see the new settings.
        Dim vRegistrySettings As New RegistrySettings
        With Service
            .Name = vRegistrySettings.ServiceByName
            .AuthenticationMode = New AuthenticationModeHelper().AuthenticationModeFromString(vRegistrySettings.Authentication)
            .AccessMethod = New afAccessLayer.AccessMethodHelper().AccessMethodFromString(vRegistrySettings.AccessMethod)
            .Database = vRegistrySettings.Database
            ' Setting MaxRecords also pushes the value into afAccessLayer.MaxRecords.
            .MaxRecords = vRegistrySettings.MaxRecords
            .Server = vRegistrySettings.Server
            ' The WebUIUrl and RemotingHost setters call EndsWith, so these registry values
            ' must not be Nothing. A missing trailing slash is added.
            .WebUIUrl = vRegistrySettings.WebUIUrl
            .DocHost = vRegistrySettings.DocHost
            .RemotingHost = vRegistrySettings.RemotingHost
            .IsR3Site = vRegistrySettings.IsR3Site
            .MainProjectName = vRegistrySettings.MainProjectName
            Dim vList As List(Of String) = New List(Of String)
            ' The values are copied into a new List so the service does not share the
            ' collection returned by RegistrySettings. AddRange throws if that value is
            ' Nothing.
            vList.AddRange(vRegistrySettings.PublisherServiceUrl)

            .PublisherServiceUrls = vList


            .DevConnectionString = vRegistrySettings.DevConnectionString
            .DevServiceName = vRegistrySettings.DevServiceName
            .DevAccessMethod = New afAccessLayer.AccessMethodHelper().AccessMethodFromString(vRegistrySettings.DevAccessMethod)
            ' DevWebUIUrl and DevRemotingHost have the same rule: the value must not be
            ' Nothing, and a trailing slash is added.
            .DevWebUIUrl = vRegistrySettings.DevWebUIUrl
            .DevDocHost = vRegistrySettings.DevDocHost
            .DevRemotingHost = vRegistrySettings.DevRemotingHost
            .DevIsR3Site = vRegistrySettings.DevIsR3Site
        End With
        ' Only the username is restored. The password must be supplied before ConnectionString
        ' is used in SQL Server mode.
        User.Username = vRegistrySettings.Username

    End Sub

    ''' <summary>
    ''' This function will load the service settings from the dev connection string saved in the registry
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub LoadFromDevConnectionString()
        ' Dont load from registry if disable registry
        If gDisableRegistry Then Exit Sub
        If HttpContext.Current Is Nothing = False Then Exit Sub

        With New RegistrySettings
            Dim vSqlConnectionStringBuilder As New SqlConnectionStringBuilder
            ' Assigning a malformed connection string makes the builder throw.
            vSqlConnectionStringBuilder.ConnectionString = .DevConnectionString

            ' Example: "Data Source=dev01;Initial Catalog=App;User ID=u;Password=p" sets
            ' Server to dev01, Database to App, and SQL Server authentication with user u and
            ' password p.
            Service.Server = vSqlConnectionStringBuilder.DataSource
            Service.Database = vSqlConnectionStringBuilder.InitialCatalog
            If vSqlConnectionStringBuilder.IntegratedSecurity Then
                Service.AuthenticationMode = AuthenticationMode.IntegratedSecurity
                ' With integrated security the Windows account name becomes the username, and
                ' the current password is left as it was.
                User.Username = My.User.Name
            Else
                Service.AuthenticationMode = AuthenticationMode.SQLServer
                User.Password = vSqlConnectionStringBuilder.Password
                User.Username = vSqlConnectionStringBuilder.UserID
            End If

            ' MaxRecords, MainProjectName and the Dev* properties of Service are not changed
            ' by this method.
            Service.Name = .DevServiceName
            Service.AccessMethod = New afAccessLayer.AccessMethodHelper().AccessMethodFromString(.DevAccessMethod)
            Service.WebUIUrl = .DevWebUIUrl
            Service.DocHost = .DevDocHost
            Service.RemotingHost = .DevRemotingHost
            Service.IsR3Site = .DevIsR3Site

        End With

    End Sub

#End Region

End Class
