' Defines a group record for DevExpress list-source grouping that keeps a link to its parent group
' and its own summary dictionary.
Imports System
Imports System.Collections.Generic
Imports DevExpress.Data

Namespace Data
Public Class afListSourceGroupInfo
    Inherits ListSourceGroupInfo

    Private gParentGroup As ListSourceGroupInfo
    ''' <summary>
    ''' Created empty in the constructor and returned by reference through the Summary override, so
    ''' callers fill it directly.
    ''' </summary>
    Private gSummary As Dictionary(Of Object, Object)

    Public Sub New(ByVal pParentGroup As ListSourceGroupInfo)
        gParentGroup = pParentGroup
        gSummary = New Dictionary(Of Object, Object)
    End Sub

#Region "Properties"

    Public Property ParentGroup As ListSourceGroupInfo
        Get
            Return gParentGroup
        End Get
        Set(ByVal value As ListSourceGroupInfo)
            gParentGroup = value
        End Set
    End Property

    Public Overrides ReadOnly Property Summary As Dictionary(Of Object, Object)
        Get
            Return gSummary
        End Get
    End Property

#End Region


End Class
End Namespace
