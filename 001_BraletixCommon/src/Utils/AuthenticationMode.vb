Namespace Utils
    Public Enum AuthenticationMode
        SQLServer
        IntegratedSecurity
        Impersonate
        ''' <summary>
        ''' Windows is another name for value 1, so it compares equal to IntegratedSecurity.
        ''' </summary>
        Windows = IntegratedSecurity
    End Enum
End Namespace
