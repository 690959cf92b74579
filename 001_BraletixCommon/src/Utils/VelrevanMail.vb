Namespace Utils
    ''' <summary>
    ''' Serializable because it is held by VelrevanUser, which is kept in ASP.NET session state.
    ''' </summary>
    <Serializable()>
    Public Class VelrevanMail
        Public DraftsRef As String
        Public SentItemsRef As String
        Public SenderName As String
        Public SenderEmail As String
    End Class
End Namespace
