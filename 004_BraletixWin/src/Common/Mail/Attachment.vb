' Keeps mail attachments in a collection that skips an object it already holds, and describes each
' attachment by a file name plus a reference, view name and key telling where its contents come
' from. The collection can build attachments itself through its two string overloads of Add, or
' take ready ones. The constructor chosen decides which of FileRef, ViewName and PrimKey get
' filled, and the starting values of FromFileStore and FileSaved.
Namespace Common.Mail

Public Class AttachmentCollection
  Inherits CollectionBase

  Public Sub Add(ByVal pAttachment As Attachment)
    ' Adding the same object a second time leaves a single entry.
    If Not (InnerList.Contains(pAttachment)) Then
      InnerList.Add(pAttachment)
    End If
  End Sub

  'Create Attachment From FileStore
  Public Sub Add(ByVal pFileName As String, ByVal pViewName As String, ByVal pPrimKey As String)
    ' The key goes into FileRef, not PrimKey, so entries added through this overload keep a null
    ' PrimKey.
    Dim poAttachment As New Attachment(pFileName, pViewName, pPrimKey)
    If Not (InnerList.Contains(poAttachment)) Then
      InnerList.Add(poAttachment)
    End If
  End Sub

  'Create Attachment, not from FileStore
  Public Sub Add(ByVal pFileName As String)
    Dim poAttachment As New Attachment(pFileName)
    If Not (InnerList.Contains(poAttachment)) Then
      InnerList.Add(poAttachment)
    End If
  End Sub

  Public Sub Remove(ByVal pAttachment As Attachment)
    InnerList.Remove(pAttachment)
  End Sub

  Public Function CountDownloadableFiles() As Integer
    Dim vCount As Integer = 0
    For Each vAttachment As Attachment In InnerList
      ' Counts entries that have neither a view name nor a key. An entry built from a file name
      ' alone counts; one built with a view name does not.
      If vAttachment.ViewName Is Nothing And vAttachment.PrimKey Is Nothing Then
        vCount = vCount + 1
      End If
    Next
    Return vCount
  End Function

End Class

Public Class Attachment
  Private gFileName As String
  Private gFileRef As String
  Private gViewName As String = Nothing
  Private gPrimKey As String = Nothing

  Private gFromFileStore As Boolean = False
  Private gFileSaved As Boolean = False

  'From disk or string resource (not saved)
  Public Sub New(ByVal pFileName As String)
    gFileName = pFileName
    gFromFileStore = False
    gFileSaved = False
  End Sub
  'File from disk
  Public Sub New(ByVal pFileName As String, ByVal pFileRef As String)
    gFileName = pFileName
    gFileRef = pFileRef
    gFromFileStore = False
    gFileSaved = False
  End Sub
  'From FileStore
  Public Sub New(ByVal pFileName As String, ByVal pViewName As String, ByVal pPrimKey As String)
    gFileName = pFileName
    gViewName = pViewName
    gFileRef = pPrimKey
    gFileSaved = False
    gFromFileStore = True
  End Sub
  'From FileStore File already saved
  Public Sub New(ByVal pFileName As String, ByVal pPrimKey As String, ByVal pReadOnly As Boolean)
    gFileName = pFileName
    gFileRef = pPrimKey
    gPrimKey = pPrimKey
    ' The flag sets FileSaved. FromFileStore keeps its False default and ViewName stays null.
    gFileSaved = pReadOnly
  End Sub

  Public ReadOnly Property FileName() As String
    Get
      Return gFileName
    End Get
  End Property

  Public ReadOnly Property FileRef() As String
    Get
      Return gFileRef
    End Get
  End Property

  Public ReadOnly Property ViewName() As String
    Get
      Return gViewName
    End Get
  End Property

  Public Property PrimKey() As String
    Get
      Return gPrimKey
    End Get
    Set(ByVal Value As String)
      gPrimKey = Value
      ' An empty string is stored as Nothing, so PrimKey never returns an empty string and
      ' CountDownloadableFiles treats a blank key as missing.
      If Value = "" Then gPrimKey = Nothing
    End Set
  End Property

  Public ReadOnly Property FromFileStore() As Boolean
    Get
      Return gFromFileStore
    End Get
  End Property

  Public Property FileSaved() As Boolean
    Get
      Return gFileSaved
    End Get
    Set(ByVal Value As Boolean)
      gFileSaved = Value
    End Set
  End Property

End Class

End Namespace
