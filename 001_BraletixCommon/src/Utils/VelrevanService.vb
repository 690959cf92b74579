Namespace Utils
    ''' <summary>
    ''' Serializable because UserSession keeps an instance in ASP.NET session state, which must
    ''' serialize it when state is stored out of process.
    ''' </summary>
    <Serializable()>
    Public Class VelrevanService

        ''' <summary>
        ''' The name of the service
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Name() As String

        ''' <summary>
        ''' Contains the name of the main project that was deployed to this service
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property MainProjectName() As String = My.Settings.DefaultMainProjectName

        ''' <summary>
        ''' The server that hosts the database
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Server() As String

        ''' <summary>
        ''' The database containing the data to be accessed
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Database() As String

        ''' <summary>
        ''' The URL of the WebUI project.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property WebUIUrl() As String
            Get
                ' Nothing until set. Once set, the value always ends with a slash.
                Return gWebUIUrl
            End Get
            Set(ByVal value As String)
                If value.EndsWith("/") = False Then
                    value = value & "/"
                End If
                gWebUIUrl = value
            End Set
        End Property
        Private gWebUIUrl As String

        ''' <summary>
        ''' Webservice Host URL of the DOC project.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property DocHost() As String

        ''' <summary>
        ''' Informs the application, if the current service contains R3 Server.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property IsR3Site() As Boolean

        ''' <summary>
        ''' Webservice Host URL of the Common project.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property RemotingHost() As String
            Get
                Return gRemotingHost
            End Get
            Set(ByVal value As String)
                ' Same trailing slash rule as WebUIUrl. Assigning Nothing throws.
                If value.EndsWith("/") = False Then
                    value = value & "/"
                End If
                gRemotingHost = value
            End Set
        End Property
        Private gRemotingHost As String

        ''' <summary>
        ''' The authentication mode used to authenticate users against the database
        ''' </summary>
        ''' <value></value>
        ''' <returns><see cref="AuthenticationMode">AuthenticationMode</see></returns>
        ''' <remarks></remarks>
        Public Property AuthenticationMode() As AuthenticationMode = AuthenticationMode.SQLServer

        ''' <summary>
        ''' The default setting for the maximum number of records to be returned when opening DLOs
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property MaxRecords() As Integer
            Get
                Return gMaxRecords
            End Get
            Set(ByVal value As Integer)
                gMaxRecords = value
                ' Every assignment also changes the shared afAccessLayer.MaxRecords. The last
                ' value set applies to all users in the process, including other web sessions.
                Braletix.Common.Data.afAccessLayer.MaxRecords = value
            End Set
        End Property
        Private gMaxRecords As Integer

        ''' <summary>
        ''' The access method used when accessing the service, this can be indirect or direct. 
        ''' Indirect access runs through a webservice, direct mode will access the database directly. Indirect access will not work within Windows. 
        ''' </summary>
        ''' <value></value>
        ''' <returns><see cref="Data.afAccessLayer.eAccessMethod">eAccessMethod</see></returns>
        ''' <remarks></remarks>
        Public Property AccessMethod() As Data.afAccessLayer.eAccessMethod

        ''' <summary>
        ''' The SMTP server used to send mail.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SMTPServer() As String

        ''' <summary>
        ''' The port of the SMTP server.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property SMTPServerPort() As Integer

        ''' <summary>
        ''' This will define the connection string to the dev server.
        ''' </summary>
        ''' <remarks></remarks>
        Public Property DevConnectionString() As String

        ''' <summary>
        ''' The dev name of the service.
        ''' </summary>
        ''' <remarks></remarks>
        Public Property DevServiceName() As String

        ''' <summary>
        ''' The dev access method used when accessing the service, this can be indirect or direct. 
        ''' Indirect access runs through a webservice, direct mode will access the database directly. Indirect access will not work within Windows. 
        ''' </summary>
        ''' <value></value>
        ''' <returns><see cref="Data.afAccessLayer.eAccessMethod">eAccessMethod</see></returns>
        ''' <remarks></remarks>
        Public Property DevAccessMethod() As Data.afAccessLayer.eAccessMethod

        ''' <summary>
        ''' Webservice Host URL of the Dev WebUI project.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property DevWebUIUrl() As String
            Get
                Return gDevWebUIUrl
            End Get
            Set(ByVal value As String)
                ' Same trailing slash rule as WebUIUrl. Assigning Nothing throws.
                If value.EndsWith("/") = False Then
                    value = value & "/"
                End If
                gDevWebUIUrl = value
            End Set
        End Property
        Private gDevWebUIUrl As String

        ''' <summary>
        ''' Webservice Host URL of the DOC project.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property DevDocHost() As String

        ''' <summary>
        ''' Informs the application, if the current service contains R3 Server.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property DevIsR3Site() As Boolean

        ''' <summary>
        ''' Webservice Host URL of the dev Common project.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property DevRemotingHost() As String
            Get
                Return gDevRemotingHost
            End Get
            Set(ByVal value As String)
                ' Same trailing slash rule as WebUIUrl. Assigning Nothing throws.
                If value.EndsWith("/") = False Then
                    value = value & "/"
                End If
                gDevRemotingHost = value
            End Set
        End Property
        Private gDevRemotingHost As String

        ''' <summary>
        ''' Contains a list of Publisher services to be used by Braletix.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property PublisherServiceUrls() As IList(Of String)
            Get
                ' Nothing until a list is assigned.
                Return mPublishers
            End Get
            Set(ByVal value As IList(Of String))
                ' The list is stored by reference, so later changes made by the caller show
                ' through here.
                mPublishers = value
            End Set
        End Property
        Private mPublishers As IList(Of String)
    End Class
End Namespace
