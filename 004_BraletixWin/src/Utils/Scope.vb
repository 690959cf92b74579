''' <summary>
''' Holds the current instance of T for everyone that shares T (one per application). A new T is
''' made on first read when none was set.
''' </summary>
Public Class Scope(Of T As {Class, New})

    Private Shared sCurrent As T
    Private Shared ReadOnly sLock As New Object

    Public Property Current() As T
        Get
            SyncLock sLock
                If sCurrent Is Nothing Then sCurrent = New T
                Return sCurrent
            End SyncLock
        End Get
        Set(ByVal value As T)
            SyncLock sLock
                sCurrent = value
            End SyncLock
        End Set
    End Property
End Class
