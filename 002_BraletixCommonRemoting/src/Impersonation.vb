Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports Braletix.Common.Data
Imports System.Security.Principal

Public Class Impersonation
    Private Declare Function LogonUserA Lib "advapi32.dll" (ByVal lpszUsername As String, _
        ByVal lpszDomain As String, ByVal lpszPassword As String, _
        ByVal dwLogonType As Integer, ByVal dwLogonProvider As Integer, _
        ByRef phToken As IntPtr) As Integer

    Private Declare Auto Function DuplicateToken Lib "advapi32.dll" (ByVal ExistingTokenHandle As IntPtr, _
        ByVal ImpersonationLevel As Integer, _
        ByRef DuplicateTokenHandle As IntPtr) As Integer

    Private Declare Auto Function RevertToSelf Lib "advapi32.dll" () As Long

    Private Declare Auto Function CloseHandle Lib "kernel32.dll" (ByVal handle As IntPtr) As Long

    Private Shared LOGON32_LOGON_INTERACTIVE As Integer = 2

    Private Shared LOGON32_PROVIDER_DEFAULT As Integer = 0

    Public Shared Function ImpersonateDomainUser(ByVal pConnectionString As String) As WindowsImpersonationContext
        Dim lDomain As String
        Dim lUser As String
        Dim lPassword As String

        Dim lBuilder As SqlConnectionStringBuilder = New SqlConnectionStringBuilder(pConnectionString)

        ' User ID must contain a backslash. For "CORP\svc" the domain is "CORP" and the user is
        ' "svc". Without a backslash, IndexOf returns -1 and Substring(0, -1) throws.
        lDomain = lBuilder.UserID.Substring(0, lBuilder.UserID.IndexOf("\"))
        lUser = lBuilder.UserID.Substring(lBuilder.UserID.IndexOf("\") + 1)
        lPassword = lBuilder.Password
        If String.IsNullOrEmpty(lDomain) OrElse String.IsNullOrEmpty(lUser) OrElse String.IsNullOrEmpty(lPassword) Then Throw New Exception("Impersonation not allowed. Domain, User or Password not specified")

        Dim impersonatedUser As WindowsImpersonationContext = Nothing
        Dim tokenHandle As IntPtr = IntPtr.Zero
        Dim dupTokenHandle As IntPtr = IntPtr.Zero

        ' Reverting first means the logon runs under the process identity. If this returns zero,
        ' nothing is attempted and Nothing is returned.
        If RevertToSelf() Then
            ' Call LogonUser to obtain a handle to an access token.
            If LogonUserA(lUser, lDomain, lPassword, _
                    LOGON32_LOGON_INTERACTIVE, LOGON32_PROVIDER_DEFAULT, _
                    tokenHandle) <> 0 Then
                ' If duplication fails, no exception is raised and the method returns Nothing;
                ' only a failed logon throws.
                If DuplicateToken(tokenHandle, 2, dupTokenHandle) <> 0 Then
                    Dim newId As New WindowsIdentity(dupTokenHandle)
                    impersonatedUser = newId.Impersonate()
                End If
            Else
                Throw New Exception("Login failed during impersonation.")
            End If
        End If

        ' Both handles are closed on every path that reaches here. The throw after a failed logon
        ' exits before this point.
        If Not dupTokenHandle.Equals(IntPtr.Zero) Then
            CloseHandle(dupTokenHandle)
        End If

        If Not tokenHandle.Equals(IntPtr.Zero) Then
            CloseHandle(tokenHandle)
        End If

        ' May be Nothing, so callers must check it before calling Undo.
        Return impersonatedUser
    End Function
End Class
