Namespace Global.Braletix.Common.Data

    ''' <summary>One record source of a report, linked to its parent source by fields.</summary>
    <Serializable()>
    Public Class afReportRecordSource
        Inherits afRecordSource

        ''' <summary>
        ''' SqlGetReportData finds a source by this ID, ignoring case. With duplicate IDs, the first
        ''' one in the list is used.
        ''' </summary>
        Public Property ID As String
        Public Property ParentReportRecordSource As String
        Public Property ParentReportLinkFields As New List(Of afReportRecordSourceLinkField)

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The base properties are copied through the afRecordSource copy constructor. ID and the
        ''' parent links start empty.
        ''' </summary>
        Public Sub New(ByVal pRecordSource As afRecordSource)
            MyBase.New(pRecordSource)
        End Sub
    End Class

    <Serializable()>
    Public Class afReportRecordSourceCollection
        Inherits List(Of afReportRecordSource)
    End Class

    <Serializable()>
    Public Class afReportRecordSourceLinkField
        Public Property ParentField As String
        Public Property ChildField As String
    End Class

End Namespace
