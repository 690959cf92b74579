Imports System.Security.Cryptography

''' <summary>
''' Holds one downloaded assembly's metadata in plain backing fields with no validation, and gives
''' it an ordering so lists of them can be sorted.
''' </summary>
Public Class DownloadedAssembly
  Implements IComparable(Of DownloadedAssembly)

  Private mFileName As String
  Private mAssemblyName As String
  Private mProjectName As String
  Private mUsesRoot As Boolean
  Private mMajorVersion As Integer
  Private mMinorVersion As Integer
  Private mStatus As AssemblyStatus

  Public Property FileName As String
    Get
      Return mFileName
    End Get
    Set(value As String)
      mFileName = value
    End Set
  End Property

  Public Property AssemblyName As String
    Get
      Return mAssemblyName
    End Get
    Set(value As String)
      mAssemblyName = value
    End Set
  End Property

  Public Property ProjectName As String
    Get
      Return mProjectName
    End Get
    Set(value As String)
      mProjectName = value
    End Set
  End Property

  Public Property UsesRoot As Boolean
    Get
      Return mUsesRoot
    End Get
    Set(value As Boolean)
      mUsesRoot = value
    End Set
  End Property

  ''' <summary>
  ''' Major and minor are kept as separate integers, so version order is numeric rather than
  ''' textual.
  ''' </summary>
  Public Property MajorVersion As Integer
    Get
      Return mMajorVersion
    End Get
    Set(value As Integer)
      mMajorVersion = value
    End Set
  End Property

  Public Property MinorVersion As Integer
    Get
      Return mMinorVersion
    End Get
    Set(value As Integer)
      mMinorVersion = value
    End Set
  End Property

  Public ReadOnly Property Version As String
    Get
      ' E.g. major 1, minor 12 gives "1.12".
      Return String.Format("{0}.{1}", MajorVersion, MinorVersion)
    End Get
  End Property

  Public Property Status As AssemblyStatus
    Get
      Return mStatus
    End Get
    Set(value As AssemblyStatus)
      mStatus = value
    End Set
  End Property

  ''' <summary>
  ''' Other must not be Nothing, because its properties are read without a check; a result of zero
  ''' means the same project and the same major and minor.
  ''' </summary>
  Public Function CompareTo(ByVal other As DownloadedAssembly) As Integer Implements IComparable(Of DownloadedAssembly).CompareTo
    ' Same project: order by major, then minor, e.g. 2.1 sorts after 1.9.
    If ProjectName = other.ProjectName Then
      ' The minor versions are only consulted when the majors tie, e.g. 1.12 against 1.9 compares
      ' 12 with 9 and returns 1, although "1.12" sorts before "1.9" as text.
      If MajorVersion = other.MajorVersion Then
        If MinorVersion = other.MinorVersion Then
          Return 0
        ElseIf MinorVersion > other.MinorVersion Then
          Return 1
        Else
          Return -1
        End If
      ElseIf MajorVersion > other.MajorVersion Then
        Return 1
      Else
        Return -1
      End If
    Else
      ' Different projects fall back to an ordinal-free String.CompareTo on AssemblyName.
      Return Me.AssemblyName.CompareTo(other.AssemblyName)
    End If
  End Function
End Class
