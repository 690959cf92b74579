Imports System.ComponentModel
Imports Braletix.Common

Namespace Controls
    ''' <summary>
    ''' A WebBrowser that opens pages of the Velrevan web site (UserSession.Service.WebUIUrl) and
    ''' tells whether it follows domain changes.
    ''' </summary>
    Public Class afWebBrowser
        Inherits WebBrowser

        Private gDomainIndependant As Boolean

        ''' <summary>Raised when a page asks for its window size (script window.resizeTo or open features).</summary>
        Public Event ClientToHostWindow(ByVal sender As Object, ByVal e As BrowserExtendedNavigatingEventArgs)
        ''' <summary>Raised when a page closes its window (script window.close).</summary>
        Public Event Quit(ByVal sender As Object, ByVal e As EventArgs)

        <DefaultValue(False)> Public Property DomainIndependant() As Boolean
            Get
                Return gDomainIndependant
            End Get
            Set(ByVal value As Boolean)
                gDomainIndependant = value
            End Set
        End Property

        ''' <summary>
        ''' Opens RelativeUrl of the web site, with QueryString when given.
        ''' </summary>
        Public Sub NavigateToVelrevanPage(ByVal RelativeUrl As String, ByVal QueryString As String, ByVal DomainIndependent As Boolean)
            gDomainIndependant = DomainIndependent
            Dim lUrl As String = UserSession.Service.WebUIUrl.TrimEnd("/"c) & "/" & RelativeUrl.TrimStart("/"c)
            If Not String.IsNullOrEmpty(QueryString) Then
                lUrl &= If(lUrl.Contains("?"), "&", "?") & QueryString.TrimStart("?"c)
            End If
            Navigate(lUrl)
        End Sub

        Protected Sub OnClientToHostWindow(ByVal e As BrowserExtendedNavigatingEventArgs)
            RaiseEvent ClientToHostWindow(Me, e)
        End Sub

        Protected Sub OnQuit()
            RaiseEvent Quit(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>The window size a page asks for.</summary>
    Public Class BrowserExtendedNavigatingEventArgs
        Inherits CancelEventArgs

        Private gCX As Integer
        Private gCY As Integer

        Public Sub New(ByVal CX As Integer, ByVal CY As Integer)
            gCX = CX
            gCY = CY
        End Sub

        Public ReadOnly Property CX() As Integer
            Get
                Return gCX
            End Get
        End Property

        Public ReadOnly Property CY() As Integer
            Get
                Return gCY
            End Get
        End Property
    End Class
End Namespace
