' Dialog for editing the development connection and service settings held on UserSession.Service.
' On load, the stored Dev values fill the editors. The Use Current button replaces them with the
' live session values. The close handler writes the editor values back and persists them, but only
' when the dialog closes with OK. SetFields breaks a SQL connection string into separate editors,
' and the close handler rebuilds the string from those same five editors.
Imports Braletix.Common
Imports Braletix.Common.Data
Imports System.Data.SqlClient
Imports Microsoft.Win32

Public Class DesignSettings
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Filled from the registry on load. It only drives the checkbox and is never written back.
    ''' </summary>
    Private mEnableVisualInheritance As Boolean

    Private Sub DesignSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.SetFields(New SqlConnectionStringBuilder(UserSession.Service.DevConnectionString))
            Me.cWebUIUrl.EditValue = UserSession.Service.DevWebUIUrl
            Me.cDocHost.EditValue = UserSession.Service.DevDocHost
            Me.cRemotingHost.EditValue = UserSession.Service.DevRemotingHost
            ' Access method 3 checks the box. On save, checked writes 3 and unchecked writes 2, so
            ' any other stored value becomes 2 after an OK close.
            Me.cUseRemoting.Checked = (UserSession.Service.DevAccessMethod = 3)
            Me.cIsR3Site.Checked = UserSession.Service.DevIsR3Site
            Me.cServiceName.EditValue = UserSession.Service.DevServiceName

            Try
                Using vRegKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Developer Express")
                    ' A missing value defaults to "true", which reads as disabled. A missing key
                    ' (Nothing) or non-boolean text throws here, and the catch turns that into
                    ' False.
                    Me.mEnableVisualInheritance = Not Boolean.Parse(vRegKey.GetValue("DisableVisualInheritance", "true").ToString)
                End Using
            Catch ex As Exception
                Me.mEnableVisualInheritance = False
            End Try
            Me.cVisualInheritanceEnabled.Checked = Me.mEnableVisualInheritance

        Catch ex As Exception
            CR3.HandleException(ex)
        End Try
    End Sub

    Private Sub DesignSettings_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        If Me.DialogResult = System.Windows.Forms.DialogResult.OK Then
            Try
                ' A fresh builder keeps only these five keywords, so any other settings in the
                ' previous Dev connection string are dropped.
                Dim vSQlConStrBuilder As New SqlConnectionStringBuilder
                vSQlConStrBuilder.DataSource = CStr(Me.cServer.EditValue)
                vSQlConStrBuilder.InitialCatalog = CStr(Me.cDatabase.EditValue)
                vSQlConStrBuilder.UserID = CStr(Me.cUsername.EditValue)
                vSQlConStrBuilder.Password = CStr(Me.cPassword.EditValue)
                vSQlConStrBuilder.IntegratedSecurity = CBool(Me.cIntegratedSecurity.EditValue)
                UserSession.Service.DevConnectionString = vSQlConStrBuilder.ConnectionString
                UserSession.Service.DevWebUIUrl = CStr(Me.cWebUIUrl.EditValue)
                UserSession.Service.DevDocHost = CStr(Me.cDocHost.EditValue)
                UserSession.Service.DevRemotingHost = CStr(Me.cRemotingHost.EditValue)
                UserSession.Service.DevAccessMethod = CType(IIf(Me.cUseRemoting.Checked, 3, 2), afAccessLayer.eAccessMethod)
                UserSession.Service.DevIsR3Site = Me.cIsR3Site.Checked
                UserSession.Service.DevServiceName = CStr(Me.cServiceName.EditValue)
            Catch ex As Exception
                CR3.HandleException(ex)
            End Try
            ' Kept in its own Try so saving still runs if an assignment above failed partway,
            ' which persists whatever was already assigned.
            Try
                UserSession.SaveDevConnectionString()
            Catch ex As Exception
                CR3.HandleException(ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Expects a parsed builder; absent keywords come through as empty text and False.
    ''' </summary>
    Private Sub SetFields(ByVal vSQlConStrBuilder As SqlConnectionStringBuilder)
        Me.cServer.EditValue = vSQlConStrBuilder.DataSource
        Me.cDatabase.EditValue = vSQlConStrBuilder.InitialCatalog
        Me.cUsername.EditValue = vSQlConStrBuilder.UserID
        Me.cPassword.EditValue = vSQlConStrBuilder.Password
        Me.cIntegratedSecurity.EditValue = vSQlConStrBuilder.IntegratedSecurity
    End Sub

    ''' <summary>
    ''' Copies the active session values rather than the Dev ones. Nothing is stored until the
    ''' dialog closes with OK.
    ''' </summary>
    Private Sub cUseCurrent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cUseCurrent.Click
        Try
            Me.SetFields(New SqlConnectionStringBuilder(UserSession.ConnectionString))
            Me.cWebUIUrl.EditValue = UserSession.Service.WebUIUrl
            Me.cDocHost.EditValue = UserSession.Service.DocHost
            Me.cRemotingHost.EditValue = UserSession.Service.RemotingHost
            Me.cUseRemoting.Checked = (UserSession.Service.AccessMethod = 3)
            Me.cIsR3Site.Checked = UserSession.Service.IsR3Site
            Me.cServiceName.EditValue = UserSession.Service.Name
        Catch ex As Exception
            CR3.HandleException(ex)
        End Try
    End Sub
End Class
