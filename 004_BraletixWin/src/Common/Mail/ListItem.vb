' Pairs display text with a value of any type. ToString returns the display text, so a list that
' shows items by ToString shows that text, while Value and GetValue return the same stored object.
Namespace Common.Mail

Public Class ListItem
    Private gDisplay As String
    Private gValue As Object

    Public ReadOnly Property Display() As String
        Get
            Return gDisplay
        End Get
    End Property

    Public ReadOnly Property Value() As Object
        Get
            Return gValue
        End Get
    End Property

    Public Sub New(ByVal Display As String, ByVal Value As Object)
        gDisplay = Display
        gValue = Value
    End Sub

    Public Overrides Function ToString() As String
        Return gDisplay
    End Function

    Public Function GetValue() As Object
        Return gValue
    End Function

End Class

End Namespace
