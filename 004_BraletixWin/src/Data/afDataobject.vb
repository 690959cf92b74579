Namespace Data

    Partial Public Class afDataObject

        Private gIsApplyingGridFilter As Boolean

        ''' <summary>
        ''' True while a grid is applying its filter to this object; child objects do not reload
        ''' on the master's changes meanwhile.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        Public Property IsApplyingGridFilter() As Boolean
            Get
                Return gIsApplyingGridFilter
            End Get
            Set(ByVal value As Boolean)
                gIsApplyingGridFilter = value
            End Set
        End Property

    End Class

End Namespace
