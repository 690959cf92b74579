Namespace Utils
    ''' <summary>
    ''' This class will provide settings for proxy server configuration.
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()>
    Public Class ProxySettings

        ''' <summary>
        ''' This will define the proxy server address.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ProxyServer() As String
            Get
                Return gProxyServer
            End Get
            Set(ByVal value As String)
                gProxyServer = value
            End Set
        End Property
        Private gProxyServer As String

        ''' <summary>
        ''' This will define the proxy server port.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ProxyPort() As Integer
            Get
                Return gProxyPort
            End Get
            Set(ByVal value As Integer)
                gProxyPort = value
            End Set
        End Property
        ''' <summary>
        ''' The port is 0 until it is set or loaded.
        ''' </summary>
        Private gProxyPort As Integer

        ''' <summary>
        ''' This will define the proxy server's username.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ProxyUsername() As String
            Get
                Return gProxyUsername
            End Get
            Set(ByVal value As String)
                gProxyUsername = value
            End Set
        End Property
        ''' <summary>
        ''' Username and password start as empty strings, while the server and domain start as
        ''' Nothing.
        ''' </summary>
        Private gProxyUsername As String = String.Empty

        ''' <summary>
        ''' This will define the proxy server's password.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ProxyPassword() As String
            Get
                Return gProxyPassword
            End Get
            Set(ByVal value As String)
                gProxyPassword = value
            End Set
        End Property
        Private gProxyPassword As String = String.Empty

        ''' <summary>
        ''' This will define the proxy server's domain.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Domain() As String
            Get
                Return gDomain
            End Get
            Set(ByVal value As String)
                gDomain = value
            End Set
        End Property
        Private gDomain As String

        ''' <summary>
        ''' This will define whether or not to use  the system specified proxy
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property UseDefaultProxy() As Boolean
            Get
                Return gUseDefaultProxy
            End Get
            Set(ByVal value As Boolean)
                gUseDefaultProxy = value
            End Set
        End Property
        ''' <summary>
        ''' The system proxy is used until this is set to False.
        ''' </summary>
        Private gUseDefaultProxy As Boolean = True

        ''' <summary>
        ''' This method will save the current <code>ProxyServiceSettings</code> object to the registry.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Save()

            ' Writes through RegistrySettings without checking UserSession.DisableRegistry or the
            ' host type.
            With New RegistrySettings
                .UseDefaultProxy = UseDefaultProxy
                .ProxyServer = ProxyServer
                .ProxyPort = ProxyPort
                .ProxyUsername = ProxyUsername
                .ProxyPassword = ProxyPassword
                .ProxyDomain = Domain
            End With

        End Sub

        ''' <summary>
        ''' This method will load the current <code>ProxyServiceSettings</code> class from the registry.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Load()

            ' Assigns every property except UseDefaultProxy, which keeps its current value.
            With New RegistrySettings
                ProxyServer = .ProxyServer
                ProxyPort = .ProxyPort
                ProxyUsername = .ProxyUsername
                ProxyPassword = .ProxyPassword
                Domain = .ProxyDomain
            End With

        End Sub

    End Class
End Namespace
