Option Strict On
Option Explicit On


Namespace My.Resources

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Braletix.Win.AssemblyLoader.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property GroupDownloadFailed() As String
            Get
                Return ResourceManager.GetString("GroupDownloadFailed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property InvalidName() As String
            Get
                Return ResourceManager.GetString("InvalidName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NotFound() As String
            Get
                Return ResourceManager.GetString("NotFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NotPublished() As String
            Get
                Return ResourceManager.GetString("NotPublished", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NotSpecified() As String
            Get
                Return ResourceManager.GetString("NotSpecified", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RequiredLibraryNotFound() As String
            Get
                Return ResourceManager.GetString("RequiredLibraryNotFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ResolveFailed() As String
            Get
                Return ResourceManager.GetString("ResolveFailed", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
