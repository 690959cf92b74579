Option Strict On
Option Explicit On


Namespace My.Resources

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Class Localization_Login

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Sys.WinClient.Login.Localization_Login", GetType(Localization_Login).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Shared ReadOnly Property ADUpdateAsyncCheckForUpdateCompletedFailed() As String
            Get
                Return ResourceManager.GetString("ADUpdateAsyncCheckForUpdateCompletedFailed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CheckingConnectionToDataBaseServer() As String
            Get
                Return ResourceManager.GetString("CheckingConnectionToDataBaseServer", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LoadServiceListFailed() As String
            Get
                Return ResourceManager.GetString("LoadServiceListFailed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LoadSettingsFromRegistry() As String
            Get
                Return ResourceManager.GetString("LoadSettingsFromRegistry", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LoginFailed() As String
            Get
                Return ResourceManager.GetString("LoginFailed", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ManualServiceText() As String
            Get
                Return ResourceManager.GetString("ManualServiceText", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OptionsLabelText() As String
            Get
                Return ResourceManager.GetString("OptionsLabelText", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SaveSettingsToRegistry() As String
            Get
                Return ResourceManager.GetString("SaveSettingsToRegistry", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SQLServerAuthenticationText() As String
            Get
                Return ResourceManager.GetString("SQLServerAuthenticationText", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UnableToLoadServiceSettings() As String
            Get
                Return ResourceManager.GetString("UnableToLoadServiceSettings", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WindowsAuthenticationText() As String
            Get
                Return ResourceManager.GetString("WindowsAuthenticationText", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
