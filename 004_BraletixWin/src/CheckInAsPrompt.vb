''' <summary>
''' Prompt pre-filled with the given file name; NewName reads and writes the cNewName text directly.
''' </summary>
Public Class CheckInAsPrompt

    Sub New(ByVal pFileName As String)
        MyBase.New()
        InitializeComponent()
        cNewName.Text = pFileName
    End Sub


    Public Property NewName() As String
        Get
            Return(cNewName.Text)
        End Get
        Set(ByVal Value As String)
            cNewName.Text=Value
        End Set
    End Property

End Class
