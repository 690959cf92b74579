' A modal dialog lets the user open, save or skip one file held in a database view and identified
' by a primary key. The caller supplies the file name and key, and optionally the item type,
' through a constructor. On load the captions are localized and the name and type are shown.
' Checking any of the three options closes the form; open and save first run an
' afFileTransferDialog, with the item type choosing the view the file is read from.
Imports System.Windows.Forms
Imports System.IO
Imports DevExpress.XtraLayout

<Obsolete("Use Braletix.Win.Common.Mail.OpenSaveFileDialog")> _
Public Class OpenSaveFileDialog
    Inherits Forms.afDialog

    ''' <summary>
    ''' Full temp-folder path chosen as the download target when the user opens the file.
    ''' </summary>
    Private gDownloadedFileName As String
    Private gFileName As String
    Private gPrimKey As String
    Private gItemType As String
    ''' <summary>
    ''' Read only when ItemType is "FileStore", where it becomes the view passed to the transfer
    ''' dialog.
    ''' </summary>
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

    'Defines the viewname for the filestorescenario fortransferdialog
    Public Property ViewName() As String
        Get
            Return gViewName
        End Get
        Set(ByVal value As String)
            gViewName = value
        End Set
    End Property

    ''' <summary>
    ''' The fields are assigned before InitializeComponent. With this overload ItemType stays
    ''' Nothing, so DownloadFile falls through to the messages view.
    ''' </summary>
    Public Sub New(ByVal pFileName As String, ByVal pPrimKey As String)
        FileName = pFileName
        PrimKey = pPrimKey
        InitializeComponent()
    End Sub

    Public Sub New(ByVal pFileName As String, ByVal pPrimKey As String, ByVal pItemType As String)
        FileName = pFileName
        PrimKey = pPrimKey
        ItemType = pItemType
        InitializeComponent()
    End Sub

    Private Sub Localization()
        cSave.Text = Braletix.Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Braletix.Win.Localization.VelrevanString.af_Save)
        cCancel.Text = Braletix.Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Braletix.Win.Localization.VelrevanString.af_Cancel)
        cOpen.Text = Braletix.Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Braletix.Win.Localization.VelrevanString.af_Mail_Open)

        Me.LabelControl1.Text = Braletix.Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Braletix.Win.Localization.VelrevanString.af_Mail_SaveFileStr)
        Me.LabelControl2.Text = Braletix.Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Braletix.Win.Localization.VelrevanString.af_Mail_Name)
        Me.LabelControl3.Text = Braletix.Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Braletix.Win.Localization.VelrevanString.af_Mail_Type)

        Me.Text = Braletix.Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Braletix.Win.Localization.VelrevanString.af_Mail_FileDownload)
    End Sub

    ''' <summary>
    ''' FileName and ItemType are copied into the controls here, so any change made after the form
    ''' is shown is not displayed.
    ''' </summary>
    Private Sub OpenSaveFileDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Localization()
        Me.cFileName.Text = FileName
        Me.cFileType.Text = ItemType
    End Sub

    ''' <summary>
    ''' DownloadFile blocks while its transfer dialog runs modally, so the form closes only after
    ''' the download finishes or fails.
    ''' </summary>
    Private Sub cOpen_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cOpen.CheckedChanged
        DownloadFile("Open")
        Me.Close()
    End Sub

    Private Sub cSave_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cSave.CheckedChanged
        DownloadFile("Save")
        Me.Close()
    End Sub

    Private Sub cCancel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cCancel.CheckedChanged
        Me.Close()
    End Sub

    Private Sub DownloadFile(ByVal pAction As String)
        Dim lView As String
        Dim lDialog As afFileTransferDialog = Nothing
        ' "File" selects the folders view, "FileStore" selects ViewName, and any other value,
        ' including Nothing, selects the messages view.
        If ItemType = "File" Then
            lView = "stbv_Mail_FoldersFiles"
        Else
            If ItemType = "FileStore" Then
                lView = ViewName
            Else
                lView = "stbv_Mail_MessagesFiles"
            End If
        End If

        Try
            If pAction = "Open" Then
                Dim tempPath As String = Path.GetTempPath()
                ' GetFileName drops any directory part, so "a\b.txt" becomes "b.txt" and the
                ' download lands directly in the temp folder. An empty, "." or ".." name is
                ' rejected and handled by the Catch below.
                Dim lLocalName As String = Path.GetFileName(FileName)
                If String.IsNullOrEmpty(lLocalName) OrElse lLocalName = "." OrElse lLocalName = ".." Then
                    Throw New ArgumentException("Invalid file name.", "FileName")
                End If
                gDownloadedFileName = Path.Combine(tempPath, lLocalName)
                lDialog = New afFileTransferDialog(tempPath, lLocalName, lView, PrimKey)
                lDialog.OpenAfterDownload = True
                lDialog.ShowDialog()
            Else
                If pAction = "Save" Then
                    Dim dlgSave As New SaveFileDialog
                    ' The suggested target is the user's Personal (Documents) folder joined with
                    ' the stored file name.
                    dlgSave.FileName = Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.Personal), FileName)
                    If FileName.IndexOf(".") > -1 Then
                        ' The extension is taken after the last dot. For example, "report.v2.pdf"
                        ' gives "pdf" and the filter "*.pdf|*.pdf|All Files (*.*)|*.*".
                        dlgSave.DefaultExt = FileName.Substring(FileName.LastIndexOf(".") + 1)
                        dlgSave.Filter = "*." & dlgSave.DefaultExt & _
                                         "|*." & dlgSave.DefaultExt & _
                                         "|All Files (*.*)|*.*"
                    Else
                        dlgSave.Filter = "All Files (*.*)|*.*"
                    End If
                    Dim lResult As DialogResult = dlgSave.ShowDialog
                    If lResult = Windows.Forms.DialogResult.OK Then
                        ' The chosen path is split back into folder and name for the transfer. If
                        ' the save dialog is cancelled, nothing is downloaded.
                        lDialog = New afFileTransferDialog(Path.GetDirectoryName(dlgSave.FileName), Path.GetFileName(dlgSave.FileName), lView, PrimKey)
                        lDialog.ShowDialog()
                    End If
                    dlgSave.Dispose()
                End If
            End If
        Catch ex As Exception
            ' Errors are reported here instead of propagating, and the calling handler still
            ' closes the form.
            CR3.HandleException(ex)
        End Try
    End Sub

End Class
