Imports System
Imports System.Web
Imports Microsoft.Win32
Imports Braletix.Common.Data
Imports Braletix.Common.Security

''' <summary>
''' Each property opens a key under HKEY_CURRENT_USER, reads or writes one value, and closes the
''' key. Nothing is cached, so every get or set goes to the registry and a change is visible at
''' once. CreateSubKey creates a missing key, so getters always get a key object, and an absent
''' value yields the default passed to GetValue. Keys fall into four groups: Dev settings under the
''' root key, per-service settings under ServiceSettings plus the current service name, proxy
''' settings under ProxySettings, and the product's chosen service under ProductSettings plus the
''' assembly name.
''' </summary>
Friend Class RegistrySettings

	Public Sub New()
	End Sub

	''' <summary>
	''' The value is stored as Encryption output and decrypted on read. A missing value reads as "",
	''' and Decrypt("") returns "" unchanged, so the default is an empty string. Setting "" stores
	''' "", because Encrypt also passes it through.
	''' </summary>
	Friend Property DevConnectionString() As String
		Get
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3")
			Dim value As String = CStr(regKey.GetValue("DevConnStr", ""))
			regKey.Close()
			Return Encryption.Decrypt(value)
		End Get
		Set(ByVal value As String)
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3")
			regKey.SetValue("DevConnStr", Encryption.Encrypt(value))
			regKey.Close()
		End Set
	End Property

	''' <summary>
	''' Stored encrypted in the same way as DevConnectionString, with the same empty-string round
	''' trip.
	''' </summary>
	Friend Property DevServiceName() As String
		Get
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3")
			Dim value As String = CStr(regKey.GetValue("DevServiceName", ""))
			regKey.Close()
			Return Encryption.Decrypt(value)
		End Get
		Set(ByVal value As String)
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3")
			regKey.SetValue("DevServiceName", Encryption.Encrypt(value))
			regKey.Close()
		End Set
	End Property

	''' <summary>
	''' Unlike the two properties above, this and the following Dev values are stored as plain text.
	''' </summary>
	Friend Property DevAccessMethod() As String
		Get
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3")
			Dim value As String = CStr(regKey.GetValue("DevAccessMethod", "SqlServer"))
			regKey.Close()
			Return value
		End Get
		Set(ByVal value As String)
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3")
			regKey.SetValue("DevAccessMethod", value)
			regKey.Close()
		End Set
	End Property

	Friend Property DevWebUIUrl() As String
		Get
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3")
			Dim value As String = CStr(regKey.GetValue("DevWebUIUrl", "https://secure.webportal.example"))
			regKey.Close()
			Return value
		End Get
		Set(ByVal value As String)
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3")
			regKey.SetValue("DevWebUIUrl", value)
			regKey.Close()
		End Set
	End Property

	Friend Property DevDocHost() As String
		Get
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3")
			Dim value As String = CStr(regKey.GetValue("DevDocHost", String.Empty))
			regKey.Close()
			Return value
		End Get
		Set(ByVal value As String)
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3")
			regKey.SetValue("DevDocHost", value)
			regKey.Close()
		End Set
	End Property

	Friend Property DevRemotingHost() As String
		Get
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3")
			Dim value As String = CStr(regKey.GetValue("DevRemotingHost", "https://service.appserver.example"))
			regKey.Close()
			Return value
		End Get
		Set(ByVal value As String)
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3")
			regKey.SetValue("DevRemotingHost", value)
			regKey.Close()
		End Set
	End Property

	''' <summary>
	''' SetValue stores a Boolean as its string form, "True" or "False", and CBool converts that
	''' string back. A missing value defaults to False.
	''' </summary>
	Friend Property DevIsR3Site() As Boolean
		Get
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3")
			Dim value As Boolean = CBool(regKey.GetValue("DevIsR3Site", False))
			regKey.Close()
			Return value
		End Get
		Set(ByVal value As Boolean)
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3")
			regKey.SetValue("DevIsR3Site", value)
			regKey.Close()
		End Set
	End Property

	Friend Property Authentication() As String
		Get
			Dim regKey As RegistryKey
			' The key path is rebuilt from UserSession.Service.Name on every access. Changing the
			' current service therefore changes which key all per-service properties read and
			' write, and a current service must be set before any of them is used.
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ServiceSettings\" & UserSession.Service.Name)
			Dim value As String = CStr(regKey.GetValue("Authentication", ""))
			regKey.Close()
			Return value
		End Get
		Set(ByVal value As String)
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ServiceSettings\" & UserSession.Service.Name)
			regKey.SetValue("Authentication", value)
			regKey.Close()
		End Set
	End Property

	Friend Property Database() As String
		Get
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ServiceSettings\" & UserSession.Service.Name)
			Dim value As String = CStr(regKey.GetValue("Database", ""))
			regKey.Close()
			Return value
		End Get
		Set(ByVal value As String)
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ServiceSettings\" & UserSession.Service.Name)
			regKey.SetValue("Database", value)
			regKey.Close()
		End Set
	End Property

	Friend Property Server() As String
		Get
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ServiceSettings\" & UserSession.Service.Name)
			Dim value As String = CStr(regKey.GetValue("Server", ""))
			regKey.Close()
			Return value
		End Get
		Set(ByVal value As String)
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ServiceSettings\" & UserSession.Service.Name)
			regKey.SetValue("Server", value)
			regKey.Close()
		End Set
	End Property

	Friend Property Username() As String
		Get
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ServiceSettings\" & UserSession.Service.Name)
			Dim value As String = CStr(regKey.GetValue("Username", ""))
			regKey.Close()
			Return value
		End Get
		Set(ByVal value As String)
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ServiceSettings\" & UserSession.Service.Name)
			regKey.SetValue("Username", value)
			regKey.Close()
		End Set
	End Property

	''' <summary>
	''' This reads a single Service value under the root key, shared by every program that uses this
	''' class.
	''' </summary>
	<Obsolete("Please use ServiceByName instead")> Friend Property Service() As String
		Get
            Using regKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3")
                Dim value As String = CStr(regKey.GetValue("Service", ""))
                Return value
            End Using
		End Get
		Set(ByVal value As String)
            Dim regKey As RegistryKey
            regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3")
            regKey.SetValue("Service", value)
            regKey.Close()
		End Set
	End Property

	Friend Property ServiceByName() As String
		Get
            ' The key includes the running assembly's name, so each executable keeps its own
            ' selected service.
            Using regKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ProductSettings\" + My.Application.Info.AssemblyName)
                Dim value As String = CStr(regKey.GetValue("Service", ""))
                Return value
            End Using
		End Get
		Set(ByVal value As String)
            Dim regKey As RegistryKey
            regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ProductSettings\" + My.Application.Info.AssemblyName)
            regKey.SetValue("Service", value)
            regKey.Close()
		End Set
	End Property

	''' <summary>
	''' An Integer is written as a DWORD and CInt reads it back. 1000 is returned when the value is
	''' absent.
	''' </summary>
	Friend Property MaxRecords() As Integer
		Get
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ServiceSettings\" & UserSession.Service.Name)
			Dim value As Integer = CInt(regKey.GetValue("MaxRecords", 1000))
			regKey.Close()
			Return value
		End Get
		Set(ByVal value As Integer)
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ServiceSettings\" & UserSession.Service.Name)
			regKey.SetValue("MaxRecords", value)
			regKey.Close()
		End Set
	End Property

	Friend Property WebUIUrl() As String
		Get
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ServiceSettings\" & UserSession.Service.Name)
			Dim value As String = CStr(regKey.GetValue("WebUIUrl", "https://secure.webportal.example"))
			regKey.Close()
			Return value
		End Get
		Set(ByVal value As String)
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ServiceSettings\" & UserSession.Service.Name)
			regKey.SetValue("WebUIUrl", value)
			regKey.Close()
		End Set
	End Property

	Friend Property DocHost() As String
		Get
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ServiceSettings\" & UserSession.Service.Name)
			Dim value As String = CStr(regKey.GetValue("DocHost", String.Empty))
			regKey.Close()
			Return value
		End Get
		Set(ByVal value As String)
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ServiceSettings\" & UserSession.Service.Name)
			regKey.SetValue("DocHost", value)
			regKey.Close()
		End Set
	End Property

	Friend Property IsR3Site() As Boolean
		Get
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ServiceSettings\" & UserSession.Service.Name)
			Dim value As Boolean = CBool(regKey.GetValue("IsR3Site", False))
			regKey.Close()
			Return value
		End Get
		Set(ByVal value As Boolean)
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ServiceSettings\" & UserSession.Service.Name)
			regKey.SetValue("IsR3Site", value)
			regKey.Close()
		End Set
	End Property

	''' <summary>
	''' Per-service counterpart of DevRemotingHost, with the same default when the value is absent.
	''' </summary>
	Friend Property RemotingHost() As String
		Get
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ServiceSettings\" & UserSession.Service.Name)
            Dim value As String = CStr(regKey.GetValue("RemotingHost", "https://service.appserver.example"))
			regKey.Close()
			Return value
		End Get
		Set(ByVal value As String)
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ServiceSettings\" & UserSession.Service.Name)
			regKey.SetValue("RemotingHost", value)
			regKey.Close()
		End Set
	End Property

    Friend Property AccessMethod() As String
        Get
            Dim regKey As RegistryKey
            regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ServiceSettings\" & UserSession.Service.Name)
            Dim value As String = CStr(regKey.GetValue("AccessMethod", "SqlServer"))
            regKey.Close()
            Return value
        End Get
        Set(ByVal value As String)
            Dim regKey As RegistryKey
            regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ServiceSettings\" & UserSession.Service.Name)
            regKey.SetValue("AccessMethod", value)
            regKey.Close()
        End Set
    End Property

    Friend Property UseDefaultProxy() As Boolean
        Get
            Dim regKey As RegistryKey
            regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ProxySettings")
            ' The value is parsed as text with Boolean.Parse, so it must read "True" or "False" in
            ' any case. The setter's Boolean is stored as exactly that string. Absent means
            ' TrueString, so the default is True.
            Dim value As Boolean = Boolean.Parse(CStr(regKey.GetValue("UseDefaultProxy", Boolean.TrueString)))
            regKey.Close()
            Return value
        End Get
        Set(ByVal value As Boolean)
            Dim regKey As RegistryKey
            regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ProxySettings")
            regKey.SetValue("UseDefaultProxy", value)
            regKey.Close()
        End Set
    End Property

    Friend Property ProxyServer() As String
        Get
            Dim regKey As RegistryKey
            regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ProxySettings")
            Dim value As String = CStr(regKey.GetValue("ProxyServer", String.Empty))
            regKey.Close()
            Return value
        End Get
        Set(ByVal value As String)
            Dim regKey As RegistryKey
            regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ProxySettings")
            regKey.SetValue("ProxyServer", value)
            regKey.Close()
        End Set
    End Property

    ''' <summary>
    ''' 0 is returned when no port has been stored.
    ''' </summary>
    Friend Property ProxyPort() As Integer
        Get
            Dim regKey As RegistryKey
            regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ProxySettings")
            Dim value As Integer = CInt(regKey.GetValue("ProxyPort", 0))
            regKey.Close()
            Return value
        End Get
        Set(ByVal value As Integer)
            Dim regKey As RegistryKey
            regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ProxySettings")
            regKey.SetValue("ProxyPort", value)
            regKey.Close()
        End Set
    End Property

    Friend Property ProxyUsername() As String
        Get
            Dim regKey As RegistryKey
            regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ProxySettings")
            Dim value As String = CStr(regKey.GetValue("ProxyUsername", String.Empty))
            regKey.Close()
            Return value
        End Get
        Set(ByVal value As String)
            ' A null or empty value is ignored rather than written. Once a username is stored, it
            ' cannot be cleared through this property, and the previous value stays.
            If Not String.IsNullOrEmpty(value) Then
                Using regKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ProxySettings")
                    regKey.SetValue("ProxyUsername", value)
                End Using
            End If
        End Set
    End Property

    Friend Property ProxyPassword() As String
        Get
            Dim regKey As RegistryKey
            regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ProxySettings")
            Dim value As String = CStr(regKey.GetValue("ProxyPassword", String.Empty))
            regKey.Close()
            Return value
        End Get
        Set(ByVal value As String)
            ' Like ProxyUsername, null or empty input leaves the stored password unchanged; the
            ' value is stored as plain text.
            If Not String.IsNullOrEmpty(value) Then
                Using regKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ProxySettings")
                    regKey.SetValue("ProxyPassword", value)
                End Using
            End If
        End Set
    End Property

    Friend Property ProxyDomain() As String
        Get
            Using regKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ProxySettings")
                Dim value As String = CStr(regKey.GetValue("ProxyDomain", String.Empty))
                Return value
            End Using
        End Get
        Set(ByVal value As String)
            ' Same rule as the other proxy credentials: null or empty input is skipped.
            If Not String.IsNullOrEmpty(value) Then
                Using regKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ProxySettings")
                    regKey.SetValue("ProxyDomain", value)
                End Using
            End If
        End Set
    End Property


    Friend Property SMTPServer() As String
		Get
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ServiceSettings\" & UserSession.Service.Name)
			Dim value As String = CStr(regKey.GetValue("SMTPServer", ""))
			regKey.Close()
			Return value
		End Get
		Set(ByVal value As String)
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ServiceSettings\" & UserSession.Service.Name)
            ' Nothing is replaced by "" because RegistryKey.SetValue rejects a null value.
            regKey.SetValue("SMTPServer", IIf(value IsNot Nothing, value, ""))
			regKey.Close()
		End Set
	End Property

	Friend Property SMTPServerPort() As Integer
		Get
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ServiceSettings\" & UserSession.Service.Name)
			Dim value As Integer = CInt(regKey.GetValue("SMTPServerPort", 25))
			regKey.Close()
			Return value
		End Get
		Set(ByVal value As Integer)
			Dim regKey As RegistryKey
			regKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ServiceSettings\" & UserSession.Service.Name)
            ' Zero is stored as 25. So both a missing value and a value set to 0 read back as port
            ' 25.
            regKey.SetValue("SMTPServerPort", IIf(value <> 0, value, 25))
			regKey.Close()
		End Set
	End Property

	Friend Property MainProjectName() As String
		Get
            Using regKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ServiceSettings\" & UserSession.Service.Name)
                ' An absent value falls back to the application setting DefaultMainProjectName.
                Dim value As String = CStr(regKey.GetValue("MainProjectName", My.Settings.DefaultMainProjectName))
                Return value
            End Using
		End Get
		Set(ByVal value As String)
            Using regKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ServiceSettings\" & UserSession.Service.Name)
                ' Null or empty input writes the default name instead, so the stored value never
                ' becomes empty through this setter.
                regKey.SetValue("MainProjectName", If(Not String.IsNullOrEmpty(value), value, My.Settings.DefaultMainProjectName))
            End Using
		End Set
	End Property

    Friend Property PublisherServiceUrl() As ICollection(Of String)
        Get
            Using regKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ServiceSettings\" & UserSession.Service.Name)
                'value is stored as connection strings separated by ";"
                Dim value As ICollection(Of String) = regKey.GetValue("PublisherServiceUrl", String.Empty).ToString.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
                ' The result is a String array, so it is fixed-size: Add or Remove on the returned
                ' collection throws. Empty segments are dropped, so "a;;b;" reads back as {"a",
                ' "b"}. An entry that contains ";" comes back split into several entries.
                Return value
            End Using
        End Get
        Set(value As ICollection(Of String))
            Using regKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ServiceSettings\" & UserSession.Service.Name)
                'value is stored separated by ";"
                Dim stringArray(value.Count - 1) As String
                value.CopyTo(stringArray, 0)
                regKey.SetValue("PublisherServiceUrl", If(value.Count > 0, String.Join(";", stringArray), String.Empty))
            End Using
        End Set
    End Property
End Class
