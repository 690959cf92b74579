' Holds a dirty flag and an untyped reference to a control, and signals listeners whenever the
' flag is assigned.
Namespace Forms

    Public Class DirtyIndicator

#Region " Class Variable "


    ' current status
    Private gIsDirty As Boolean

    'reference to control dirty in form
    Private gDirtyIndicatorCtrl As Object

#End Region

#Region " Event "
    ''' <summary>
    ''' Declared Friend, so only code in the same assembly can handle it.
    ''' </summary>
    Friend Event IsDirtyChanged()
#End Region

    Public Property IsDirty() As Boolean
        Get
            Return gIsDirty
        End Get
        Set(ByVal Value As Boolean)
            gIsDirty = Value
            ' Fires on every assignment, even when Value equals the current flag, so handlers may
            ' run repeatedly.
            RaiseEvent IsDirtyChanged()
        End Set
    End Property

#Region " DirtyIndicatorCtrl Property "
    Public Property DirtyIndicatorCtrl() As Object
        Get
            Return gDirtyIndicatorCtrl
        End Get
        Set(ByVal Value As Object)
            ' Accepts any object; this class never touches it when the flag changes.
            gDirtyIndicatorCtrl = Value
        End Set
    End Property


#End Region

End Class

End Namespace
