''' <summary>
''' Event arguments holding a single Cancel flag that a handler can set and the code raising the
''' event can read back.
''' </summary>
Public Class BeforeSaveEventArgs
    Inherits EventArgs
    Private gCancel As Boolean

    Public Property Cancel() As Boolean
        Get
            Return gCancel
        End Get
        Set(ByVal Value As Boolean)
            gCancel = Value
        End Set
    End Property


End Class
