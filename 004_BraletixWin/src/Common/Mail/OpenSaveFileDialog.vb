' Asks whether a mail file should be opened, saved or skipped, and hands the actual transfer to
' afFileTransferDialog. Callers pass the file name and primary key to a constructor, optionally
' with the item type, and set ViewName before showing the dialog. On Load the form localizes its
' captions and shows the name and type. Choosing Open or Save calls DownloadFile, and the form
' closes after any choice. Open downloads into the Windows temp folder with OpenAfterDownload set,
' while Save first asks for a target path through a SaveFileDialog.
Namespace Common.Mail
Public Class OpenSaveFileDialog
    Inherits Braletix.Win.Forms.afDialog

    ''' <summary>
    ''' Temp-folder path of the file fetched by the Open action.
    ''' </summary>
    Private gDownloadedFileName As String
    Private gFileName As String
    Private gPrimKey As String
    Private gItemType As String
    Private gViewName As String

    Public Property FileName() As String
        Get
            Return gFileName
        End Get
        Set(ByVal value As String)
            gFileName = value
        End Set
    End Property

    Public Property PrimKey() As String
        Get
            Return gPrimKey
        End Get
        Set(ByVal value As String)
            gPrimKey = value
        End Set
    End Property

    Public Property ItemType() As String
        Get
            Return gItemType
        End Get
        Set(ByVal value As String)
            gItemType = value
        End Set
    End Property

    ''' <summary>
    ''' Used as the source view only when ItemType is "FileStore". No constructor sets it, so it
    ''' must be assigned before the user chooses.
    ''' </summary>
    Public Property ViewName() As String
        Get
            Return gViewName
        End Get
        Set(ByVal value As String)
            gViewName = value
        End Set
    End Property

    ''' <summary>
    ''' ItemType stays Nothing here, which does not equal "File" or "FileStore", so DownloadFile
    ''' uses the messages-files view.
    ''' </summary>
    Public Sub New(ByVal pFileName As String, ByVal pPrimKey As String)
        MyBase.New()
        FileName = pFileName
        PrimKey = pPrimKey
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Sub New(ByVal pFileName As String, ByVal pPrimKey As String, ByVal pItemType As String)
        MyBase.New()
        FileName = pFileName
        PrimKey = pPrimKey
        ItemType = pItemType
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private Sub Localization()
        cSave.Text = Braletix.Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Braletix.Win.Localization.VelrevanString.af_Save)
        cCancel.Text = Braletix.Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Braletix.Win.Localization.VelrevanString.af_Cancel)
        cOpen.Text = Braletix.Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Braletix.Win.Localization.VelrevanString.af_Mail_Open)
        LabelControl1.Text = Braletix.Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Braletix.Win.Localization.VelrevanString.af_Mail_SaveFileStr)
        LabelControl2.Text = Braletix.Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Braletix.Win.Localization.VelrevanString.af_Mail_Name)
        LabelControl3.Text = Braletix.Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Braletix.Win.Localization.VelrevanString.af_Mail_Type)
        Me.Text = Braletix.Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Braletix.Win.Localization.VelrevanString.af_Mail_FileDownload)
    End Sub

    ''' <summary>
    ''' Runs after the constructor, so the FileName and ItemType passed in are already available to
    ''' copy into the fields.
    ''' </summary>
    Private Sub OpenSaveFileDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Localize this form
        Me.Localization()
        cFileName.Text = FileName
        cFileType.Text = ItemType
    End Sub

    ''' <summary>
    ''' Each option handler acts once and closes the form, so only one choice is ever handled.
    ''' </summary>
    Private Sub cOpen_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cOpen.CheckedChanged
        DownloadFile("Open")
        Close()
    End Sub

    Private Sub cSave_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cSave.CheckedChanged
        DownloadFile("Save")
        Close()
    End Sub

    Private Sub cCancel_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cCancel.CheckedChanged
        Close()
    End Sub

    Private Sub DownloadFile(ByVal pAction As String)
        Dim mView As String
        ' "File" maps to the folders-files view and "FileStore" to ViewName. Any other value falls
        ' to the messages-files view.
        If ItemType = "File" Then
            mView = "stbv_Mail_FoldersFiles"
        ElseIf ItemType = "FileStore" Then
            mView = ViewName
        Else
            mView = "stbv_Mail_MessagesFiles"
        End If

        Dim frm As afFileTransferDialog = Nothing
        Try
            If pAction = "Open" Then
                ' Download the file temporarily in the Windows Temp folder
                Dim mTempPath As String = System.IO.Path.GetTempPath
                ' GetFileName drops any directory part, so "a\b.txt" becomes "b.txt".
                Dim mLocalName As String = System.IO.Path.GetFileName(FileName)
                Dim mTargetDir As String = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(System.IO.Path.Combine(mTempPath, mLocalName)))
                ' The combined full path must resolve to a file directly in the temp folder,
                ' compared case-insensitively with the trailing separator trimmed, and the name
                ' must not be empty. Otherwise the ArgumentException goes to the Catch at the end
                ' of this method.
                If String.IsNullOrEmpty(mLocalName) OrElse Not String.Equals(mTargetDir, System.IO.Path.GetFullPath(mTempPath).TrimEnd(System.IO.Path.DirectorySeparatorChar), StringComparison.OrdinalIgnoreCase) Then
                    Throw New ArgumentException("Invalid file name.", "FileName")
                End If

                ' GetTempPath returns a path ending in a directory separator, so plain
                ' concatenation gives a full path.
                gDownloadedFileName = mTempPath & mLocalName

                ' Download the file in this folder
                frm = New afFileTransferDialog(mTempPath, mLocalName, mView, PrimKey)
                frm.OpenAfterDownload = True
                frm.ShowDialog()
            ElseIf pAction = "Save" Then
                Dim d As New SaveFileDialog
                ' Proposes FileName inside the user's Personal (Documents) folder.
                d.FileName = System.IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.Personal), FileName)
                If FileName.IndexOf(".") > -1 Then
                    ' The extension is the text after the last dot. For example, "report.v2.pdf"
                    ' gives DefaultExt "pdf" and the filter "*.pdf|*.pdf|All Files (*.*)|*.*".
                    d.DefaultExt = FileName.Substring(FileName.LastIndexOf(".") + 1)
                    d.Filter = "*." & d.DefaultExt & "|*." & d.DefaultExt & "|All Files (*.*)|*.*"
                Else
                    d.Filter = "All Files (*.*)|*.*"
                End If
                ' If the user cancels the save dialog, no transfer is started.
                Dim r As DialogResult = d.ShowDialog()
                ' Download the file in the final location
                If r = DialogResult.OK Then
                    ' Splits the chosen path into the folder and the file name that the transfer
                    ' dialog expects.
                    frm = New afFileTransferDialog(System.IO.Path.GetDirectoryName(d.FileName), System.IO.Path.GetFileName(d.FileName), mView, PrimKey)
                    frm.ShowDialog()
                End If
            End If
        Catch ex As Exception
            ' Every exception from both actions, including the file-name check, is passed to
            ' CR3.HandleException and is not rethrown.
            CR3.HandleException(ex)
        End Try
    End Sub

End Class
End Namespace
