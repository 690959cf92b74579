Imports Braletix.Common.Data

Namespace Utils
    ''' <summary>
    ''' Serializable because UserSession stores the user in ASP.NET session state.
    ''' </summary>
    <Serializable()>
    Public Class VelrevanUser

        Private gUsername As String
        Private gName As String
        Private gPassword As String
        Private gEmail As VelrevanMail
        Private gPrivateDomain As String


        ''' <summary>
        ''' The username of the current session user.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Username() As String
            Get
                Return gUsername
            End Get
            Set(ByVal value As String)
                gUsername = value
            End Set
        End Property

        Public Property FirstName() As String

        Public Property LastName() As String

        ''' <summary>
        ''' The full name of the current session user.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Name() As String
            Get
                Return gName
            End Get
            Set(ByVal value As String)
                gName = value
            End Set
        End Property

        ''' <summary>
        ''' The password of the current session user. 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks>This is available if authentication mode is SQL Server</remarks>
        Public Property Password() As String
            Get
                Return gPassword
            End Get
            Set(ByVal value As String)
                gPassword = value
            End Set
        End Property

        ''' <summary>
        ''' The current domain of the current session user.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property CurrentDomain() As String

        ''' <summary>
        ''' The culture of the current session user. This determines the culture used within the application.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Culture() As String

        ''' <summary>
        ''' The UI culture of the current session user. This determines the culture used for the graphical user interface.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property UICulture() As String

        ''' <summary>
        ''' The mail information that is used to send mail from the current session user.
        ''' </summary>
        ''' <value></value>
        ''' <returns><see cref="VelrevanMail">VelrevanMail</see></returns>
        ''' <remarks></remarks>
        Public Property Email() As VelrevanMail
            Get
                ' A new instance is created on first read, and again after Nothing is assigned, so
                ' Email never returns Nothing.
                If gEmail Is Nothing Then gEmail = New VelrevanMail
                Return gEmail
            End Get
            Set(ByVal value As VelrevanMail)
                gEmail = value
            End Set
        End Property

        ''' <summary>
        ''' Contains the user mode. This could be either 'Production' or 'Development'.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property UserMode() As String

        Public Property IsDeveloper() As Boolean

        ''' <summary>
        ''' This property will inform whether the current user has access to the security
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property IsSecurityAdmin() As Boolean

        ''' <summary>
        ''' This property will contain the current user default calendar's reference. Could be empty in case the current user or the current domain do not have default calendar assigned.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property DefaultCalendarRef() As String

        ''' <summary>
        ''' This property will contain the current user password expiration status.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property PasswordExpired() As Boolean

        ''' <summary>
        ''' This delegate will be used in firing the DomainChanged event. 
        ''' </summary>
        ''' <param name="Domain">The domain to which change</param>
        ''' <param name="vCloseFormsBehaviour">The behaviour when the domain changes</param>
        ''' <remarks></remarks>
        Public Delegate Sub DomainChangedEventHandler(ByVal Domain As String, ByVal vCloseFormsBehaviour As CloseFormsBehaviour)

        ''' <summary>
        ''' This event will be fired when the user changes the domain. Code can subscribe to this event in order to be notified when the user changes the domain. This is done using the Addhandler keyword.
        ''' </summary>
        ''' <remarks>
        ''' The procedure that handles this event should comply with the following signature:
        '''     Private Sub VelrevanSession_DomainChanged(ByVal Domain As String, ByVal vCloseFormsBehaviour as CloseFormsBehaviour)
        ''' </remarks>
        Public Event DomainChanged As DomainChangedEventHandler

        ''' <summary>
        ''' The CloseFormsBehaviour will be used in deciding what to do with the open forms when the domain is changed.
        ''' </summary>
        ''' <remarks></remarks>
        Public Enum CloseFormsBehaviour
            ''' <summary>
            ''' The values are fixed explicitly. CloseAllDependentForms is the one passed by the
            ''' single-argument SetDomain.
            ''' </summary>
            CloseAllDependentForms = 0
            KeepFormsOpenAndReloadDataForNewDomain = 1
            KeepFormsOpenWithoutReload = 2
        End Enum

        ''' <summary>
        ''' This method will save the current domain and raise the DomainChanged event.
        ''' </summary>
        ''' <param name="Domain"></param>
        ''' <remarks></remarks>
        Public Sub SetDomain(ByVal Domain As String)
            Try
                ' Passes False for SetAsDefault, so no stored procedure is called.
                SetDomain(Domain, CloseFormsBehaviour.CloseAllDependentForms, False)
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' This method will save the current domain and raise the DomainChanged event.
        ''' Depending on the vCloseFormsBehaviour value either the opened forms will remain open and their DLOs' will be opened on the new domain, the forms will remain open but no information will be reloaded, or all the open forms will be closed when the domain is changed.
        ''' </summary>
        ''' <param name="Domain">The domain set.</param>
        ''' <param name="vCloseFormsBehaviour">Resposible for the forms behaviour when the domain is changed.</param>
        ''' <remarks></remarks>
        Public Sub SetDomain(ByVal Domain As String, ByVal vCloseFormsBehaviour As CloseFormsBehaviour)
            Try
                ' Passes False for SetAsDefault, so the domain is only switched for this session
                ' and not stored as the default.
                SetDomain(Domain, vCloseFormsBehaviour, False)
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' This method will save the current domain and raise the DomainChanged event.
        ''' Depending on the vCloseFormsBehaviour value either the opened forms will remain open and their DLOs' will be opened on the new domain, the forms will remain open but no information will be reloaded, or all the open forms will be closed when the domain is changed.
        ''' </summary>
        ''' <param name="Domain">The domain set.</param>
        ''' <param name="vCloseFormsBehaviour">Resposible for the forms behaviour when the domain is changed.</param>
        ''' <param name="SetAsDefault">Setting this kinds of domain as the default.</param>
        ''' <remarks></remarks>
        Public Sub SetDomain(ByVal Domain As String, ByVal vCloseFormsBehaviour As CloseFormsBehaviour, ByVal SetAsDefault As Boolean)
            Try
                ' The stored procedure runs before the domain changes. If it throws, CurrentDomain
                ' stays as it was and no event is raised.
                If SetAsDefault Then
                    Dim vProcedure As New afProcedureCall("sstp_System_SetDomain")
                    ' The domain is sent as an NVARCHAR parameter declared with length 128.
                    vProcedure.Parameters.Add("Domain", Domain, SqlDbType.NVarChar, 128)
                    afAccessLayer.ExecProcedure(vProcedure)
                End If
                ' CurrentDomain must be set before the connection string is rebuilt, because
                ' ConnectionString reads the domain for the application name.
                CurrentDomain = Domain
                ' ConnectionString reads the domain from UserSession.User. The new domain reaches
                ' it only when this instance is that user, and only on desktop hosts.
                afSqlAccessLayer.ConnectionString = Braletix.Common.UserSession.ConnectionString
                ' Raised last, after the connection string is updated, so handlers that reload
                ' data see the new connection. It is not raised if an earlier step throws.
                RaiseEvent DomainChanged(CurrentDomain, vCloseFormsBehaviour)
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
    End Class
End Namespace
