''' <summary>
''' Holds a list of transfer entries and finds entries in it. Both lookups scan the list in order
''' and return the first case-insensitive match, or Nothing if there is none. The default property
''' matches on PrimKey. GetItemByPath cuts a full path down to its file name before comparing it
''' with FileName. Duplicate entries are allowed, and Add builds an entry from a key and a name.
''' </summary>
Public Class FileTransferFiles
    Inherits List(Of FileTransferFile)

    Default Public ReadOnly Property Item(ByVal PrimKey As String) As FileTransferFile
        Get
            For Each lItem In Me
                If lItem.PrimKey.Equals(PrimKey, StringComparison.OrdinalIgnoreCase) Then
                    Return lItem
                End If
            Next
            Return Nothing
        End Get
    End Property

    Friend Function GetItemByPath(ByVal pFilePath As String) As FileTransferFile
        Dim lFileName As String = System.IO.Path.GetFileName(pFilePath)
        For Each lItem In Me
            If lItem.FileName.Equals(lFileName, StringComparison.OrdinalIgnoreCase) Then
                Return lItem
            End If
        Next
        Return Nothing
    End Function

    Public Overloads Sub Add(ByVal PrimKey As String, ByVal FileName As String)
        Dim lItem As New FileTransferFile
        lItem.PrimKey = PrimKey
        lItem.FileName = FileName
        MyBase.Add(lItem)
    End Sub

End Class
