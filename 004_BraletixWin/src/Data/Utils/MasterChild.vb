' Holds a pair of strings, Master and Child, as plain get/set properties with no validation or
' link between the two values.
Namespace Data.Utils
Public Class MasterChild
    Private gMaster As String
    Public Property Master() As String
        Get
            Return gMaster
        End Get
        Set(ByVal Value As String)
            gMaster = Value
        End Set
    End Property

    Private gChild As String
    Public Property Child() As String
        Get
            Return gChild
        End Get
        Set(ByVal Value As String)
            gChild = Value
        End Set
    End Property

End Class
End Namespace
