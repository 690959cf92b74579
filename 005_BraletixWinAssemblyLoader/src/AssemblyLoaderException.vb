' Carries assembly-loading failures as an exception whose text is built from a failure kind, an
' assembly name and a group name. The Type, AssemblyName and Group properties feed the Message
' getter, which picks a resource format string by kind each time it is read. The serialization
' constructor and GetObjectData write and read the same three keys, so the exception keeps its
' details when it is marshalled to another application domain.
Imports Microsoft.VisualBasic
Imports System
Imports System.Reflection
Imports System.Text.RegularExpressions

''' <summary>
''' Manages exceptions in App Framework 3
''' </summary>
''' <remarks>Do raise errors OUTSIDE the domain you're trying to call it from.</remarks>
<Serializable()> _
Public Class AssemblyLoaderException
    Inherits Exception


    ''' <summary>
    ''' Rebuilds the text on every read, so changing Type, AssemblyName or Group after construction
    ''' changes Message; an unknown kind falls back to the ResolveFailed format.
    ''' </summary>
    Public Overrides ReadOnly Property Message() As String
        Get
            Select Case gType
                Case ExceptionType.ResolveFailed
                    gMessage = String.Format(My.Resources.ResolveFailed, gAssemblyName)
                Case ExceptionType.GroupDownloadFailed
                    ' The group fills the first placeholder and the assembly name the second,
                    ' while the other formats take only the assembly name.
                    gMessage = String.Format(My.Resources.GroupDownloadFailed, gGroup, gAssemblyName)
                Case ExceptionType.NotPublished
                    gMessage = String.Format(My.Resources.NotPublished, gAssemblyName)
                Case Else
                    gMessage = String.Format(My.Resources.ResolveFailed, gAssemblyName)
            End Select

            Return gMessage
        End Get
    End Property

    ''' <summary>
    ''' Written only by the Message getter; it holds the last text built.
    ''' </summary>
    Private gMessage As String

    ''' <summary>
    ''' Both start as the resource placeholder text, so Message never formats a null, even after the
    ''' parameterless constructor.
    ''' </summary>
    Private gAssemblyName As String = My.Resources.NotSpecified
    Private gGroup As String = My.Resources.NotSpecified

    Public Sub New()
        MyBase.New()
        Type = ExceptionType.ResolveFailed
    End Sub

    Public Property AssemblyName() As String
        Get
            Return gAssemblyName
        End Get
        Set(ByVal value As String)
            ' Null or empty input is stored as the placeholder text rather than as given; Group
            ' follows the same rule.
            If Not String.IsNullOrEmpty(value) Then
                gAssemblyName = value
            Else
                gAssemblyName = My.Resources.NotSpecified
            End If
        End Set
    End Property

    Public Property Group() As String
        Get
            Return gGroup
        End Get
        Set(ByVal value As String)
            If Not String.IsNullOrEmpty(value) Then
                gGroup = value
            Else
                gGroup = My.Resources.NotSpecified
            End If
        End Set
    End Property

    Public Property Type() As ExceptionType
        Get
            Return gType
        End Get
        Set(ByVal value As ExceptionType)
            gType = value
        End Set
    End Property
    Private gType As ExceptionType

    Public Sub New(ByVal pType As ExceptionType, ByVal pAssemblyName As String, Optional ByVal pGroup As String = Nothing)
        MyBase.New()
        ' Assigning through the properties applies their empty-to-placeholder rule, so leaving out
        ' the optional group yields the placeholder.
        Group = pGroup
        AssemblyName = pAssemblyName
        Type = pType
    End Sub

    ''' <summary>
    ''' Rebuilds the exception in the domain that catches it, with its Type, AssemblyName and Group.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
        ' Fields are set directly because the stored values were already normalized by the
        ' setters; the key names must match those in GetObjectData.
        gAssemblyName = info.GetString("AssemblyName")
        gGroup = info.GetString("Group")
        gType = CType(info.GetInt32("Type"), ExceptionType)
    End Sub

    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
        info.AddValue("AssemblyName", gAssemblyName)
        info.AddValue("Group", gGroup)
        ' The kind is stored as an integer and cast back to ExceptionType when read.
        info.AddValue("Type", CInt(gType))
    End Sub

End Class
