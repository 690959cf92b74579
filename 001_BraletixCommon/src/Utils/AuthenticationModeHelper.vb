' Translates AuthenticationMode values to and from the text that UserSession writes to and reads
' from RegistrySettings, so both methods must use identical strings for a mode to survive a save
' and load.
Namespace Utils

    Public Class AuthenticationModeHelper
        Public Function AuthenticationModeToString(ByVal pAuthenticationMode As AuthenticationMode) As String
            Select Case pAuthenticationMode
                Case AuthenticationMode.Impersonate
                    Return "SQL Server Impersonation"
                Case AuthenticationMode.IntegratedSecurity
                    Return "Windows Authentication"
                Case Else
                    Return "SQL Server Authentication"
            End Select
        End Function
        Public Function AuthenticationModeFromString(ByVal pAuthenticationMode As String) As AuthenticationMode
            Select Case pAuthenticationMode
                Case "SQL Server Impersonation"
                    Return AuthenticationMode.Impersonate
                Case "Windows Authentication"
                    Return AuthenticationMode.IntegratedSecurity
                ' Any unrecognised or missing registry text falls back to SQLServer, matching the
                ' default branch of the forward conversion.
                Case Else
                    Return AuthenticationMode.SQLServer
            End Select
        End Function
    End Class
End Namespace
