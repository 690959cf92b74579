' Shows a download prompt for a mail attachment or stored file, and lets the user open it, save
' it, or cancel. The caller supplies the file name, a primary key and optionally an item type, and
' on load these are displayed and the captions are localized. Choosing Open or Save runs
' DownloadFile, which picks a database view from the item type and hands the transfer to
' afFileTransferDialog. The dialog then closes.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data.SqlClient
Imports Braletix.Win.Forms

Namespace Common.MailInterface
Public Class OpenSaveFileDialog
    Inherits afDialog

    Private gDownloadedFileName As String
    Private gFileName As String
    Private gPrimKey As String
    Private gItemType As String
    ''' <summary>
    ''' Used only when ItemType is "FileStore". No constructor sets it, so callers must assign it
    ''' before the user picks an action.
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

    Public Property ViewName() As String
        Get
            Return gViewName
        End Get
        Set(ByVal value As String)
            gViewName = value
        End Set
    End Property

    ''' <summary>
    ''' Properties are stored before InitializeComponent and reach the controls only in the Load
    ''' handler. With this overload ItemType stays Nothing, so DownloadFile falls through to the
    ''' messages view.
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
        cSave.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Save)
        cCancel.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Cancel)
        cOpen.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_Open)
        LabelControl1.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_SaveFileStr)
        LabelControl2.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_Name)
        LabelControl3.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_Type)
        Me.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_FileDownload)
    End Sub

    ''' <summary>
    ''' Runs after construction, so the captions and the name and type fields are filled once the
    ''' controls exist.
    ''' </summary>
    Private Sub OpenSaveFileDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Localization()
        cFileName.Text = FileName
        cFileType.Text = ItemType
    End Sub

    ''' <summary>
    ''' Selecting the option downloads the file and then closes the dialog. Save and Cancel follow
    ''' the same pattern.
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
        Dim lTransferDialog As afFileTransferDialog = Nothing
        ' The item type picks the view that the transfer reads from. "File" and any unrecognised
        ' value map to fixed views, and "FileStore" maps to ViewName.
        If ItemType = "File" Then
            lView = "stbv_Mail_FoldersFiles"
        ElseIf ItemType = "FileStore" Then
            lView = ViewName
        Else
            lView = "stbv_Mail_MessagesFiles"
        End If
        Try
            If pAction = "Open" Then
                Dim lTempPath As String = System.IO.Path.GetTempPath
                ' Forward slashes become directory separators so that GetFileName strips any
                ' folder part. For example, "docs/report.pdf" downloads as report.pdf in the temp
                ' folder.
                Dim lLocalName As String = System.IO.Path.GetFileName(FileName.Replace("/"c, System.IO.Path.DirectorySeparatorChar))

                gDownloadedFileName = lTempPath & lLocalName
                lTransferDialog = New afFileTransferDialog(lTempPath, lLocalName, lView, PrimKey)
                lTransferDialog.OpenAfterDownload = True
                lTransferDialog.ShowDialog()

            ElseIf pAction = "Save" Then
                Dim lSaveDialog As New SaveFileDialog
                ' The save prompt suggests the stored name inside the user's Personal folder.
                lSaveDialog.FileName = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), FileName)
                ' The text after the last dot becomes the default extension and the first filter
                ' entry. For example, "q1.data.xlsx" gives DefaultExt "xlsx" and the filter
                ' "*.xlsx|*.xlsx|All Files (*.*)|*.*". Names without a dot get only the catch-all
                ' filter.
                If FileName.IndexOf(".") > -1 Then
                    lSaveDialog.DefaultExt = FileName.Substring(FileName.LastIndexOf(".") + 1)
                    lSaveDialog.Filter = "*." & lSaveDialog.DefaultExt & "|*." & lSaveDialog.DefaultExt & "|All Files (*.*)|*.*"
                Else
                    lSaveDialog.Filter = "All Files (*.*)|*.*"
                End If
                Dim lResult As DialogResult = lSaveDialog.ShowDialog
                ' Cancelling the save prompt downloads nothing. On OK, the chosen path is split
                ' into a folder and a file name for the transfer.
                If lResult = Windows.Forms.DialogResult.OK Then
                    lTransferDialog = New afFileTransferDialog(System.IO.Path.GetDirectoryName(lSaveDialog.FileName), System.IO.Path.GetFileName(lSaveDialog.FileName), lView, PrimKey)
                    lTransferDialog.ShowDialog()
                End If
            End If
        Catch ex As Exception
            ' Errors from either path go to CR3.HandleException instead of propagating, and the
            ' calling handler still closes the dialog.
            CR3.HandleException(ex)
        End Try
    End Sub

End Class
End Namespace
