Imports System.IO
Imports System.Runtime.InteropServices
Imports ComTypes = System.Runtime.InteropServices.ComTypes

''' <summary>
''' Reads the virtual files of a drop (Outlook attachments and mails, Explorer items of zip
''' folders): "FileGroupDescriptor" gives their names, "FileContents" one stream per file.
''' </summary>
Public Class FileDropHelper

    ''' <summary>
    ''' The drop being read; every format lookup goes through it.
    ''' </summary>
    Private ReadOnly gData As IDataObject

    Public Sub New(ByVal Data As IDataObject)
        gData = Data
    End Sub

    ''' <summary>
    ''' "FileGroupDescriptor" (or "FileGroupDescriptorW"): the file names, as String() when
    ''' AsFileNames, else the raw descriptor stream. "FileContents": a MemoryStream per file.
    ''' Any other format: the drop's own data.
    ''' </summary>
    Public Function GetData(ByVal Format As String, Optional ByVal AsFileNames As Boolean = False) As Object
        Select Case Format
            Case "FileGroupDescriptor", "FileGroupDescriptorW"
                ' Both descriptor names return the Unicode descriptor when the drop offers it, and
                ' the ANSI one otherwise.
                Dim lUnicode As Boolean = gData.GetDataPresent("FileGroupDescriptorW")
                Dim lStream As MemoryStream = TryCast(gData.GetData(If(lUnicode, "FileGroupDescriptorW", "FileGroupDescriptor")), MemoryStream)
                ' A missing descriptor gives Nothing, and without AsFileNames the raw stream comes
                ' back.
                If lStream Is Nothing OrElse Not AsFileNames Then Return lStream
                Return ReadFileNames(lStream.ToArray, lUnicode)
            Case "FileContents"
                ' The file count comes from the names, so with no descriptor lCount is 0 and an
                ' empty array is returned. Entries whose content cannot be read stay Nothing.
                Dim lNames As String() = CType(GetData("FileGroupDescriptor", True), String())
                Dim lCount As Integer = If(lNames Is Nothing, 0, lNames.Length)
                Dim lStreams(lCount - 1) As MemoryStream
                For i As Integer = 0 To lCount - 1
                    lStreams(i) = GetFileContents(i)
                Next
                Return lStreams
            Case Else
                Return gData.GetData(Format)
        End Select
    End Function

    ''' <summary>FILEGROUPDESCRIPTOR: a count, then per file 72 bytes of fields and a 260-character name.</summary>
    Private Shared Function ReadFileNames(ByVal Bytes As Byte(), ByVal Unicode As Boolean) As String()
        Dim lCharSize As Integer = If(Unicode, 2, 1)
        ' Each record is 72 bytes of fields plus a 260-character name: 332 bytes in ANSI and 592
        ' in Unicode.
        Dim lDescriptorSize As Integer = 72 + 260 * lCharSize
        Dim lCount As Integer = BitConverter.ToInt32(Bytes, 0)
        Dim lNames(lCount - 1) As String
        For i As Integer = 0 To lCount - 1
            ' The offset skips the 4-byte count, the earlier records and this record's own fields.
            ' For the second Unicode record (i = 1) that is 4 + 592 + 72 = 668.
            Dim lOffset As Integer = 4 + i * lDescriptorSize + 72
            Dim lName As String
            If Unicode Then
                lName = Text.Encoding.Unicode.GetString(Bytes, lOffset, 260 * 2)
            Else
                lName = Text.Encoding.Default.GetString(Bytes, lOffset, 260)
            End If
            ' The name sits in a fixed buffer ended by NUL, so it is cut at the first NUL; a name
            ' without one keeps all 260 characters.
            Dim lEnd As Integer = lName.IndexOf(ChrW(0))
            lNames(i) = If(lEnd >= 0, lName.Substring(0, lEnd), lName)
        Next
        Return lNames
    End Function

    ''' <summary>The content of the file at Index (through the COM data object, which indexes FileContents).</summary>
    Private Function GetFileContents(ByVal Index As Integer) As MemoryStream
        ' The drop is used as a COM data object directly or, failing that, through the value of
        ' its private innerData field. A type without that field leaves lCom Nothing.
        Dim lCom As ComTypes.IDataObject = TryCast(gData, ComTypes.IDataObject)
        If lCom Is Nothing Then
            Dim lInner As Object = gData.GetType.GetField("innerData", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)?.GetValue(gData)
            lCom = TryCast(lInner, ComTypes.IDataObject)
        End If
        If lCom Is Nothing Then
            ' Without COM only the first file's content can be read.
            Return If(Index = 0, TryCast(gData.GetData("FileContents"), MemoryStream), Nothing)
        End If
        ' lindex picks the file within FileContents, and either a stream or global memory is
        ' accepted as the medium.
        Dim lFormat As New ComTypes.FORMATETC
        lFormat.cfFormat = CShort(DataFormats.GetFormat("FileContents").Id)
        lFormat.dwAspect = ComTypes.DVASPECT.DVASPECT_CONTENT
        lFormat.lindex = Index
        lFormat.tymed = ComTypes.TYMED.TYMED_ISTREAM Or ComTypes.TYMED.TYMED_HGLOBAL
        Dim lMedium As ComTypes.STGMEDIUM
        ' A failing HRESULT surfaces here as an exception, before the Try, so nothing is released.
        lCom.GetData(lFormat, lMedium)
        Try
            Select Case lMedium.tymed
                Case ComTypes.TYMED.TYMED_ISTREAM
                    Dim lComStream As ComTypes.IStream = CType(Marshal.GetObjectForIUnknown(lMedium.unionmember), ComTypes.IStream)
                    Dim lStat As ComTypes.STATSTG
                    ' Stat with flag 1 (STATFLAG_NONAME) leaves out the name. cbSize sizes the
                    ' buffer, and CInt throws for a stream above Integer.MaxValue bytes.
                    lComStream.Stat(lStat, 1)
                    Dim lBuffer(CInt(lStat.cbSize) - 1) As Byte
                    lComStream.Read(lBuffer, lBuffer.Length, IntPtr.Zero)
                    ' The runtime wrapper is released here, while the medium itself is freed in
                    ' Finally.
                    Marshal.ReleaseComObject(lComStream)
                    Return New MemoryStream(lBuffer)
                Case ComTypes.TYMED.TYMED_HGLOBAL
                    ' The global block stays locked only while its GlobalSize bytes are copied.
                    Dim lSize As Integer = CInt(GlobalSize(lMedium.unionmember))
                    Dim lBuffer(lSize - 1) As Byte
                    Marshal.Copy(GlobalLock(lMedium.unionmember), lBuffer, 0, lSize)
                    GlobalUnlock(lMedium.unionmember)
                    Return New MemoryStream(lBuffer)
            End Select
        Finally
            ReleaseStgMedium(lMedium)
        End Try
        ' A medium of any other type is released and then yields Nothing.
        Return Nothing
    End Function

    <DllImport("kernel32.dll")> Private Shared Function GlobalLock(ByVal hMem As IntPtr) As IntPtr
    End Function
    <DllImport("kernel32.dll")> Private Shared Function GlobalUnlock(ByVal hMem As IntPtr) As Boolean
    End Function
    <DllImport("kernel32.dll")> Private Shared Function GlobalSize(ByVal hMem As IntPtr) As UIntPtr
    End Function
    <DllImport("ole32.dll")> Private Shared Sub ReleaseStgMedium(ByRef pmedium As ComTypes.STGMEDIUM)
    End Sub
End Class
