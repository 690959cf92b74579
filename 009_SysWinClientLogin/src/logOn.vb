' A login dialog that gathers a service choice, server and database details and credentials,
' writes them into the shared user session, saves them to the registry and then initializes the
' data access layer, either over direct SQL or over remoting. On load it runs a ClickOnce update
' check and takes a proxy from the registry or from the system default. It then fetches an XML
' service list from a configured URL, restores the saved settings and may log on by itself under
' Windows authentication. Choosing a listed service fills the connection fields from that XML and
' can start a background probe of the database server's port 1433, whose result sets the remoting
' checkbox. gServiceList is loaded by LoadServices and searched by the selection handler, which
' also fills the site flag, SMTP and publisher fields that DoLogOn and SaveSettings later copy
' into the session. A successful logon collapses the form and raises ButtonOK_Clicked, so the
' owner can continue with the filled session.
Imports System.Xml
Imports System.Net.Sockets
Imports System.Threading
Imports System.IO
Imports Microsoft.Win32
Imports Braletix
Imports Braletix.Common

Partial Public Class LogOn
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Shared between the probe worker and the UI. CheckConnection sets it to True when port 1433
    ''' never connected within the polling window and to False when it did, and
    ''' CheckConnectionCompleted reads it to decide the remoting checkbox.
    ''' </summary>
    Private Shared gUseRemoting As Boolean = True
    ''' <summary>
    ''' Holds the Services/Service document loaded once by LoadServices. If the download failed it
    ''' stays empty, so a later selection finds no matching node and the fields are left untouched.
    ''' </summary>
    Private gServiceList As XmlDocument = New XmlDocument
    ''' <summary>
    ''' Filled only from a matching service node that has an IsR3Site element; otherwise the
    ''' previous value stays. DoLogOn copies it to the session only for a listed service.
    ''' </summary>
    Private gIsR3Site As Boolean
    Private gSmtpServer As String
    Private gSmtpServerPort As Integer
    ''' <summary>
    ''' Stays Nothing until a listed service is selected. While it is set, SaveSettings stores it as
    ''' the session's publisher URLs instead of the web publisher text box.
    ''' </summary>
    Private gCurrentPublisherUrlList As IList(Of String)
    ''' <summary>
    ''' Comes from the constructor. It is the remoting checkbox state applied on load, and again
    ''' when the probe finds the SQL port unreachable.
    ''' </summary>
    Private gWebEnabled As Boolean = False
    Public gArs As ICollection(Of String)
    Private WithEvents ADUpdateAsync As System.Deployment.Application.ApplicationDeployment

    ''' <summary>
    ''' Raised from LogOn_Load with Nothing as event arguments.
    ''' </summary>
    Public Event Loaded As EventHandler
    ''' <summary>
    ''' Raised only after InitAccessLayer succeeds. The owner's handler runs synchronously inside
    ''' DoLogOn, with the session already filled.
    ''' </summary>
    Public Event ButtonOK_Clicked As EventHandler

    Public Sub New(ByVal pWebEnabled As Boolean)
        InitializeComponent()
        gWebEnabled = pWebEnabled

    End Sub
    ''' <summary>
    ''' Runs the logon: copies the form into the session, reads an optional domain argument, saves
    ''' settings, then initializes the access layer. On failure the dialog is restored so the user
    ''' can retry.
    ''' </summary>
    Private Sub DoLogOn()

        ' Locks the buttons so a second logon cannot start while this one runs. Only the failure
        ' branch below enables them again.
        cOptions.Enabled = False
        cLogin.Enabled = False
        cCancelButton.Enabled = False
        cUseRemoting.Enabled = False


        With Common.UserSession.Service()
            'Make sure we fill in server/db...
            .Server = cServer.Text
            .Database = cDatabase.Text
            .WebUIUrl = cWebUIUrl.Text
            .DocHost = cDocHost.Text
            .RemotingHost = cRemotingHost.Text
            If Not String.IsNullOrEmpty(cMainProject.Text) Then
                .MainProjectName = cMainProject.Text
            End If

            ' Index 0 is always the manual entry item, so only a service taken from the XML list
            ' passes its site flag and SMTP values to the session. Manual entry leaves the
            ' session's values as they were.
            If cServices.SelectedIndex > 0 AndAlso Not cServices.SelectedText.Equals(My.Resources.Localization_Login.ManualServiceText) Then
                .IsR3Site = Me.gIsR3Site
                .SMTPServer = Me.gSmtpServer
                .SMTPServerPort = Me.gSmtpServerPort
            End If
        End With

        ' Under Windows authentication the user name is the current Windows identity name, and no
        ' password is set. Any other choice takes the user name and password from the text boxes.
        If cAuthentication.Text = My.Resources.Localization_Login.WindowsAuthenticationText Then
            Common.UserSession.Service.AuthenticationMode = Utils.AuthenticationMode.Windows
            Common.UserSession.User.Username = Security.Principal.WindowsIdentity.GetCurrent().Name()
        Else
            Common.UserSession.User.Username = cUsername.Text
            Common.UserSession.User.Password = cPassword.Text
        End If


        ' Looks for a domain argument. Under ClickOnce it is read from the activation URL's query,
        ' so "?domain=sales" gives CurrentDomain "sales" after URL decoding. Splitting on "=" with
        ' a limit of 2 keeps any later "=" inside the value. Any exception is caught, and the
        ' logon then goes on without a domain.
        Try
            If System.Deployment.Application.ApplicationDeployment.IsNetworkDeployed Then
                If Not String.IsNullOrEmpty(System.Deployment.Application.ApplicationDeployment.CurrentDeployment().ActivationUri.Query) Then
                    Dim activationParams As String() = AppDomain.CurrentDomain.SetupInformation.ActivationArguments.ActivationData
                    Dim myUri As New Uri(activationParams(0))
                    Dim args() As String = myUri.Query.TrimStart("?"c).Split("&"c)
                    For Each arg In args
                        Dim element As String() = arg.Split("=", 2, StringSplitOptions.RemoveEmptyEntries)
                        If element.Length = 2 Then
                            Select Case element(0).ToLower
                                Case "domain"
                                    Common.UserSession.User.CurrentDomain = Web.HttpUtility.UrlDecode(element(1))
                            End Select
                        End If
                    Next
                End If
            Else
                ' Outside ClickOnce the argument comes from the command line as "/domain=sales".
                ' Here the value is used as given, without URL decoding.
                If Program.gArgs IsNot Nothing AndAlso Program.gArgs.Length > 0 Then
                    For Each arg In Program.gArgs
                        Dim element As String() = arg.Split("=", 2, StringSplitOptions.RemoveEmptyEntries)
                        If element.Length = 2 Then
                            Select Case element(0).ToLower
                                Case "/domain"
                                    Common.UserSession.User.CurrentDomain = element(1)
                            End Select
                        End If
                    Next
                End If
            End If
        Catch ex As Exception

        End Try

        ' SaveSettings runs first, so the session and the registry already hold the entered values
        ' when InitAccessLayer reads UserSession.ConnectionString.
        SaveSettings()
        If Me.InitAccessLayer(cUseRemoting.Checked) Then
            cLabelLoading.Visible = True
            cPanelOptions.Visible = False
            cOptions.Text = String.Format("{0} »", My.Resources.Localization_Login.OptionsLabelText)
            ' Collapses to the small layout scaled by the DPI factor: at 144 dpi the factor is
            ' 1.5, giving 438 pixels. This matches the collapsed height in cOptions_Click.
            Me.Height = (292 * GetDpi())
            cServer.Enabled = False
            cDatabase.Enabled = False
            cWebUIUrl.Enabled = False
            cDocHost.Enabled = False
            cRemotingHost.Enabled = False
            cMainProject.Enabled = False
            cWebPublisher.Enabled = False

            ' Lets the loading label and the collapsed layout paint before the owner's handler
            ' runs on this UI thread.
            Application.DoEvents()
            RaiseEvent ButtonOK_Clicked(Me, Nothing)

        Else
            ' Failure path: the controls locked at the start are enabled again and the focus moves
            ' to the password box for a retry.
            cOptions.Enabled = True
            cLogin.Enabled = True
            cCancelButton.Enabled = True
            cUseRemoting.Enabled = True
            cLabelLoading.Visible = False
            cPanelLoginPassword.Visible = True
            cPassword.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Returns True once the access layer starts with the session's connection string, and records
    ''' the chosen access method in the session. On failure it returns False through the function's
    ''' default value, except for the expired-password path, which retries.
    ''' </summary>
    Public Function InitAccessLayer(ByVal pUseRemoting As Boolean) As Boolean
        Try
            ' Cleared before each attempt, so a failed attempt never leaves the layer marked as
            ' initialized.
            Common.Data.afAccessLayer.Initialized = False
            If pUseRemoting Then
                Common.UserSession.Service.AccessMethod = Braletix.Common.Data.afAccessLayer.eAccessMethod.Remoting
                Common.Data.afAccessLayer.InitAccessLayerRemoteSql(Common.UserSession.ConnectionString)
            Else
                Common.UserSession.Service.AccessMethod = Braletix.Common.Data.afAccessLayer.eAccessMethod.Sql
                Common.Data.afAccessLayer.InitAccessLayerSql(Common.UserSession.ConnectionString)
            End If
            Return True
        Catch ex As Exception
            If Common.UserSession.User.PasswordExpired Then
                ' An empty entry or a cancelled prompt cancels and closes the whole dialog.
                ' Otherwise the password is changed, the new one is stored in both the text box
                ' and the session, and the method calls itself again. Because PasswordExpired is
                ' reset first, it prompts again only if the retry marks the password expired once
                ' more.
                Dim newPassword As String = InputBox("Your password has expired and/or must be changed." & vbCrLf & vbLf & "Please enter a new password:")
                If String.IsNullOrEmpty(newPassword) Then
                    Me.DialogResult = Windows.Forms.DialogResult.Cancel
                    Me.Close()
                    Return False
                Else
                    Common.Data.afAccessLayer.ChangeSqlPassword(newPassword)
                    cPassword.Text = newPassword
                    Common.UserSession.User.Password = newPassword
                    Common.UserSession.User.PasswordExpired = False

                    Return InitAccessLayer(pUseRemoting)
                End If
            End If
            Common.Data.afAccessLayer.Initialized = False
            ' Walks down to the innermost exception, so the message shown is the root cause rather
            ' than a wrapper's text.
            While ex.InnerException IsNot Nothing : ex = ex.InnerException : End While
            ' A failed trusted-connection login shows no message box. Every other failure is shown
            ' under the LoginFailed title.
            If ex.Message.Contains("The user is not associated with a trusted SQL Server connection") Then
            Else
                System.Windows.Forms.MessageBox.Show(ex.Message, My.Resources.Localization_Login.LoginFailed, Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
            End If
        End Try
    End Function

    ''' <summary>
    ''' Saves the proxy text on every close, including a cancelled dialog.
    ''' </summary>
    Private Sub LogOn_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        SaveProxyToRegistry()
    End Sub

    Private Sub LogOn_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Both keys open the same per-assembly path. CUserProxy is reopened at the parent key
        ' further down before it is used for the proxy.
        Dim CUser As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ObjectProperties\" & My.Application.Info.AssemblyName)
        Dim CUserProxy As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ObjectProperties\" & My.Application.Info.AssemblyName)

        Try
            ' DisableAutoLogon is written only when it is absent: "1" if the authentication box
            ' shows SQL Server Authentication at that moment, otherwise "0". The automatic logon
            ' check below allows a logon only when it equals 0.
            If (CUser.GetValue("DisableAutoLogon") Is Nothing) Then
                If cAuthentication.Text = "SQL Server Authentication" Then
                    CUser.SetValue("DisableAutoLogon", "1", RegistryValueKind.String)
                Else
                    CUser.SetValue("DisableAutoLogon", "0", RegistryValueKind.String)
                End If
            End If

            ' Runs only for ClickOnce deployments. An accepted update restarts the application
            ' from inside InstallUpdateSyncWithInfo.
            If (System.Deployment.Application.ApplicationDeployment.IsNetworkDeployed) Then
                Me.InstallUpdateSyncWithInfo()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, My.Resources.Localization_Login.ADUpdateAsyncCheckForUpdateCompletedFailed, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' Toggles the options panel once, using the same height and field-enabling rules as a
        ' click by the user.
        cOptions.PerformClick()

        Dim proxyServerAndPort As String
        Dim proxyPort As String
        Try
            CUserProxy.Close()
            CUserProxy = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3")

            ' If no Proxy value is stored, it is seeded from the system default proxy as
            ' "host:port", for example "proxy1:8080", and shown in the text box. Any error clears
            ' both the stored value and the text box.
            If (String.IsNullOrEmpty(CUserProxy.GetValue("Proxy"))) Then
                If IsNothing(System.Net.WebProxy.GetDefaultProxy().Address) = False Then

                    Dim proxy As New System.Net.WebProxy()
                    proxyPort = System.Net.WebProxy.GetDefaultProxy().Address.Port
                    proxyServerAndPort = System.Net.WebProxy.GetDefaultProxy().Address.Host

                    CUserProxy.SetValue("Proxy", proxyServerAndPort + ":" + proxyPort)
                    Me.cProxyServerAndPort.Text = CUserProxy.GetValue("Proxy", "")
                End If
            Else
                Me.cProxyServerAndPort.Text = CUserProxy.GetValue("Proxy", "")

            End If


        Catch ex As Exception

            CUserProxy.SetValue("Proxy", "")
            Me.cProxyServerAndPort.Text = ""
        End Try



        ' The services must be loaded before the settings, because LoadSettings selects by index
        ' or by text from the combo items.
        LoadServices()
        LoadSettings()

        ' Overrides the access method that LoadSettings restored. The background probe started by
        ' a service selection may change it again.
        cUseRemoting.Checked = gWebEnabled

        'Raise the loaded event, so that the form owner knows that the dialog controls
        'have been filled with default values.
        RaiseEvent Loaded(Me, Nothing)

        ' Logs on by itself only when all four conditions hold: auto logon is enabled (the stored
        ' string "0" equals 0 under VB comparison), a listed service is selected, a user name is
        ' present and Windows authentication is chosen. Otherwise the form is activated and waits
        ' for the user.
        If (CUser.GetValue("DisableAutoLogon") = 0 AndAlso cServices.SelectedIndex > 0 _
                AndAlso Not cServices.SelectedText.Equals(My.Resources.Localization_Login.ManualServiceText) _
                AndAlso Not String.IsNullOrEmpty(cUsername.Text) _
                AndAlso cAuthentication.Text = My.Resources.Localization_Login.WindowsAuthenticationText) Then
            cLogin.PerformClick()

        Else
            Me.Activate()

        End If
        CUser.Close()
        CUserProxy.Close()
        Me.Focus()
        Me.BringToFront()

    End Sub

    ''' <summary>
    ''' Rebuilds the service combo with the manual entry text fixed at index 0, followed by the
    ''' service names from the downloaded XML. Other handlers depend on index 0 meaning manual
    ''' entry.
    ''' </summary>
    Private Sub LoadServices()
        Dim loadedServiceList As Boolean
        Dim serviceList As List(Of String) = New List(Of String)
        cServices.Items.Clear()
        cServices.Items.Add(My.Resources.Localization_Login.ManualServiceText)

        Try
            ' Sets up the proxy before the download, so the service list request uses the
            ' configured proxy.
            InitProxy()
        Catch ex As Exception
            MessageBox.Show(ex.Message, My.Resources.Localization_Login.LoadServiceListFailed, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        Try
            Dim url As String = BuildUrl()
            gServiceList.XmlResolver = Nothing
            gServiceList.Load(url)

            loadedServiceList = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, My.Resources.Localization_Login.LoadServiceListFailed, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        If loadedServiceList Then
            ' Each Service element adds the value of its Name element's first child. Services
            ' without a Name element are skipped.
            Dim serviceNodes As XmlNodeList = gServiceList.SelectNodes("Services/Service")
            Dim serviceNode As XmlNode
            For Each service As XmlElement In serviceNodes
                serviceNode = service.SelectSingleNode("Name")
                If serviceNode IsNot Nothing Then
                    serviceList.Add(serviceNode.FirstChild.Value)
                End If
            Next
        End If
        ' Only the downloaded names are sorted, with the default string comparer, so the manual
        ' entry item stays first.
        serviceList.Sort()
        cServices.Items.AddRange(serviceList.ToArray)

    End Sub
    ''' <summary>
    ''' Builds the service list URL. Each of the five parameters is appended only when its name
    ''' occurs as a substring of the ServiceListUrlParameters setting. For example, a setting of
    ''' "WindowsUser,ComputerName" for user "user1" on machine "PC1" gives
    ''' "&lt;ServiceListUrl&gt;?WindowsUser=user1&amp;ComputerName=PC1". If nothing matches, the URL
    ''' ends with "?".
    ''' </summary>
    Private Function BuildUrl() As String
        Dim urlParams As String = My.Settings.ServiceListUrlParameters
        Dim params As List(Of String) = New List(Of String)
        Dim value As String
        value = My.Application.Info.ProductName
        If urlParams.Contains("ApplicationName") Then params.Add(String.Format("{0}={1}", "ApplicationName", Web.HttpUtility.UrlEncode(value)))
        value = Environment.UserName
        If urlParams.Contains("WindowsUser") Then params.Add(String.Format("{0}={1}", "WindowsUser", Web.HttpUtility.UrlEncode(value)))
        value = Environment.UserDomainName
        If urlParams.Contains("WindowsDomain") Then params.Add(String.Format("{0}={1}", "WindowsDomain", Web.HttpUtility.UrlEncode(value)))
        value = Environment.MachineName
        If urlParams.Contains("ComputerName") Then params.Add(String.Format("{0}={1}", "ComputerName", Web.HttpUtility.UrlEncode(value)))
        ' The DNS lookup runs even when ComputerIP is not requested. It takes the first address
        ' returned, and a lookup failure makes LoadServices report the list as failed.
        value = System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName()).AddressList.GetValue(0).ToString
        If urlParams.Contains("ComputerIP") Then params.Add(String.Format("{0}={1}", "ComputerIP", Web.HttpUtility.UrlEncode(value)))
        Return String.Format("{0}?{1}", My.Settings.ServiceListUrl, String.Join("&", params.ToArray))

    End Function
    ''' <summary>
    ''' Reads the stored "host:port" proxy and applies it. "proxy1:8080" gives server proxy1 and
    ''' port 8080, while "proxy1" or a non-numeric port gives port 80. The settings are saved to the
    ''' session's proxy settings, and any exception clears the stored Proxy value.
    ''' </summary>
    Private Shared Sub InitProxy()
        Dim proxyServerAndPort As String

        Try
            Dim f As Microsoft.Win32.RegistryKey
            f = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3")
            proxyServerAndPort = f.GetValue("Proxy", "")
            f.Close()
        Catch ex As Exception
            proxyServerAndPort = ""
        End Try


        Try
            If String.IsNullOrEmpty(proxyServerAndPort) Then
                Exit Sub
            End If
            Dim proxyServerAndPortArray() As String = proxyServerAndPort.Split(New Char() {":"c}, System.StringSplitOptions.RemoveEmptyEntries)
            If (proxyServerAndPortArray.Length > 0) Then
                If Not (String.IsNullOrEmpty(proxyServerAndPortArray(0))) Then
                    With Common.UserSession.ProxySettings()
                        .UseDefaultProxy = False
                        .ProxyServer = proxyServerAndPortArray(0)
                        Dim domainName As String = My.Settings.ProxyDomain
                        Dim useDomain As Boolean = Not String.IsNullOrEmpty(domainName)
                        If useDomain Then .Domain = domainName

                        Dim port As Integer
                        If (proxyServerAndPortArray.Length > 1) AndAlso Not String.IsNullOrEmpty(proxyServerAndPortArray(1)) AndAlso Integer.TryParse(proxyServerAndPortArray(1), port) Then
                            .ProxyPort = port
                        Else
                            .ProxyPort = 80
                        End If
                        .Save()

                        ' When a ProxyDomain is configured, the process-wide default proxy is
                        ' replaced only if the user's Windows domain matches it, ignoring case. A
                        ' different domain leaves the Try before that step, while the empty branch
                        ' lets a match fall through.
                        If useDomain AndAlso Environment.UserDomainName.Equals(domainName, StringComparison.OrdinalIgnoreCase) Then
                        ElseIf useDomain Then
                            Exit Try
                        End If
                        ' Uses the stored "host:port" text as the address, bypasses the proxy for
                        ' local addresses and sends the current user's default credentials.
                        Net.WebRequest.DefaultWebProxy = New System.Net.WebProxy(proxyServerAndPort, True, Nothing, Net.CredentialCache.DefaultCredentials)
                    End With
                End If
            End If
        Catch ex As Exception

            Dim proxyReg As Microsoft.Win32.RegistryKey
            proxyReg = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3")
            proxyReg.SetValue("Proxy", "")
            proxyReg.Close()
        End Try


    End Sub


    ''' <summary>
    ''' Restores the session and proxy settings from the registry and mirrors them into the
    ''' controls. An empty saved service name means a first run, so configured defaults are used
    ''' instead.
    ''' </summary>
    Private Sub LoadSettings()
        Try
            Common.UserSession.LoadFromRegistry()
            Common.UserSession.ProxySettings.Load()
        Catch ex As Exception
            MessageBox.Show(ex.Message, My.Resources.Localization_Login.LoadSettingsFromRegistry, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        If String.IsNullOrEmpty(Common.UserSession.Service().Name) Then
            If Not String.IsNullOrEmpty(My.Settings.SelectDefaultService) Then
                ' IndexOf returns -1 when the default name is not in the list, and that leaves no
                ' service selected.
                cServices.SelectedIndex = cServices.Items.IndexOf(My.Settings.SelectDefaultService.ToString)
            Else
                cServices.SelectedIndex = 0
            End If
            If My.Settings.UseWindowsAuthByDefault Then
                ' Index 0 is SQL Server authentication and index 1 is Windows authentication,
                ' matching the restore branch below.
                cAuthentication.SelectedIndex = 1
            Else
                cAuthentication.SelectedIndex = 0
            End If
        Else
            cServices.Text = Common.UserSession.Service().Name
            cUsername.Text = Common.UserSession.User().Username
            ' The password is never restored; the user types it again or it stays empty.
            cPassword.Text = String.Empty
            cUseRemoting.Checked = (Common.UserSession.Service.AccessMethod() = Braletix.Common.Data.afAccessLayer.eAccessMethod.Remoting)
            If Common.UserSession.Service().AuthenticationMode() = Utils.AuthenticationMode.SQLServer Then
                cAuthentication.SelectedIndex = 0
            Else
                cAuthentication.SelectedIndex = 1
            End If


            ' Only manual entry restores the connection fields from the session. For a listed
            ' service they are left to the selection handler, which fills them from the XML.
            If cServices.Text.Equals(My.Resources.Localization_Login.ManualServiceText) Then
                cMainProject.Text = Common.UserSession.Service().MainProjectName
                cAuthentication.Text = New Braletix.Common.Utils.AuthenticationModeHelper().AuthenticationModeToString(Common.UserSession.Service().AuthenticationMode)
                cServer.Text = Common.UserSession.Service().Server
                cDatabase.Text = Common.UserSession.Service().Database
                cWebUIUrl.Text = Common.UserSession.Service().WebUIUrl
                cDocHost.Text = Common.UserSession.Service().DocHost
                cRemotingHost.Text = Common.UserSession.Service().RemotingHost
                If (Common.UserSession.Service().PublisherServiceUrls.Count > 0) Then
                    cWebPublisher.Text = Common.UserSession.Service().PublisherServiceUrls(0)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the controls into the session and writes the session to the registry. Under Windows
    ''' authentication the stored user name is the current Windows identity. A registry failure is
    ''' shown as a message, but the logon goes on.
    ''' </summary>
    Private Sub SaveSettings()
        With Braletix.Common.UserSession.User()
            .Username = If(cAuthentication.Text.Equals(My.Resources.Localization_Login.SQLServerAuthenticationText), Me.cUsername.Text, Security.Principal.WindowsIdentity.GetCurrent().Name())
            .Password = Me.cPassword.Text
        End With
        With Braletix.Common.UserSession.Service()
            .Database = cDatabase.Text
            .Server = cServer.Text
            .Name = cServices.Text
            .AuthenticationMode = If(cAuthentication.Text = My.Resources.Localization_Login.SQLServerAuthenticationText, _
                                     Utils.AuthenticationMode.SQLServer, Utils.AuthenticationMode.Windows)
            .AccessMethod = If(cUseRemoting.Checked, Braletix.Common.Data.afAccessLayer.eAccessMethod.Remoting, Braletix.Common.Data.afAccessLayer.eAccessMethod.Sql)
            .WebUIUrl = cWebUIUrl.Text
            .DocHost = cDocHost.Text
            .RemotingHost = cRemotingHost.Text
            If Not String.IsNullOrEmpty(cMainProject.Text) Then
                .MainProjectName = cMainProject.Text
            End If


            If (Me.gCurrentPublisherUrlList IsNot Nothing) Then
                'Assign the list of publisher urls to the session.
                .PublisherServiceUrls = Me.gCurrentPublisherUrlList
            Else
                'The selected service was not defined in the services file.
                'Use the value of the web publisher textbox instead.
                .PublisherServiceUrls = New List(Of String)
                .PublisherServiceUrls.Add(cWebPublisher.Text)
            End If
        End With
        Try
            Common.UserSession.SaveToRegistry()
        Catch ex As Exception
            MessageBox.Show(ex.Message, My.Resources.Localization_Login.SaveSettingsToRegistry, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on both selection change and validation. The connection fields can be edited only for
    ''' the manual entry at index 0. For a listed service it saves the chosen name under the
    ''' product's registry key, copies the matching XML entry into the fields and site values, and
    ''' then may start the connection probe.
    ''' </summary>
    Private Sub cServices_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cServices.Validated, cServices.SelectedIndexChanged
        Dim enableEditing As Boolean = (cServices.SelectedIndex = 0)
        cServer.Enabled = enableEditing
        cDatabase.Enabled = enableEditing
        cWebUIUrl.Enabled = enableEditing
        cDocHost.Enabled = enableEditing
        cRemotingHost.Enabled = enableEditing
        cMainProject.Enabled = enableEditing
        cWebPublisher.Enabled = enableEditing
        If cServices.Text.Equals(My.Resources.Localization_Login.ManualServiceText, StringComparison.OrdinalIgnoreCase) = False Then
            Dim serviceNodes As XmlNodeList
            Try
                ' Writes to the registry only when the selected name differs from the name already
                ' in the session.
                If Me.cServices.SelectedItem() IsNot Nothing AndAlso Not Me.cServices.SelectedItem().Equals(Common.UserSession.Service().Name) Then
                    Using rk As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\" & My.Application.Info.ProductName)
                        rk.SetValue("Service", Me.cServices.SelectedItem().ToString())
                    End Using
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, My.Resources.Localization_Login.UnableToLoadServiceSettings, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            serviceNodes = gServiceList.SelectNodes("Services/Service")
            For Each service As XmlElement In serviceNodes
                ' Matches the Name element's inner text exactly against the selected item. The
                ' Server, Database, WebUrl and RemotingHost elements must be present in the
                ' matching entry, because they are read without a check.
                If Me.cServices.SelectedItem() IsNot Nothing AndAlso service.SelectSingleNode("Name") IsNot Nothing AndAlso service.SelectSingleNode("Name").InnerText.Equals(Me.cServices.SelectedItem().ToString) Then
                    cServer.Text = service.SelectSingleNode("Server").InnerText
                    cDatabase.Text = service.SelectSingleNode("Database").InnerText
                    cWebUIUrl.Text = service.SelectSingleNode("WebUrl").InnerText
                    Dim XmlNode As XmlNode = service.SelectSingleNode("DocHost")
                    cDocHost.Text = If(XmlNode IsNot Nothing, XmlNode.InnerText, String.Empty)
                    cRemotingHost.Text = service.SelectSingleNode("RemotingHost").InnerText
                    XmlNode = service.SelectSingleNode("MainProjectName")
                    ' A missing MainProjectName falls back to the DefaultMainProject setting. A
                    ' missing DocHost gives an empty field.
                    cMainProject.Text = If(XmlNode IsNot Nothing, XmlNode.InnerText, My.Settings.DefaultMainProject)
                    XmlNode = service.SelectSingleNode("ApplicationName")

                    XmlNode = service.SelectSingleNode("IsR3Site")
                    If XmlNode IsNot Nothing Then
                        ' TryParse leaves the flag False when the text is not "true" or "false",
                        ' ignoring case.
                        Boolean.TryParse(XmlNode.InnerText, Me.gIsR3Site)
                    End If
                    XmlNode = service.SelectSingleNode("SMTPServer")
                    If XmlNode IsNot Nothing Then
                        Me.gSmtpServer = XmlNode.InnerText
                    End If
                    XmlNode = service.SelectSingleNode("SMTPServerPort")
                    If XmlNode IsNot Nothing Then
                        ' The element text is converted to Integer by VB conversion, so "25"
                        ' becomes 25.
                        gSmtpServerPort = XmlNode.InnerText
                    End If
                    'webpublisher handled here
                    Dim publisherPaths As XmlNodeList = service.SelectNodes("WebPublishers/WebPublisherUrl")
                    ' Replaced on every match. Each WebPublisherUrl element adds its last child's
                    ' inner text, and the first URL is shown in the text box.
                    Me.gCurrentPublisherUrlList = New List(Of String)
                    For Each publisherElement As XmlElement In publisherPaths
                        Me.gCurrentPublisherUrlList.Add(publisherElement.LastChild.InnerText)
                    Next
                    If Me.gCurrentPublisherUrlList.Count > 0 Then
                        cWebPublisher.Text = Me.gCurrentPublisherUrlList.Item(0)
                    Else
                        cWebPublisher.Text = String.Empty
                    End If
                    ' The first entry whose name matches wins if the file lists a name twice.
                    Exit For
                End If
            Next

        End If
        Try
            ' A new worker is created on every call and stored in the shared field. With the
            ' checker setting off or the server field empty, no probe runs and the checkbox keeps
            ' its current state.
            If My.Settings.UseDatabaseServerChecker AndAlso Not String.IsNullOrEmpty(cServer.Text) Then
                cBackGroundWorkerCheckConnection = New System.ComponentModel.BackgroundWorker
                AddHandler cBackGroundWorkerCheckConnection.DoWork, New System.ComponentModel.DoWorkEventHandler(AddressOf CheckConnection)
                AddHandler cBackGroundWorkerCheckConnection.RunWorkerCompleted, New System.ComponentModel.RunWorkerCompletedEventHandler(AddressOf CheckConnectionCompleted)
                cBackGroundWorkerCheckConnection.RunWorkerAsync()
            Else
                gUseRemoting = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, My.Resources.Localization_Login.CheckingConnectionToDataBaseServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Shared cBackGroundWorkerCheckConnection As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Runs on the worker thread through a VB relaxed delegate, which lets this parameterless
    ''' method act as the DoWork handler. It starts an asynchronous connect to port 1433 and polls
    ''' Connected 21 times, 100 ms apart, so it gives up after about 2.1 seconds. The Using block
    ''' disposes the client on both the early exit and the time-out.
    ''' </summary>
    Private Sub CheckConnection()

        Try
            Dim serverName As String = Me.cServer.Text

            Using client As TcpClient = New TcpClient
            client.BeginConnect(serverName, 1433, AddressOf AsynchConnectionCheck, Nothing)
            For i As Integer = 0 To 20
                If client.Connected Then
                    gUseRemoting = False
                    Exit Sub
                Else
                    gUseRemoting = True
                    Thread.Sleep(100)
                End If
            Next
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message, My.Resources.Localization_Login.CheckingConnectionToDataBaseServer, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub
    ''' <summary>
    ''' The completion callback handed to BeginConnect. The result is taken by the polling loop in
    ''' CheckConnection instead.
    ''' </summary>
    Private Shared Sub AsynchConnectionCheck(ByVal asyncresult As System.IAsyncResult)
    End Sub
    ''' <summary>
    ''' Runs when the worker finishes. A reachable SQL port unchecks remoting so direct SQL is used;
    ''' an unreachable one falls back to gWebEnabled.
    ''' </summary>
    Private Sub CheckConnectionCompleted()
        If gUseRemoting = True Then
            cUseRemoting.Checked = gWebEnabled
        Else
            cUseRemoting.CheckState = CheckState.Unchecked
        End If
    End Sub

    Private Sub cLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cLogin.Click

        DoLogOn()
    End Sub


    ''' <summary>
    ''' The arrow at the end of the button text tracks the state: "»" means collapsed and "«" means
    ''' expanded. Expanding enables the connection fields only when the combo text is the manual
    ''' entry item.
    ''' </summary>
    Private Sub cOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cOptions.Click
        If cOptions.Text = String.Format("{0} »", My.Resources.Localization_Login.OptionsLabelText) Then
            'Expand the dialog and show the options controls
            Me.Height = CSng(572 * GetDpi())
            cPanelOptions.Visible = True
            Dim enable As Boolean = (cServices.Text = My.Resources.Localization_Login.ManualServiceText)
            cServer.Enabled = enable
            cDatabase.Enabled = enable
            cWebUIUrl.Enabled = enable
            cDocHost.Enabled = enable
            cRemotingHost.Enabled = enable
            cMainProject.Enabled = enable
            cWebPublisher.Enabled = enable
            cOptions.Text = String.Format("{0} «", My.Resources.Localization_Login.OptionsLabelText)
        Else
            'Shrink the dialog and hide the options controls
            cPanelOptions.Visible = False
            cOptions.Text = String.Format("{0} »", My.Resources.Localization_Login.OptionsLabelText)
            Me.Height = 292 * GetDpi()

            cServer.Enabled = False
            cDatabase.Enabled = False
            cWebUIUrl.Enabled = False
            cDocHost.Enabled = False
            cRemotingHost.Enabled = False
            cMainProject.Enabled = False
            cWebPublisher.Enabled = False

        End If
    End Sub
    ''' <summary>
    ''' Returns the vertical DPI divided by 96, for example 1.0 at 96 dpi and 1.25 at 120 dpi. Every
    ''' form height is multiplied by this factor.
    ''' </summary>
    Private Function GetDpi() As Single
        Using gr As Graphics = CreateGraphics()
            Return gr.DpiY / 96
        End Using
    End Function

    ''' <summary>
    ''' SQL Server authentication enables the credential boxes and clears a user name left over from
    ''' Windows mode, so the user types a SQL login. Any other choice locks the boxes and shows the
    ''' Windows identity name.
    ''' </summary>
    Private Sub cAuthentication_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cAuthentication.TextChanged, cAuthentication.SelectedValueChanged

        If cAuthentication.Text = "SQL Server Authentication" Then
            cUsername.Enabled = True
            cPassword.Enabled = True
            If cUsername.Text.ToString = Security.Principal.WindowsIdentity.GetCurrent().Name.ToString Then
                cUsername.Text = Nothing
                cPassword.Text = Nothing
            End If
        Else
            cUsername.Enabled = False
            cPassword.Enabled = False
            cUsername.Text = Security.Principal.WindowsIdentity.GetCurrent().Name.ToString
        End If

    End Sub


    Private Sub LogOn_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try
            Me.Focus()
            Me.BringToFront()

            ' A user name restored from the registry puts the cursor straight in the password box.
            If cUsername.Text.Length > 0 Then
                cPassword.Focus()
            Else
                cUsername.Focus()
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub cPassword_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cPassword.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Enter in the password box starts the same logon as the login button.
            Me.cUseRemoting.Enabled = False
            Me.DoLogOn()
        End If
    End Sub

    ''' <summary>
    ''' Checks for and installs a ClickOnce update synchronously on the UI thread. A download
    ''' failure or an unsupported deployment shows a message and returns, so the login continues.
    ''' Other exceptions reach the catch in LogOn_Load.
    ''' </summary>
    Private Sub InstallUpdateSyncWithInfo()
        Dim info As System.Deployment.Application.UpdateCheckInfo = Nothing
        Dim ad As System.Deployment.Application.ApplicationDeployment = System.Deployment.Application.ApplicationDeployment.CurrentDeployment
        Try
            info = ad.CheckForDetailedUpdate()

        Catch dde As System.Deployment.Application.DeploymentDownloadException
            ' The exception will be thrown if CheckForDetailedUpdate finds the 
            ' new deployment but cannot download the deployment manifest.
            'This will allow your user to try again later.
            MessageBox.Show("The new version of the application cannot be downloaded at this time. " & vbLf & vbLf & _
                                "Please check your network connection, or contact System Administrator. " & _
                                "Error: " + dde.Message)
            Return

        Catch ioe As InvalidOperationException
            ' This will be thrown if Application Updates feature is not enabled for your application.
            MessageBox.Show("This application cannot be updated. It is likely not a ClickOnce application. Error: " + ioe.Message)
            Return
        End Try

        If info.UpdateAvailable Then
            Dim doUpdate As Boolean = True
            ' An optional update needs the user to confirm with OK. A required update is announced
            ' and then installed without asking.
            If Not info.IsUpdateRequired Then
                Dim dr As DialogResult = MessageBox.Show("An update is available. Would you like to update the application now?", "Update Available", MessageBoxButtons.OKCancel)
                If Not (System.Windows.Forms.DialogResult.OK = dr) Then
                    doUpdate = False
                End If
            Else
                ' Display a message that the app MUST reboot. Display the minimum required version.
                MessageBox.Show("This application has detected a mandatory update from your current version to version " + info.MinimumRequiredVersion.ToString() + ". The application will now install the update and restart.", "Update Available", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            If doUpdate Then
                Try
                    Dim dlg As New NewVersionDialog
                    ' Refresh and DoEvents paint the progress dialog before Update blocks the UI
                    ' thread. Restart then launches the updated version.
                    dlg.Show()
                    dlg.Refresh()
                    Application.DoEvents()
                    ad.Update()
                    dlg.Close()
                    System.Windows.Forms.Application.Restart()
                Catch dde As System.Deployment.Application.DeploymentDownloadException
                    ' This exception will be thrown when ClickOnce cannot download the
                    ' new version of the application... 

                    MessageBox.Show("Cannot install the latest version of the application. " & vbLf & vbLf & _
                    "Please check your network connection, or contact System Administrator.")
                    Return
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Stores the proxy text box exactly as typed, ignoring any error. InitProxy reads it on the
    ''' next load.
    ''' </summary>
    Private Sub SaveProxyToRegistry()
        Try
            Dim f As Microsoft.Win32.RegistryKey
            f = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3")
            f.SetValue("Proxy", cProxyServerAndPort.Text)
            f.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Saves the proxy as soon as focus leaves the box, as well as when the form closes.
    ''' </summary>
    Private Sub cProxyServerAndPort_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cProxyServerAndPort.Leave
        SaveProxyToRegistry()
    End Sub

    ''' <summary>
    ''' Cancel ends the whole application, not just this dialog.
    ''' </summary>
    Private Sub cCancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cCancelButton.Click
        Application.Exit()
    End Sub

    Private Sub cLabelLoading_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cLabelLoading.Click

    End Sub
End Class
