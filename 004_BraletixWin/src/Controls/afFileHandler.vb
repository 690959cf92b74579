' A WinForms user control that puts a file grid over a bound data object and lets the user upload,
' open, save, replace, delete, check out and check in the files its rows describe. On Load it
' finds the child grid bound to the same source, wires drag-and-drop, builds per-extension icons
' and, when check-in enforcement is on, starts a FileSystemWatcher. Toolbar, popup and drop
' actions all end in an afFileTransferDialog whose completion callbacks are marshalled back to the
' UI thread through Invoke. Check-out state passes between steps in shared fields: gPrimKey and
' gCheckInPrimkey carry the affected row's key into the completion callbacks. Opened checked-out
' files sit in one of two path-to-key maps, one polled by a background thread and one read on
' watcher events, until the user is asked to check them in.
Imports System.Windows.Forms.DragEventArgs
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Controls
Imports System.Environment
Imports DevExpress.XtraGrid.Columns

Imports Braletix.Common.Utils
Imports Braletix.Win.Common.Utils

Namespace Controls
<System.ComponentModel.Designer(GetType(Utils.afFileHandlerSmartTagDesigner))> <Serializable()> _
Partial Public Class afFileHandler
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Delegate types used only to re-enter callbacks on the UI thread through Control.Invoke when
    ''' the transfer dialog or the polling thread raises them on another thread.
    ''' </summary>
    Private Delegate Sub SingleParamDelegate(Of T)(ByVal pParam As T)
    Private Delegate Sub ParameterlessDelegate()
    Private Delegate Sub CheckInAfterCloseDelegate(ByVal pPath As String, ByVal pPrimKey As String)
    ''' <summary>
    ''' Raised by AllFilesUploadFinished after a successful upload batch. FilesRemoved is raised
    ''' from the DataTable's RowDeleted handler.
    ''' </summary>
    Public Event FilesAdded As EventHandler
    Public Event FilesRemoved As EventHandler
    ''' <summary>
    ''' Handlers receive the field list about to be inserted and may append fields, swap the list,
    ''' change Path or set Cancel. The upload methods undo any appended fields afterwards.
    ''' </summary>
    Public Event BeforeFileUpload As EventHandler(Of UploadNewFileEventArgs)
    Public Event GridDoubleClicked As EventHandler(Of DoubleClickEventArgs)
    Public Event AfterFileUpload(ByVal pPath As String)
    ''' <summary>
    ''' Raised by DownloadAndOpenInt just before each file's transfer dialog is built.
    ''' AfterFileDownload is raised from FileDownloadedInt with the local path the file was written
    ''' to.
    ''' </summary>
    Public Event BeforeFileDownload(ByVal pFileName As String, ByVal pPrimKey As String)
    Public Event AfterFileDownload(ByVal pPath As String)
    ''' <summary>
    ''' Carries a status and, for cancellations, the affected FileTransferFiles.
    ''' DownloadCancelAppears also reports through this event, so a cancelled download reaches
    ''' subscribers of AllFilesUploaded.
    ''' </summary>
    Public Event AllFilesUploaded As EventHandler(Of ProcessFinishedEventArgs)
    Public Event AllFilesDownloaded As EventHandler(Of ProcessFinishedEventArgs)
    Public Event UploadProcessFinished As EventHandler
    Public Event DownloadProcessFinished As EventHandler

    ''' <summary>
    ''' Created on Load only when check-in enforcement is on and a storage folder exists.
    ''' DefaultPath repoints it when the path changes at run time.
    ''' </summary>
    Dim gWatcher As IO.FileSystemWatcher
    Dim gPopupEnabled As Boolean
    Dim gUseSystemIcons As Boolean
    Dim gIconColumn As GridColumn
    Dim gIconRepository As RepositoryItemImageComboBox

    ''' <summary>
    ''' At most one of gAfGrid and gDxGrid holds a reference at a time. GetFileDispay clears
    ''' whichever grid it finds that is bound to a different source.
    ''' </summary>
    Dim gAfGrid As afGrid
    ''' <summary>
    ''' Declared WithEvents so CurrentRowChanged can follow FocusedRowChanged and enable buttons for
    ''' the focused row.
    ''' </summary>
    Dim WithEvents gGridView As ColumnView
    Dim gDxGrid As DevExpress.XtraGrid.GridControl
    Dim WithEvents gBoundSource As Data.afDataObject
    ''' <summary>
    ''' Assigned from the bound source's DataSource on Load at run time. Its RowDeleted event feeds
    ''' FilesRemoved.
    ''' </summary>
    Dim WithEvents gDT As DataTable
    Dim gFileSizeCol As GridColumn = Nothing
    Dim gPath As String = String.Empty
    Dim gCanCheckInOut As Boolean
    Dim gEnforceSaveAfterDocumentClosed As Boolean
    ''' <summary>
    ''' Seconds by which the local clock runs ahead of the database server, measured once on Load.
    ''' CheckTimesAndOpen uses it to compare local file times with server-stamped Updated values.
    ''' </summary>
    Dim gTimeZoneLag As Long
    ''' <summary>
    ''' Key of the row whose CheckedOut and CheckedOutBy fields FileUploaded clears after the next
    ''' upload completes. Guid.Empty means no check-in is pending.
    ''' </summary>
    Dim gCheckInPrimkey As Guid
    ''' <summary>
    ''' Set by the Replace and Check In From buttons before the open-file dialog is shown.
    ''' cOpenFileDialog_FileOk reads them to choose between replacing one file and uploading new
    ''' ones.
    ''' </summary>
    Dim gReplacefiles As Boolean
    Dim gCheckInAfterReplace As Boolean
    ''' <summary>
    ''' Key of the file currently being checked out. It is set before its download starts and
    ''' consumed and cleared by FileDownloadedInt, which needs it to register the downloaded file
    ''' for watching.
    ''' </summary>
    Dim gPrimKey As String
    ''' <summary>
    ''' Maps local path to row key for opened files that another process still holds exclusively.
    ''' FileClosedCheck polls these until they are released.
    ''' </summary>
    Dim gWatchedFiles As IDictionary(Of String, String)
    ' Guards gWatchedFiles, which the polling thread replaces while other threads add and remove.
    ReadOnly gWatchLock As New Object
    ''' <summary>
    ''' Maps local path to row key for opened files that could be opened exclusively right after
    ''' launch. These are handled through the watcher's Changed event, and code locks on this
    ''' dictionary object itself.
    ''' </summary>
    Dim gWatchedThroughEventFiles As IDictionary(Of String, String)

    ''' <summary>
    ''' Only gCancelCheckOutAlwaysEnabled affects behaviour, through CurrentRowChanged and
    ''' cCheckOut_ItemClick. The other three just keep the values of their obsolete properties.
    ''' </summary>
    Dim gCancelCheckOutAlwaysEnabled As Boolean
    Dim gCancelCheckOutEnable As Boolean
    Dim gCheckOutButtonEnable As Boolean
    Dim gCheckInButtonEnable As Boolean

#Region "public Properties"

    ''' <summary>
    ''' Kept only so existing designer code still compiles. Reads always return Nothing and writes
    ''' are ignored.
    ''' </summary>
    <Obsolete("This field is not used for anything. Please remove it from your code.")> _
    <System.ComponentModel.DefaultValue(GetType(afFileTransferDialog), Nothing)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property vFileTransferDialog() As afFileTransferDialog
        Get
            Return Nothing
        End Get
        Set(ByVal value As afFileTransferDialog)
        End Set
    End Property

#End Region

    <System.ComponentModel.Description("This property is obsolete. Use BoundSource instead.")> _
    <System.ComponentModel.Category("Braletix")> _
    <System.ComponentModel.AttributeProvider(GetType(System.ComponentModel.IListSource))> _
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <Obsolete("This property is obsolete. Use BoundSource instead.")> _
    Public Property BindedSource() As Object
        Get
            ' Forwards to BoundSource so old code keeps the same validation.
            Return BoundSource
        End Get
        Set(ByVal value As Object)
            BoundSource = value
        End Set
    End Property

    <System.ComponentModel.Category("Braletix")> _
    <System.ComponentModel.AttributeProvider(GetType(System.ComponentModel.IListSource))> _
    Public Property BoundSource() As Object
        Get
            Return gBoundSource
        End Get
        Set(ByVal value As Object)
            ' When check-in/out is already on, an afDataObject whose record source lacks an
            ' Updated column is refused with a message and the previous source stays.
            ' CheckTimesAndOpen reads Updated to decide whether a local copy is newer.
            If TypeOf value Is Data.afDataObject Then
                If gCanCheckInOut Then
                    If CType(value, Data.afDataObject).RecordSource.SelectColumns.Contains("Updated") Then
                        gBoundSource = value
                    Else
                        DevExpress.XtraEditors.XtraMessageBox.Show(My.Resources.FH_BoundSource1, My.Resources.G_Error, _
                                                                   MessageBoxButtons.OK)
                    End If
                Else
                    gBoundSource = value
                End If
            Else
                gBoundSource = value
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Braletix")> _
    Public Property ShowMenuBar() As Boolean
        Get
            Return Bar2.Visible
        End Get
        Set(ByVal value As Boolean)
            Bar2.Visible = value
        End Set
    End Property

    <System.ComponentModel.Category("Braletix")> _
    <System.ComponentModel.Browsable(False)> _
    Public Property UseSystemIcons() As Boolean
        Get
            Return gUseSystemIcons
        End Get
        Set(ByVal value As Boolean)
            gUseSystemIcons = value
        End Set
    End Property

    ''' <summary>
    ''' The setter needs BoundSource assigned first. Otherwise it shows a warning and leaves the
    ''' flag unchanged, so designer code must set BoundSource before this property.
    ''' </summary>
    <System.ComponentModel.Description("Aditional columns essential for check in/out functionality: CheckedOut, CheckedOutBy, PrimKey, Updated")> _
    <System.ComponentModel.Category("Braletix")> _
    Public Property UseCheckInAndOutFunctionality() As Boolean
        Get
            Return gCanCheckInOut
        End Get
        Set(ByVal value As Boolean)
            If gBoundSource IsNot Nothing Then
                gCanCheckInOut = value
                ' Only at design time are the check-in related toolbar and popup items shown or
                ' hidden, and enforcement reset. At run time the flag alone changes.
                If Me.DesignMode Then
                    Dim vVisibility As DevExpress.XtraBars.BarItemVisibility
                    If value = True Then
                        vVisibility = DevExpress.XtraBars.BarItemVisibility.Always
                    Else
                        vVisibility = DevExpress.XtraBars.BarItemVisibility.Never

                    End If
                    cCheckIn.Visibility = vVisibility
                    cCheckOut.Visibility = vVisibility
                    cCancelCheckOut.Visibility = vVisibility
                    cCheckInAsNew.Visibility = vVisibility
                    cCheckInFrom.Visibility = vVisibility
                    cPopupCheckIn.Visibility = vVisibility
                    cPopupCheckOut.Visibility = vVisibility
                    cPopupCancelCheckOut.Visibility = vVisibility
                    cPopupCheckInAsNew.Visibility = vVisibility
                    cPopupCheckInFrom.Visibility = vVisibility
                    cUploadGroup.Visibility = vVisibility
                    ' Turning check-in/out off also drops enforcement, which relies on check-out
                    ' state.
                    If value = False Then
                        gEnforceSaveAfterDocumentClosed = False
                    End If
                End If
            Else
                DevExpress.XtraEditors.XtraMessageBox.Show("BoundSource is empty. Please assign " & _
                  "BoundSource First", My.Resources.G_Warning, MessageBoxButtons.OK)
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Braletix")> _
    Public Property UseCheckInEnforcementAfterDocumentCloses() As Boolean
        Get
            Return gEnforceSaveAfterDocumentClosed
        End Get
        Set(ByVal value As Boolean)
            ' Enforcement can only be switched on while check-in/out is enabled. A True value set
            ' earlier is stored as False, so property order matters.
            If gCanCheckInOut Then
                gEnforceSaveAfterDocumentClosed = value
            Else
                gEnforceSaveAfterDocumentClosed = False
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Braletix")> _
   <System.ComponentModel.Browsable(False)> _
    Public Property FileSizeColumn() As DevExpress.XtraGrid.Columns.GridColumn
        Get
            Return gFileSizeCol
        End Get
        Set(ByVal value As DevExpress.XtraGrid.Columns.GridColumn)
            gFileSizeCol = value
        End Set
    End Property

    ''' <summary>
    ''' Always reports False, and assignments are ignored.
    ''' </summary>
    <System.ComponentModel.Category("Braletix")> _
    <System.ComponentModel.Browsable(False)> _
    Public Property ShowDownloadAndSaveButton() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

#Region "Buttons Category"

    '************************************************************************************
    ' --***************************    Buttons Category    ******************************--
    '************************************************************************************

#Region "Behavior"

    ''' <summary>
    ''' Also enables or disables both cancel items at once. CurrentRowChanged later enables Cancel
    ''' Check Out for any checked-out row when this is True, not only for the current user's rows.
    ''' </summary>
    <System.ComponentModel.Category("Braletix Buttons")> _
    <System.ComponentModel.Description("Always enabled Cancel Check Out button and " & _
    "pop-up menu item.")> _
    <System.ComponentModel.DefaultValue(False)> _
    Public Property CancelCheckOutAlwaysEnabled() As Boolean
        Get
            Return gCancelCheckOutAlwaysEnabled
        End Get

        Set(ByVal value As Boolean)
            gCancelCheckOutAlwaysEnabled = value
            cCancelCheckOut.Enabled = value
            cPopupCancelCheckOut.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' The stored value is kept but nothing reads it.
    ''' </summary>
    <System.Obsolete("Use CancelCheckOutAlwaysEnabled for proper logic instead")> _
    <System.ComponentModel.DefaultValue(False)> _
    <System.ComponentModel.Description("This property is obsolete and does nothing. " & _
    "Use CancelCheckOutAlwaysEnabled for proper logic instead.")> _
    <System.ComponentModel.DesignerSerializationVisibility( _
    System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property CancelCheckOutEnable() As Boolean
        Get
            Return gCancelCheckOutEnable
        End Get

        Set(ByVal value As Boolean)
            gCancelCheckOutEnable = value
        End Set
    End Property

#End Region

#Region "Cancel Check Out"
    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property CancelCheckOutVisible() As Boolean
        Get
            Return cCancelCheckOut.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                cCancelCheckOut.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                cPopupCancelCheckOut.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
            Else
                cCancelCheckOut.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                cPopupCancelCheckOut.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property CancelCheckOutCaption() As String
        Get
            Return cCancelCheckOut.Caption
        End Get
        Set(ByVal value As String)
            ' The toolbar item keeps its caption only in CaptionGlyph paint style and is blanked
            ' in icon-only style. The popup item always gets the text. The other caption
            ' properties follow the same rule.
            If cCancelCheckOut.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph Then
                cCancelCheckOut.Caption = value
            Else
                cCancelCheckOut.Caption = String.Empty
            End If

            cPopupCancelCheckOut.Caption = value
        End Set
    End Property
    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property CancelCheckOutTootip() As String
        Get
            Return cCancelCheckOut.Hint
        End Get
        Set(ByVal value As String)
            cPopupCancelCheckOut.Hint = value
            cCancelCheckOut.Hint = value
        End Set
    End Property

    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property CancelCheckOutPopupCaption() As String
        Get
            Return cPopupCancelCheckOut.Caption
        End Get
        Set(ByVal value As String)
            ' This setter blanks the toolbar caption regardless of paint style and gives the text
            ' to the popup item only.
            cCancelCheckOut.Caption = String.Empty
            cPopupCancelCheckOut.Caption = value
        End Set
    End Property

    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property CancelCheckOutPopupTootip() As String
        Get
            Return cPopupCancelCheckOut.Hint
        End Get
        Set(ByVal value As String)
            cPopupCancelCheckOut.Hint = value
        End Set
    End Property

#End Region

#End Region

    ''' <summary>
    ''' Values are trimmed. At run time a leading SpecialFolder name is expanded, so the stored
    ''' value can differ from what was assigned.
    ''' </summary>
    <System.ComponentModel.Category("Braletix")> _
    <System.ComponentModel.DefaultValue("")> _
    <System.ComponentModel.Description("Path where files will be downloaded. Elements of " & _
   "System.Environment.SpecialFolder can be used as first part of path. Eg. Personal\SomeFolderName")> _
    Public Property DefaultPath() As String
        Get
            Return gPath
        End Get
        Set(ByVal value As String)
            If String.IsNullOrEmpty(value) Then
                gPath = String.Empty
            Else
                gPath = value.Trim
                ' Design time keeps the raw text so the designer serializes what the user typed
                ' rather than a machine-specific folder.
                If Not CR3.IsInDesignTime() AndAlso Not String.IsNullOrEmpty(gPath) Then
                    gPath = ParseDefaultPath(gPath)
                    ' Only an existing watcher is repointed. If the path is set before Load, Load
                    ' creates the watcher on the parsed path through GetStoragePath.
                    If gWatcher IsNot Nothing Then
                        gWatcher.Path = gPath
                    End If
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Expands a path whose first segment names an Environment.SpecialFolder member, such as
    ''' "Personal\Docs", into that folder joined with the rest. Any other path is returned
    ''' unchanged.
    ''' </summary>
    Private Shared Function ParseDefaultPath(ByVal pPath As String) As String
        Dim vReturn As String = pPath
        ' The split is capped at two parts so only the first separator counts. "Personal\A\B"
        ' gives "Personal" and "A\B", and empty entries are dropped.
        Dim vSplit() = vReturn.Split(New [Char]() {System.IO.Path.DirectorySeparatorChar}, 2, _
                                             StringSplitOptions.RemoveEmptyEntries)
        Dim vSpecialFolder As Environment.SpecialFolder
        Try
            ' Enum.Parse throws ArgumentException for a first segment that is not a SpecialFolder
            ' name, such as "C:". The catch then returns the original text.
            vSpecialFolder = CType([Enum].Parse(GetType(Environment.SpecialFolder), _
                                                     vSplit(0)), System.Environment.SpecialFolder)
        Catch vException As ArgumentException
            Return pPath
        End Try
        ' With only one segment, e.g. "Desktop", the folder itself is returned.
        If vSplit.Length > 1 Then
            Return IO.Path.Combine(Environment.GetFolderPath(vSpecialFolder), vSplit(1))
        End If

        Return Environment.GetFolderPath(vSpecialFolder)
    End Function

    ''' <summary>
    ''' Right-clicks show cFilePopupMenu only while this is True, as checked in GridClicked.
    ''' </summary>
    <System.ComponentModel.Category("Braletix")> _
    Public Property EnablePopupMenu() As Boolean
        Get
            Return gPopupEnabled
        End Get
        Set(ByVal value As Boolean)
            gPopupEnabled = value
            ' Switching the control's menu on also turns off the afGrid's own popup menu. Setting
            ' False leaves the grid's setting as it was.
            If value And Not gAfGrid Is Nothing Then
                gAfGrid.DisablePopupMenu = True
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Braletix")> _
    <System.ComponentModel.Browsable(False)> _
    Public Property IconRepository() As RepositoryItemImageComboBox
        Get
            Return gIconRepository
        End Get
        Set(ByVal value As RepositoryItemImageComboBox)
            gIconRepository = value
        End Set
    End Property

    <System.ComponentModel.Category("Braletix")> _
    Public Property IconColumn() As GridColumn
        Get
            Return gIconColumn
        End Get
        Set(ByVal value As GridColumn)
            gIconColumn = value
        End Set
    End Property


#Region "Toolbar Settings"

#Region "Upload Button"
    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property ShowUploadButton() As Boolean
        Get
            Return cUploadButton.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                cUploadButton.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
            Else
                cUploadButton.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property UploadButtonCaption() As String
        Get
            Return cUploadButton.Caption
        End Get
        Set(ByVal value As String)
            cUploadButton.Caption = value
        End Set
    End Property
    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property UploadButtonTootip() As String
        Get
            Return cUploadButton.Hint
        End Get
        Set(ByVal value As String)
            cUploadButton.Hint = value

        End Set
    End Property
#End Region

#Region "Download And Open Button"
    ''' <summary>
    ''' Also drives cDAndOpen, the matching popup item, so toolbar and popup stay in step. Most
    ''' Show* properties for paired items work the same way.
    ''' </summary>
    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property ShowDownloadAndOpenButton() As Boolean
        Get
            Return cDAndOButton.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                cDAndOButton.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                cDAndOpen.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
            Else
                cDAndOButton.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                cDAndOpen.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property DownloadAndOpenButtonCaption() As String
        Get
            Return cDAndOpen.Caption
        End Get
        Set(ByVal value As String)
            If cDAndOButton.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph Then
                cDAndOButton.Caption = value
            Else
                cDAndOButton.Caption = String.Empty
            End If
            cDAndOpen.Caption = value
        End Set
    End Property
    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property DownloadAndOpenButtonTootip() As String
        Get
            Return cDAndOButton.Hint
        End Get
        Set(ByVal value As String)
            cDAndOButton.Hint = value
            cDAndOpen.Hint = value
        End Set
    End Property

#End Region

#Region "Delete Button"
    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property ShowDeleteButton() As Boolean
        Get
            Return cDeleteButton.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                cDeleteButton.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                cDelete.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
            Else
                cDeleteButton.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                cDelete.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property DeleteButtonCaption() As String
        Get
            Return cDeleteButton.Caption
        End Get
        Set(ByVal value As String)
            cDeleteButton.Caption = value

        End Set
    End Property

    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property DeleteButtonTootip() As String
        Get
            Return cDeleteButton.Hint
        End Get
        Set(ByVal value As String)
            cDeleteButton.Hint = value
        End Set
    End Property

    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property DeleteButtonPopupCaption() As String
        Get
            Return cDelete.Caption
        End Get
        Set(ByVal value As String)
            cDelete.Caption = value
        End Set
    End Property

    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property DeleteButtonPopupTootip() As String
        Get
            Return cDelete.Hint
        End Get
        Set(ByVal value As String)
            cDelete.Hint = value
        End Set
    End Property

#End Region

#Region "Upload From"

    ''' <summary>
    ''' Controls only cUploadGroup. Load, check-out, cancel and row changes overwrite this from
    ''' check-out state at run time.
    ''' </summary>
    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property AdvancedCheckInEnable() As Boolean
        Get
            Return cUploadGroup.Enabled
        End Get
        Set(ByVal value As Boolean)
            cUploadGroup.Enabled = value
        End Set
    End Property

    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property AdvancedCheckInVisible() As Boolean
        Get
            Return cUploadGroup.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                cUploadGroup.Visibility = DevExpress.XtraBars.BarItemVisibility.Always

            Else
                cUploadGroup.Visibility = DevExpress.XtraBars.BarItemVisibility.Never

            End If
        End Set
    End Property

    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property AdvancedCheckInCaption() As String
        Get
            Return cUploadGroup.Caption

        End Get
        Set(ByVal value As String)
            cUploadGroup.Caption = value

        End Set
    End Property

    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property AdvancedCheckInTootip() As String
        Get
            Return cUploadGroup.Hint
        End Get
        Set(ByVal value As String)
            cUploadGroup.Hint = value
        End Set
    End Property
#End Region

#Region "CheckOut Button"

    <System.Obsolete("Do not force Check Out. Use CancelCheckOutAlwaysEnabled for proper logic instead")> _
    <System.ComponentModel.DefaultValue(False)> _
    <System.ComponentModel.Description("This property is obsolete and does nothing. " & _
    "Do not force Check Out. Use CancelCheckOutAlwaysEnabled for proper logic instead.")> _
    <System.ComponentModel.DesignerSerializationVisibility( _
    System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property CheckOutButtonEnable() As Boolean
        Get
            Return gCheckOutButtonEnable
        End Get
        Set(ByVal value As Boolean)
            gCheckOutButtonEnable = value
        End Set
    End Property
    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property CheckOutButtonVisible() As Boolean
        Get
            Return cCheckOut.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                cCheckOut.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                cPopupCheckOut.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
            Else
                cCheckOut.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                cPopupCheckOut.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property CheckOutButtonCaption() As String
        Get
            Return cPopupCheckOut.Caption
        End Get
        Set(ByVal value As String)
            If cCheckOut.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph Then
                cCheckOut.Caption = value
            Else
                cCheckOut.Caption = String.Empty
            End If
            cPopupCheckOut.Caption = value
        End Set
    End Property
    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property CheckOutButtonTootip() As String
        Get
            Return cCheckOut.Hint
        End Get
        Set(ByVal value As String)
            cCheckOut.Hint = value
            cPopupCheckOut.Hint = value
        End Set
    End Property

#End Region

#Region "Check in Button"

    ''' <summary>
    ''' The getter always returns False, and the assigned value is stored but nothing reads it.
    ''' </summary>
    <System.Obsolete("Do not force Check In. Use CancelCheckOutAlwaysEnabled for proper logic instead")> _
    <System.ComponentModel.DefaultValue(False)> _
    <System.ComponentModel.Description("This property is obsolete and does nothing. " & _
    "Do not force Check In. Use CancelCheckOutAlwaysEnabled for proper logic instead.")> _
    <System.ComponentModel.DesignerSerializationVisibility( _
    System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property CheckInButtonEnable() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            gCheckInButtonEnable = value
        End Set
    End Property
    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property CheckInButtonVisible() As Boolean
        Get
            Return cCheckIn.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                cCheckIn.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                cPopupCheckIn.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
            Else
                cCheckIn.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                cPopupCheckIn.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property CheckInButtonCaption() As String
        Get
            Return cPopupCheckIn.Caption
        End Get
        Set(ByVal value As String)
            If cCheckIn.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph Then
                cCheckIn.Caption = value
            Else
                cCheckIn.Caption = String.Empty
            End If
            cPopupCheckIn.Caption = value
        End Set
    End Property
    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property CheckInButtonTootip() As String
        Get
            Return cCheckIn.Hint
        End Get
        Set(ByVal value As String)
            cCheckIn.Hint = value
            cPopupCheckIn.Hint = value
        End Set
    End Property

#End Region

#Region "Checkin From"

    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property CheckInFromButtonEnable() As Boolean
        Get
            Return cCheckInFrom.Enabled
        End Get
        Set(ByVal value As Boolean)
            cCheckInFrom.Enabled = value
            cPopupCheckInFrom.Enabled = value
        End Set
    End Property

    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property CheckInFromButtonVisible() As Boolean
        Get
            Return cCheckInFrom.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                cCheckInFrom.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                cPopupCheckInFrom.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
            Else
                cCheckInFrom.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                cPopupCheckInFrom.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike the caption setters above, both items get the text regardless of paint style.
    ''' </summary>
    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property CheckInFromButtonCaption() As String
        Get
            Return cPopupCheckInFrom.Caption
        End Get
        Set(ByVal value As String)
            cCheckInFrom.Caption = value
            cPopupCheckInFrom.Caption = value
        End Set
    End Property
    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property CheckInFromButtonTootip() As String
        Get
            Return cCheckInFrom.Hint
        End Get
        Set(ByVal value As String)
            cCheckInFrom.Hint = value
            cPopupCheckInFrom.Hint = value
        End Set
    End Property

#End Region

#Region "Replace Button"

    ''' <summary>
    ''' Enables both replace items. Replacing reads the PrimKey cell of the selected row, so the
    ''' bound source needs that column.
    ''' </summary>
    <System.ComponentModel.Category("Braletix Buttons")> _
    <System.ComponentModel.Description("Column 'PrimKey' is needed in the BoundSource for replace " & _
   "functionality to work")> _
    Public Property ReplaceEnable() As Boolean
        Get
            Return cReplace.Enabled
        End Get
        Set(ByVal value As Boolean)
            cReplace.Enabled = value
            cPopupReplace.Enabled = value
        End Set
    End Property

    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property ReplaceButtonVisible() As Boolean
        Get
            Return cReplace.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                cReplace.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                cPopupReplace.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
            Else
                cReplace.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                cPopupReplace.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property ReplaceButtonCaption() As String
        Get
            Return cPopupReplace.Caption
        End Get
        Set(ByVal value As String)
            If cReplace.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph Then
                cReplace.Caption = value
            Else
                cReplace.Caption = String.Empty
            End If
            cPopupReplace.Caption = value
        End Set
    End Property
    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property ReplaceButtonTootip() As String
        Get
            Return cReplace.Hint
        End Get
        Set(ByVal value As String)
            cReplace.Hint = value
            cPopupReplace.Hint = value

        End Set
    End Property

#End Region

#Region "Check In As New Button"
    <System.ComponentModel.Category("Braletix Buttons")> _
        Public Property CheckInAsNewEnable() As Boolean
        Get
            Return cCheckInAsNew.Enabled
        End Get
        Set(ByVal value As Boolean)
            cCheckInAsNew.Enabled = value
            cPopupCheckInAsNew.Enabled = value
        End Set
    End Property


    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property CheckInAsNewButtonVisible() As Boolean
        Get
            Return cCheckInAsNew.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                cCheckInAsNew.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                cPopupCheckInAsNew.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
            Else
                cCheckInAsNew.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                cPopupCheckInAsNew.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property CheckInAsNewButtonCaption() As String
        Get
            Return cCheckInAsNew.Caption
        End Get
        Set(ByVal value As String)
            cCheckInAsNew.Caption = value
            cPopupCheckInAsNew.Caption = value
        End Set
    End Property
    <System.ComponentModel.Category("Braletix Buttons")> _
    Public Property CheckInAsNewButtonTootip() As String
        Get
            Return cCheckInAsNew.Hint
        End Get
        Set(ByVal value As String)
            cCheckInAsNew.Hint = value
            cPopupCheckInAsNew.Hint = value
        End Set
    End Property

#End Region

#Region "General Settings"
    ''' <summary>
    ''' The getter reports only the download button's style and assumes the others match. Switching
    ''' on copies each item's hint into its caption. The delete button takes the hint of the popup
    ''' item cDelete rather than its own.
    ''' </summary>
    <System.ComponentModel.Category("Braletix")> _
    Public Property ShowCaptionInToobar() As Boolean
        Get
            Return cDAndOButton.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        End Get
        Set(ByVal value As Boolean)
            If value = True Then
                cDAndOButton.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
                cUploadButton.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
                cReplace.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
                cCheckOut.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
                cCheckIn.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
                cCancelCheckOut.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
                cDeleteButton.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
                cDAndOButton.Caption = cDAndOButton.Hint
                cUploadButton.Caption = cUploadButton.Hint
                cReplace.Caption = cReplace.Hint
                cCheckOut.Caption = cCheckOut.Hint
                cCheckIn.Caption = cCheckIn.Hint
                cCancelCheckOut.Caption = cCancelCheckOut.Hint
                cDeleteButton.Caption = cDelete.Hint


            Else
                cDAndOButton.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.Standard
                cUploadButton.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.Standard
                cReplace.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.Standard
                cCheckOut.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.Standard
                cCheckIn.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.Standard
                cCancelCheckOut.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.Standard
                cDeleteButton.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.Standard

                ' Icon-only style: captions are cleared so the toolbar shows glyphs alone.
                ' Captions set before are not restored if style is switched back.
                cDAndOButton.Caption = String.Empty
                cUploadButton.Caption = String.Empty
                cReplace.Caption = String.Empty
                cCheckOut.Caption = String.Empty
                cCheckIn.Caption = String.Empty
                cCancelCheckOut.Caption = String.Empty
                cDeleteButton.Caption = String.Empty
            End If
        End Set
    End Property
#End Region

#End Region

    <System.ComponentModel.Browsable(False)> _
    Public Property OpenFileDialog() As OpenFileDialog
        Get
            Return cOpenFileDialog
        End Get
        Set(ByVal value As OpenFileDialog)
            cOpenFileDialog = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property SaveFileDialog() As SaveFileDialog
        Get
            Return cSaveFileDialog
        End Get
        Set(ByVal value As SaveFileDialog)
            cSaveFileDialog = value
        End Set
    End Property
    ''' <summary>
    ''' Check-in, check-in-from and check-in-as-new popup items all follow one switch, because any
    ''' of them uploads over a file the user holds.
    ''' </summary>
    Private WriteOnly Property CheckInEnabled() As Boolean
        Set(ByVal value As Boolean)
            cCheckIn.Enabled = value
            cPopupCheckIn.Enabled = value
            cPopupCheckInFrom.Enabled = value
            cPopupCheckInAsNew.Enabled = value
        End Set
    End Property
    Private WriteOnly Property CheckOutEnabled() As Boolean
        Set(ByVal value As Boolean)
            cCheckOut.Enabled = value
            cPopupCheckOut.Enabled = value
        End Set
    End Property

    Private WriteOnly Property CancelCheckOutEnabled() As Boolean
        Set(ByVal value As Boolean)
            cCancelCheckOut.Enabled = value
            cPopupCancelCheckOut.Enabled = value
        End Set
    End Property
    ''' <summary>
    ''' Write-only switches for host code. CurrentRowChanged overwrites the download and delete
    ''' buttons on every focus change.
    ''' </summary>
    Public WriteOnly Property DownloadEnabled() As Boolean
        Set(ByVal value As Boolean)
            cDAndOButton.Enabled = value
        End Set
    End Property
    Public WriteOnly Property UploadEnabled() As Boolean
        Set(ByVal value As Boolean)
            cUploadButton.Enabled = value
        End Set
    End Property
    Public WriteOnly Property DeleteEnabled() As Boolean
        Set(ByVal value As Boolean)
            cDeleteButton.Enabled = value
        End Set
    End Property

#Region "Drop Files handler"

    ''' <summary>
    ''' Accepts drags carrying real file paths (FileDrop) or virtual files described by a
    ''' FileGroupDescriptor, showing the copy cursor. Any other data keeps the default effect, so it
    ''' cannot be dropped.
    ''' </summary>
    Private Sub DropEnter(ByVal Sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)

        If e.Data.GetDataPresent("FileGroupDescriptor") OrElse e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    Private Sub DropFiles(ByVal Sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        ' Drops count as uploads only while the upload button is both visible and enabled, so
        ' hiding or disabling it also blocks drag-and-drop.
        If cUploadButton.Visibility = DevExpress.XtraBars.BarItemVisibility.Always AndAlso cUploadButton.Enabled Then
            Dim dragHelper As New FileDropHelper(e.Data)
            Dim vDict As Dictionary(Of String, IO.Stream)


            ' Real paths take the same route as the open-file dialog. Virtual files arrive as
            ' names and in-memory streams and go through UploadStreams.
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                UploadSelFiles(e.Data.GetData(DataFormats.FileDrop))
            ElseIf e.Data.GetDataPresent("FileGroupDescriptor") Then

                Dim vFileNames As String() = dragHelper.GetData("FileGroupDescriptor", True)
                Dim vStreams As IO.MemoryStream() = dragHelper.GetData("FileContents")

                vDict = New Dictionary(Of String, IO.Stream)
                ' Names and streams are paired by index, so the i-th descriptor name keys the i-th
                ' content stream. A duplicate name makes Dictionary.Add throw.
                For i As Integer = 0 To vFileNames.Length - 1

                    vDict.Add(vFileNames(i), vStreams(i))
                Next

                UploadStreams(vDict)
            End If
        Else
            DevExpress.XtraEditors.XtraMessageBox.Show(My.Resources.FH_UploadDisabled)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Returns DefaultPath, or the user's temp folder when it is empty, creating the folder if
    ''' needed. Returns an empty string after showing an error when creation fails, and callers
    ''' treat that as a signal to abort.
    ''' </summary>
    Private Function GetStoragePath() As String
        Dim vPath As String
        If String.IsNullOrEmpty(DefaultPath) Then
            vPath = IO.Path.GetTempPath()
        Else
            vPath = DefaultPath
        End If
        If IO.Directory.Exists(vPath) = False Then
            Try
                IO.Directory.CreateDirectory(vPath)

            Catch ex As Exception
                DevExpress.XtraEditors.XtraMessageBox.Show(String.Format(My.Resources.FH_CouldNotCreate, vPath), My.Resources.G_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return String.Empty
            End Try
        End If
        Return vPath
    End Function

    Private Sub FileHandler_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Every row-dependent button starts disabled. CurrentRowChanged enables them once a row is
        ' focused.
        cDAndOButton.Enabled = False
        cCheckIn.Enabled = False
        cCheckOut.Enabled = False
        cReplace.Enabled = False
        cCancelCheckOut.Enabled = False
        cDeleteButton.Enabled = False
        cUploadGroup.Enabled = False

        ' With a master source, uploads are allowed only while the master has a current row,
        ' because uploads copy master values into the link fields. MasterChanged keeps this in
        ' step afterwards.
        If gBoundSource IsNot Nothing Then
            If gBoundSource.MasterDataSource IsNot Nothing Then
                AddHandler gBoundSource.MasterDataSource.ListChanged, AddressOf MasterChanged
                cUploadButton.Enabled = Not gBoundSource.MasterDataSource.CurrentRow Is Nothing
            End If

        End If

        ' Measured as local minus server in seconds. If the server reads 10:00:00 and the local
        ' clock 10:05:00, the lag is 300, and an Updated of 09:00 server time compares as 09:05
        ' local.
        gTimeZoneLag = DateDiff(DateInterval.Second, Me.GetServerTime(), Date.Now)

        Dim vControl As Control
        ' Only direct child controls are wired for drag-and-drop. Controls nested inside them are
        ' not.
        For Each vControl In Me.Controls
            AddHandler vControl.DragDrop, AddressOf DropFiles
            AddHandler vControl.DragEnter, AddressOf DropEnter
            vControl.AllowDrop = True

        Next
        ' CurrentChanged rebuilds icons for newly loaded rows.
        If gBoundSource IsNot Nothing Then
            AddHandler gBoundSource.CurrentChanged, AddressOf BoundSourceChanged
            If Not Me.DesignMode Then
                gDT = gBoundSource.DataSource
                ' With the delete button hidden, the table's default view refuses deletions, so
                ' rows cannot be removed by other paths either.
                If cDeleteButton.Visibility = DevExpress.XtraBars.BarItemVisibility.Never Then
                    gDT.DefaultView.AllowDelete = False
                End If
            End If

        End If
        ' Must run before the icon setup below, which needs gGridView and the grid references it
        ' sets.
        GetFileDispay()
        If Not gAfGrid Is Nothing Or Not gDxGrid Is Nothing Then
            If Not gIconColumn Is Nothing Then

                gIconRepository.Items.Clear()


                ' Card views with system icons get 32-pixel images. Every other case uses 16
                ' pixels, and the image list size is fixed before any image is added.
                If TypeOf (gGridView) Is DevExpress.XtraGrid.Views.Card.CardView Then
                    If gUseSystemIcons Then
                        cImageList.ImageSize = New System.Drawing.Size(32, 32)
                        InitBoundSource(True)
                    Else
                        cImageList.ImageSize = New System.Drawing.Size(16, 16)
                        InitBoundSource(False)
                    End If

                Else
                    cImageList.ImageSize = New System.Drawing.Size(16, 16)
                    InitBoundSource(False)
                End If
                gIconRepository.SmallImages = cImageList
                gIconRepository.GlyphAlignment = DevExpress.Utils.HorzAlignment.Center
            End If
        End If

        ' The watcher exists only when enforcement is on. It watches subfolders because
        ' checked-out copies live in a folder named after each row's key under the storage path.
        If Not CR3.IsInDesignTime Then
            Dim path As String = GetStoragePath()
            If Not String.IsNullOrEmpty(path) AndAlso gEnforceSaveAfterDocumentClosed Then
                gWatcher = New System.IO.FileSystemWatcher
                gWatcher.Path = path
                gWatcher.IncludeSubdirectories = True
                gWatcher.NotifyFilter = System.IO.NotifyFilters.LastWrite Or System.IO.NotifyFilters.Size Or System.IO.NotifyFilters.FileName
                gWatcher.EnableRaisingEvents = True
                ' Only Changed is handled. FileChanged ignores paths not registered in
                ' gWatchedThroughEventFiles.
                AddHandler gWatcher.Changed, AddressOf FileChanged
            End If
        End If
        ' The column's format string and FileSizeFormat provider render the raw size value.
        If Not Me.DesignMode And Not gFileSizeCol Is Nothing Then
            With gFileSizeCol.DisplayFormat
                .FormatType = DevExpress.Utils.FormatType.Custom
                .FormatString = "FileSize"
                .Format = New FileSizeFormat
            End With
        End If
    End Sub
    ''' <summary>
    ''' For every row with a non-null Filename, adds a combo item whose value is that filename and
    ''' whose image is the icon for its extension. The icon column then shows an icon in place of
    ''' the name. The parameter picks large system icons.
    ''' </summary>
    Private Sub InitBoundSource(ByVal pUseLargeIcons As Boolean)
        Dim vIcon As Bitmap
        Dim vImageIndex As Integer = 0
        For i As Object = 0 To BoundSource.Count - 1
            If Not IsDBNull(gBoundSource(i)("Filename")) Then
                Dim fileName As String = BoundSource(i)("Filename")
                ' Rows whose filename already has an item are skipped, so repeated calls only add
                ' new names. Rows sharing a filename share one item.
                If gIconRepository.Items.GetItem(fileName) Is Nothing Then
                    Dim vExtension As String = IO.Path.GetExtension(fileName)

                    ' A name with no extension is keyed by the G_None resource string, so all such
                    ' files share one image.
                    If String.IsNullOrEmpty(vExtension) Then
                        vExtension = My.Resources.G_None
                    End If
                    ' Images are cached per extension. If ".pdf" is already at index 3, a new PDF
                    ' row reuses index 3. A new extension is appended and gets the last index.
                    If Not cImageList.Images.IndexOfKey(vExtension) >= 0 Then

                        If gUseSystemIcons Then
                            vIcon = clsIcon.GetDefaultIcon(vExtension, If(pUseLargeIcons, clsIcon.IconSize.Large, clsIcon.IconSize.Small), "")
                            cImageList.Images.Add(vExtension, vIcon)
                        Else
                            cImageList.Images.Add(vExtension, Icons.GetIconByExtension(vExtension.Replace(".", String.Empty), True))
                        End If


                        vImageIndex = cImageList.Images.Count - 1
                    Else
                        vImageIndex = cImageList.Images.IndexOfKey(vExtension)
                    End If
                    ' Caption is empty, value is the filename and the third argument is the image
                    ' index.
                    gIconRepository.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem(String.Empty, fileName, vImageIndex))
                    vImageIndex += 1
                End If

            End If
        Next

    End Sub

#Region "Grid handling"
    ''' <summary>
    ''' Picks the first child grid (afGrid or GridControl) whose DataSource is the bound source,
    ''' keeps its default view and wires click handlers. An afGrid is tested before the general
    ''' GridControl case.
    ''' </summary>
    Private Sub GetFileDispay()
        Dim c As Control
        For Each c In Me.Controls
            If TypeOf c Is afGrid Then
                gAfGrid = c

                ' A grid bound to a different source is forgotten and the search goes on, so only
                ' the matching grid drives the control.
                If gAfGrid.DataSource.Equals(gBoundSource) Then
                    gGridView = CType(c, afGrid).DefaultView
                    AddHandler c.MouseClick, AddressOf GridClicked
                    AddHandler c.MouseDoubleClick, AddressOf GridDbClicked
                    Exit Sub
                Else
                    gAfGrid = Nothing
                End If
            ElseIf TypeOf c Is DevExpress.XtraGrid.GridControl Then
                gDxGrid = c

                If gDxGrid.DataSource.Equals(gBoundSource) Then
                    gGridView = CType(c, DevExpress.XtraGrid.GridControl).DefaultView
                    AddHandler c.MouseClick, AddressOf GridClicked
                    AddHandler c.MouseDoubleClick, AddressOf GridDbClicked
                    Exit Sub
                Else
                    gDxGrid = Nothing
                End If
            End If
        Next

    End Sub
#End Region

#Region "Public methods"
    ''' <summary>
    ''' Background loop started by OpenLocalFile or FileDownloadedInt. Every two seconds it tries to
    ''' open each watched file exclusively, and any file that succeeds has been released by its
    ''' program. The user is then asked whether to check it in.
    ''' </summary>
    Private Sub FileClosedCheck()
        Dim vFailed As Dictionary(Of String, String)
        Dim vReleased As Dictionary(Of String, String)
        ' The loop ends once no still-held files remain. Because gWatchedFiles becomes the vFailed
        ' instance, files added by other threads after the swap also keep the loop running.
        Do
            Threading.Thread.Sleep(2000)
            vFailed = New Dictionary(Of String, String)
            vReleased = New Dictionary(Of String, String)
            SyncLock gWatchLock
                For Each vKV As KeyValuePair(Of String, String) In gWatchedFiles
                    Try

                        ' Opening for write with FileShare.None fails while any other process
                        ' holds the file. Success means the program that had it open has let go,
                        ' and the stream is closed at once.
                        Using fs As System.IO.FileStream = IO.File.Open(vKV.Key, IO.FileMode.Open, IO.FileAccess.Write, IO.FileShare.None)
                        End Using
                        vReleased.Add(vKV.Key, vKV.Value)
                    Catch ex As Exception
                        vFailed.Add(vKV.Key, vKV.Value)
                    End Try

                Next
                ' Released files leave the map and held files stay. Later paths added by the UI
                ' thread go into this same dictionary.
                gWatchedFiles = vFailed
            End SyncLock
            ' The user is asked after the lock is released, because the check-in's upload removes
            ' the file from the map on the UI thread.
            For Each vKV As KeyValuePair(Of String, String) In vReleased
                ' A Yes starts a check-in through CheckInAfterClose, which re-enters the UI
                ' thread. A No drops the file from watching, since it was already removed from the
                ' map.
                If DevExpress.XtraEditors.XtraMessageBox.Show(String.Format(My.Resources.FH_FileCheckIn, IO.Path.GetFileName(vKV.Key)), My.Resources.G_Warning, MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                    CheckInAfterClose(vKV.Key, vKV.Value)
                End If
            Next
        Loop While vFailed.Count <> 0
    End Sub
    ''' <summary>
    ''' One handler serves Upload, Replace and Check In From. The flags set by the button handler
    ''' choose the path. Replace modes take only the first selected name and pass
    ''' gCheckInAfterReplace as the check-in switch.
    ''' </summary>
    Private Sub cOpenFileDialog_FileOk(ByVal sender As Object, ByVal e As ComponentModel.CancelEventArgs) Handles cOpenFileDialog.FileOk
        Dim vFileNames As String() = cOpenFileDialog.FileNames
        If gReplacefiles Then
            ReplaceDocument(gCheckInAfterReplace, vFileNames(0))
        Else
            UploadSelFiles(vFileNames)
        End If
    End Sub

    ''' <summary>
    ''' Public entry points that upload files by path without any dialog, through the same route as
    ''' a dialog selection.
    ''' </summary>
    Sub InsertFile(ByVal filename As String)
        UploadSelFiles(New String() {filename})
    End Sub

    Sub InsertFiles(ByVal filenames As String())
        UploadSelFiles(filenames)
    End Sub

    ''' <summary>
    ''' Inserts one record per named stream and queues the stream for upload, like UploadSelFiles
    ''' but for virtual dropped files. Records are written immediately; the dialog then transfers
    ''' the contents.
    ''' </summary>
    Private Sub UploadStreams(ByVal vFiles As IDictionary(Of String, IO.Stream))
        If Not vFiles Is Nothing AndAlso vFiles.Count > 0 Then
            Dim vUpdateList As New List(Of KeyValuePair(Of String, Object))
            Dim vDeleteCount As Integer = 0
            ' One dialog carries the whole batch. FileUploaded fires per file,
            ' AllFilesUploadFinished or UploadCancelAppears once at the end, and UploadFinished on
            ' dispose.
            Dim vFileTransferDialog As New afFileTransferDialog(FileMode.Upload, gBoundSource.RecordSource.ViewName)
            AddHandler vFileTransferDialog.FileCompleted, AddressOf FileUploaded
            AddHandler vFileTransferDialog.AllFilesCompleted, AddressOf AllFilesUploadFinished
            AddHandler vFileTransferDialog.CancelAppears, AddressOf UploadCancelAppears
            AddHandler vFileTransferDialog.Disposed, AddressOf UploadFinished


            ' Each link field takes the master's current-row value under the child column name, so
            ' every new record belongs to the current master row. A missing master current row
            ' would fail here.
            For Each vMasterChild As Data.Utils.MasterChild In gBoundSource.LinkFields
                vUpdateList.Add(New KeyValuePair(Of String, Object)(vMasterChild.Child.ToString, gBoundSource.MasterDataSource.CurrentRow.Item(vMasterChild.Master)))
            Next
            ' Placeholder that the loop always removes first, so the first pass needs no special
            ' case.
            vUpdateList.Add(New KeyValuePair(Of String, Object)("PrimKey", String.Empty))
            Dim vSelCols As New Braletix.Common.Data.Columns.afSelectColumnCollection
            vSelCols.Add("PrimKey")

            Dim vDeleteFirst As Boolean
            For Each vFile As KeyValuePair(Of String, IO.Stream) In vFiles
                Try
                    ' The list always ends with [FileName, PrimKey] from the last file (or the
                    ' placeholder before the first). Both are removed before the new pair is
                    ' added. With one link field L: [L, PrimKey ""] becomes [L, FileName a,
                    ' PrimKey g1], and next pass [L, FileName b, PrimKey g2].
                    vUpdateList.RemoveAt(vUpdateList.Count - 1)
                    If vDeleteFirst Then
                        vUpdateList.RemoveAt(vUpdateList.Count - 1)
                    Else
                        vDeleteFirst = True
                    End If
                    vUpdateList.Add(New KeyValuePair(Of String, Object)("FileName", vFile.Key))
                    vUpdateList.Add(New KeyValuePair(Of String, Object)("PrimKey", Guid.NewGuid))

                    Dim vArgs As New UploadNewFileEventArgs
                    vArgs.UpdatedFields = vUpdateList
                    vArgs.Path = vFile.Key
                    vArgs.Stream = vFile.Value
                    ' The count before the event lets the code work out how many fields handlers
                    ' appended. If a handler adds Author, 4 − 3 = 1 field is trimmed after the
                    ' insert, restoring the shared prefix for the next file.
                    vDeleteCount = vUpdateList.Count
                    RaiseEvent BeforeFileUpload(Me, vArgs)
                    vUpdateList = vArgs.UpdatedFields
                    vDeleteCount = vArgs.UpdatedFields.Count - vDeleteCount

                    If Not vArgs.Cancel Then
                        ' Only PrimKey is selected back, so the first cell of the first returned
                        ' row is the new record's key. The dialog uploads the stream under that
                        ' key.
                        Dim vPrimKey As String = Braletix.Common.Data.afAccessLayer.AddData(gBoundSource.RecordSource.ViewName, vUpdateList, vSelCols, gBoundSource.RecordSource.ViewName).Rows(0).Item(0).ToString
                        vFileTransferDialog.Files.Add(New FileTransferFile With {.FileName = vFile.Key, _
                                                                                 .PrimKey = vPrimKey, _
                                                                                 .Stream = vFile.Value})
                    End If

                    ' Appended fields are removed from the end. If handlers removed fields
                    ' instead, the count is negative and nothing is trimmed.
                    For i As Integer = 1 To vDeleteCount
                        vUpdateList.RemoveAt(vUpdateList.Count - 1)
                    Next
                Catch ex As Exception
                    CR3.HandleException(ex)
                End Try
            Next
            vFileTransferDialog.ResetFocus = True
            vFileTransferDialog.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Inserts a record for each existing file path and queues the path for upload under the
    ''' returned key, then shows the transfer dialog. Missing paths are reported and skipped.
    ''' Per-file failures are handled and the rest continue.
    ''' </summary>
    Private Sub UploadSelFiles(ByRef vFileNames As String())
        If Not vFileNames Is Nothing AndAlso vFileNames.Length > 0 Then
            Dim vUpdateList As New List(Of KeyValuePair(Of String, Object))

            Dim vDeleteCount As Integer = 0
            Dim vFileTransferDialog As New afFileTransferDialog(FileMode.Upload, gBoundSource.RecordSource.ViewName)
            AddHandler vFileTransferDialog.FileCompleted, AddressOf FileUploaded
            AddHandler vFileTransferDialog.AllFilesCompleted, AddressOf AllFilesUploadFinished
            AddHandler vFileTransferDialog.CancelAppears, AddressOf UploadCancelAppears
            AddHandler vFileTransferDialog.Disposed, AddressOf UploadFinished
            For Each vMasterChild As Data.Utils.MasterChild In gBoundSource.LinkFields
                vUpdateList.Add(New KeyValuePair(Of String, Object)(vMasterChild.Child.ToString, gBoundSource.MasterDataSource.CurrentRow.Item(vMasterChild.Master)))
            Next
            vUpdateList.Add(New KeyValuePair(Of String, Object)("PrimKey", String.Empty))
            Dim vSelCols As New Braletix.Common.Data.Columns.afSelectColumnCollection
            vSelCols.Add("PrimKey")

            Dim vDeleteFirst As Boolean
            For Each vPath As String In vFileNames
                Try
                    ' Existence is checked before the list is touched, so a missing file leaves
                    ' the field list intact for the next one.
                    If IO.File.Exists(vPath) Then
                        vUpdateList.RemoveAt(vUpdateList.Count - 1)
                        If vDeleteFirst Then
                            vUpdateList.RemoveAt(vUpdateList.Count - 1)
                        Else
                            vDeleteFirst = True
                        End If
                        vUpdateList.Add(New KeyValuePair(Of String, Object)("FileName", vPath))
                        vUpdateList.Add(New KeyValuePair(Of String, Object)("PrimKey", Guid.NewGuid))

                        Dim vArgs As New UploadNewFileEventArgs
                        vArgs.UpdatedFields = vUpdateList
                        vArgs.Path = vPath
                        vDeleteCount = vUpdateList.Count
                        RaiseEvent BeforeFileUpload(Me, vArgs)
                        vUpdateList = vArgs.UpdatedFields
                        ' Handlers may redirect the upload to another local file. The FileName
                        ' field already added keeps the original path unless a handler changed it
                        ' too.
                        vPath = vArgs.Path
                        vDeleteCount = vArgs.UpdatedFields.Count - vDeleteCount

                        If Not vArgs.Cancel Then
                            Dim vPrimKey As String = Braletix.Common.Data.afAccessLayer.AddData(gBoundSource.RecordSource.ViewName, vUpdateList, vSelCols, gBoundSource.RecordSource.ViewName).Rows(0).Item(0).ToString
                            ' Queued by key and path. An exception before this line leaves the
                            ' record inserted with no content queued.
                            vFileTransferDialog.Files.Add(vPrimKey, vPath)
                        End If

                        For i As Integer = 1 To vDeleteCount
                            vUpdateList.RemoveAt(vUpdateList.Count - 1)
                        Next
                    Else
                        DevExpress.XtraEditors.XtraMessageBox.Show("Cannot find a file " & vPath, My.Resources.G_Error, MessageBoxButtons.OK)
                    End If
                Catch ex As Exception
                    CR3.HandleException(ex)
                End Try
            Next

            vFileTransferDialog.ResetFocus = True
            vFileTransferDialog.ShowDialog()
        End If
    End Sub
    ''' <summary>
    ''' Uploads a file over an existing record. pCheckIn also releases the row's check-out once the
    ''' upload completes. Without pPath the checked-out copy under the storage folder is used, and
    ''' pPrimKey, when given, overrides the selected row's key.
    ''' </summary>
    Private Sub ReplaceDocument(ByVal pCheckIn As Boolean, ByVal pPath As String, Optional ByVal pPrimKey As String = Nothing)
        Dim vFileTransferDialog As New afFileTransferDialog(FileMode.Upload, gBoundSource.RecordSource.ViewName)
        ' The local file is kept after upload. For a check-in FileUploaded deletes the checked-out
        ' copy itself.
        vFileTransferDialog.DeleteUploadedFiles = False
        AddHandler vFileTransferDialog.FileCompleted, AddressOf FileUploaded
        AddHandler vFileTransferDialog.AllFilesCompleted, AddressOf AllFilesUploadFinished
        AddHandler vFileTransferDialog.CancelAppears, AddressOf UploadCancelAppears
        AddHandler vFileTransferDialog.Disposed, AddressOf UploadFinished
        Dim vPrimKey As String
        Dim vPath As String
        If Not gGridView Is Nothing Then
            Try
                Dim vSelectedRows() As Integer = gGridView.GetSelectedRows()

                ' One row at a time: zero rows are refused unless a key was passed in, and more
                ' than one row is always refused. The check-in wording is used only for the
                ' interactive check-in-after-replace case.
                If vSelectedRows.Length < 1 And pPrimKey Is Nothing Then
                    DevExpress.XtraEditors.XtraMessageBox.Show("You have not selected any file", My.Resources.G_Warning, MessageBoxButtons.OK)
                    Exit Try
                ElseIf vSelectedRows.Length > 1 Then
                    If gCanCheckInOut And pPrimKey Is Nothing And gCheckInAfterReplace Then
                        DevExpress.XtraEditors.XtraMessageBox.Show("You cannot check-in a bulk of files. Please do it one file at the time.", _
                                                                   My.Resources.G_Warning, MessageBoxButtons.OK)
                        Exit Try
                    Else
                        DevExpress.XtraEditors.XtraMessageBox.Show("You cannot replace a bulk of files. Please do it one file at the time.", _
                                                                   My.Resources.G_Warning, _
                                                                   MessageBoxButtons.OK)
                        Exit Try
                    End If
                End If

                ' At most one row reaches this loop after the checks above.
                For Each vRow As Integer In vSelectedRows
                    If pPrimKey Is Nothing Then
                        vPrimKey = gGridView.GetRowCellValue(vRow, "PrimKey").ToString
                    Else
                        vPrimKey = pPrimKey
                    End If
                    If pPath IsNot Nothing Then
                        vPath = pPath
                    Else
                        ' Default location of a checked-out copy: storage path, then a folder
                        ' named by the row key, then the file name, e.g. Temp\{key}\report.docx.
                        vPath = IO.Path.Combine(IO.Path.Combine(GetStoragePath(), vPrimKey), CStr(CType(gBoundSource.Item(gGridView.GetDataSourceRowIndex(gGridView.GetSelectedRows()(0))), DataRowView).Item("FileName")))
                    End If

                    ' Dir returns the file's name when it exists and an empty string otherwise.
                    If Dir(vPath).Length > 0 Then
                        Try
                            ' The exclusive-open test refuses to upload a file that another
                            ' program still holds, since its saved content may not be final. The
                            ' dialog is disposed and the method leaves.
                            Using fs As System.IO.FileStream = IO.File.Open(vPath, IO.FileMode.Open, IO.FileAccess.Write, IO.FileShare.None)
                            End Using

                        Catch ex As Exception
                            vFileTransferDialog.Dispose()
                            MsgBox("File " & gBoundSource(gGridView.GetDataSourceRowIndex(vRow))("FileName") & _
                                        " is open by another program , please save file and close program which is using it.")
                            Exit Sub
                        End Try
                        Dim vArgs As New UploadNewFileEventArgs
                        vArgs.UpdatedFields = Nothing
                        vArgs.Path = vPath
                        ' UpdatedFields is Nothing here because a replace only sends content.
                        ' Handlers can still cancel or change the path.
                        RaiseEvent BeforeFileUpload(Me, vArgs)
                        If vArgs.Cancel Then
                            Continue For
                        End If
                        ' The key is converted to a Guid for FileUploaded to find the row by. A
                        ' key that is not a GUID string makes the converter throw, and the
                        ' exception handler catches it.
                        If pCheckIn Then
                            gCheckInPrimkey = ComponentModel.TypeDescriptor.GetConverter(gCheckInPrimkey).ConvertFrom(vPrimKey)
                        End If
                        vFileTransferDialog.Files.Add(vPrimKey, vPath)
                    Else
                        DevExpress.XtraEditors.XtraMessageBox.Show("Cannot find a file " & vPath, My.Resources.G_Error, MessageBoxButtons.OK)
                    End If
                Next
            Catch ex As Exception
                CR3.HandleException(ex)
            End Try
        End If
        ' The dialog is shown even when nothing was queued, e.g. after the no-selection warning.
        Try
            vFileTransferDialog.ResetFocus = True
            vFileTransferDialog.ShowDialog()
        Catch ex As Exception
            CR3.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Per-file completion callback from the transfer dialog, possibly on a worker thread, hence
    ''' the Invoke. After a check-in it clears the row's check-out fields, removes the local copy
    ''' and stops watching the path.
    ''' </summary>
    Sub FileUploaded(ByVal pPath As String)
        If Me.InvokeRequired Then
            Dim vDelegate As New SingleParamDelegate(Of String)(AddressOf FileUploaded)
            Invoke(vDelegate, New Object() {pPath})
        Else
            ' A Guid compared with Nothing compares with Guid.Empty, so this runs only when a
            ' check-in was armed by ReplaceDocument or Check In As New.
            If gCheckInPrimkey <> Nothing Then

                Dim vRowInd As Integer = gBoundSource.Find("PrimKey", gCheckInPrimkey)

                gBoundSource(vRowInd)("CheckedOut") = DBNull.Value

                gBoundSource(vRowInd)("CheckedOutBy") = DBNull.Value

                gBoundSource.EndEdit()
                ' The copy and its folder are deleted only when the path contains the key, i.e. it
                ' lives in the per-key checkout folder. A file checked in from elsewhere is left
                ' alone.
                If pPath.Contains(gCheckInPrimkey.ToString) Then
                    My.Computer.FileSystem.DeleteFile(pPath)
                    My.Computer.FileSystem.DeleteDirectory(IO.Path.GetDirectoryName(pPath), FileIO.DeleteDirectoryOption.DeleteAllContents)
                End If
                ' Reset so later uploads in the same session do not release the row again.
                gCheckInPrimkey = Nothing
            End If
            RemoveFromWatch(pPath)

            RaiseEvent AfterFileUpload(pPath)
        End If
    End Sub


    ''' <summary>
    ''' Batch completion: reloads the source so new or replaced rows appear, rebuilds icons, then
    ''' reports success and raises FilesAdded.
    ''' </summary>
    Sub AllFilesUploadFinished()
        If Me.InvokeRequired Then
            Dim vDelegate As New ParameterlessDelegate(AddressOf AllFilesUploadFinished)
            Me.Invoke(vDelegate, Nothing)
        Else
            gBoundSource.RefreshDataSource()
            BoundSourceChanged(Nothing, Nothing)
            Dim vArgs As New ProcessFinishedEventArgs(ProcessFinishedEventArgs.Status.Successul, Nothing)
            RaiseEvent AllFilesUploaded(Me, vArgs)
            RaiseEvent FilesAdded(Me, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Same refresh as a successful finish, because records were already inserted before transfer
    ''' began, but reported as Cancelled with the files involved.
    ''' </summary>
    Private Sub UploadCancelAppears(ByVal pFiles As FileTransferFiles)
        If Me.InvokeRequired Then
            Dim vDelegate As New SingleParamDelegate(Of FileTransferFiles)(AddressOf UploadCancelAppears)
            Me.Invoke(vDelegate, New Object() {pFiles})
        Else
            gBoundSource.RefreshDataSource()
            BoundSourceChanged(Nothing, Nothing)
            Dim vArgs As New ProcessFinishedEventArgs(ProcessFinishedEventArgs.Status.Cancelled, pFiles)
            RaiseEvent AllFilesUploaded(Me, vArgs)
        End If


    End Sub
    ''' <summary>
    ''' Fires when the upload dialog is disposed, whether it succeeded or was cancelled.
    ''' </summary>
    Private Sub UploadFinished()
        RaiseEvent UploadProcessFinished(Me, Nothing)
    End Sub


    ''' <summary>
    ''' Entry from FileClosedCheck (background) and FileChanged. It re-enters the UI thread and
    ''' checks in the given file under the given key through ReplaceDocument.
    ''' </summary>
    Private Sub CheckInAfterClose(ByVal pPath As String, ByVal pPrimKey As String)
        If Me.InvokeRequired Then
            Dim vDelegate As New CheckInAfterCloseDelegate(AddressOf CheckInAfterClose)
            Me.Invoke(vDelegate, New Object() {pPath, pPrimKey})
        Else
            ReplaceDocument(True, pPath, pPrimKey)
        End If
    End Sub

    ''' <summary>
    ''' Opens the selected grid rows. pCheckOut marks them as checked out and keeps the local copy
    ''' under the storage folder instead of temp.
    ''' </summary>
    Public Sub DownloadAndOpen(ByVal pCheckOut As Boolean)
        If Not gGridView Is Nothing Then
            DownloadAndOpenInt(pCheckOut, gGridView.GetSelectedRows())
        End If
    End Sub

    ''' <summary>
    ''' Runs once per selected row. It either opens an existing local copy or builds and shows a
    ''' download dialog for it. Any early Exit Sub abandons the remaining rows.
    ''' </summary>
    Private Sub DownloadAndOpenInt(ByVal pCheckOut As Boolean, ByVal pSelected As ICollection(Of Integer))


        Dim vFileTransferDialog As afFileTransferDialog = Nothing
        Dim vPath As String = GetStoragePath()
        Dim vPrimKey As String
        Dim vFileName As String
        Dim vFilePath As String

        Dim vDirectory As String = Nothing

        ' No usable storage folder (creation failed) means nothing can be downloaded.
        If String.IsNullOrEmpty(vPath) Then
            Exit Sub
        End If
        For Each vRow As Integer In pSelected
            ' Grid row handles are mapped to data-source indexes because sorting or grouping makes
            ' them differ.
            Dim vDRV As DataRowView = CType(gBoundSource(gGridView.GetDataSourceRowIndex(vRow)), DataRowView)
            Dim vLastupdate As Date
            Try
                vFileName = vDRV.Item("FileName").ToString
                If String.IsNullOrEmpty(vFileName) Then
                    DevExpress.XtraEditors.XtraMessageBox.Show("Record is missing file name. Download operation aborted.", "Error", MessageBoxButtons.OK)
                    Exit Sub
                End If
                vPrimKey = vDRV.Item("PrimKey").ToString
                RaiseEvent BeforeFileDownload(vFileName, vPrimKey)
                ' Check-out stores the file at storage\key\name so same-named files from different
                ' rows do not collide, and CancelCheckOut and ReplaceDocument rebuild the same
                ' path.
                If pCheckOut Then
                    vDirectory = IO.Path.Combine(vPath, vPrimKey)
                    vFilePath = IO.Path.Combine(vDirectory, vFileName)
                    ' An empty CheckedOut means the row is free. Otherwise the current user may
                    ' only reopen their own copy.
                    If IsDBNull(vDRV.Item("CheckedOut")) Then
                        ' A copy from an earlier check-out may already be on disk. Its times and
                        ' CRC are then compared with the database before deciding whether to
                        ' download again.
                        If IO.File.Exists(vFilePath) Then


                            Try
                                Try
                                    ' Reading Updated fails when the column is absent or null. The
                                    ' same resource message as the BoundSource setter is shown and
                                    ' the rest stops.
                                    vLastupdate = vDRV.Item("Updated")
                                Catch ex As Exception
                                    DevExpress.XtraEditors.XtraMessageBox.Show(String.Format(My.Resources.FH_BoundSource1), My.Resources.G_Error, MessageBoxButtons.OK)
                                    Exit Sub
                                End Try
                                ' The row is marked checked out only after confirming that no
                                ' program holds the old copy. Otherwise the download could not
                                ' overwrite it.
                                Using fs As System.IO.FileStream = IO.File.Open(vFilePath, IO.FileMode.Open, IO.FileAccess.Write, IO.FileShare.None)
                                End Using
                                ' The check-out time is stamped with server time, not the local
                                ' clock, so it is comparable across machines.
                                vDRV.Item("CheckedOut") = GetServerTime()
                                vDRV.Item("CheckedOutBy") = Braletix.Common.UserSession.User.Username
                                gBoundSource.EndEdit()
                                CheckInEnabled = True
                                CheckOutEnabled = False
                                CancelCheckOutEnabled = True
                                cUploadGroup.Enabled = True

                            Catch ex As Exception
                                DevExpress.XtraEditors.XtraMessageBox.Show(String.Format(My.Resources.FH_FileOpened1, vFileName), My.Resources.G_Error, MessageBoxButtons.OK)
                                Exit Sub
                            End Try

                            ' True means CheckTimesAndOpen already opened the local copy or
                            ' reported a missing database file. False means a fresh download is
                            ' still needed and gPrimKey was set.
                            If CheckTimesAndOpen(vFileName, vFilePath, vPrimKey, vLastupdate, True) Then
                                Return
                            End If

                        Else
                            ' No local copy: the row is marked and gPrimKey is set directly, since
                            ' nothing needs comparing.
                            vDRV.Item("CheckedOut") = GetServerTime()
                            vDRV.Item("CheckedOutBy") = Braletix.Common.UserSession.User.Username
                            gBoundSource.EndEdit()
                            CheckInEnabled = True
                            CheckOutEnabled = False
                            CancelCheckOutEnabled = True
                            cUploadGroup.Enabled = True

                            gPrimKey = vPrimKey
                        End If
                        Dim vFile As New FileTransferFile
                        vFile.FileName = vFileName
                        vFile.PrimKey = vPrimKey
                        ' Watched tells FileDownloadedInt to register the downloaded file so the
                        ' user is asked to check it in after closing it.
                        vFile.Watched = True

                        vFileTransferDialog = New afFileTransferDialog(vFile, vDirectory, gBoundSource.RecordSource.ViewName)
                    Else
                        ' Already checked out by this user: their copy is opened without
                        ' downloading. The second path is the older storage\name location that
                        ' OpenLocalFile can move the file from.
                        If StrComp(vDRV.Item("CheckedOutBy"), Braletix.Common.UserSession.User.Username) = 0 Then
                            OpenLocalFile(vFilePath, IO.Path.Combine(vPath, vFileName), vDRV.Item("PrimKey").ToString, True)
                            Exit Sub

                        Else
                            DevExpress.XtraEditors.XtraMessageBox.Show(String.Format(My.Resources.FH_FileCheckedOut, vFileName), My.Resources.G_Error, MessageBoxButtons.OK)
                            Exit Sub
                        End If
                    End If
                Else
                    ' Plain opening always goes to the temp folder, whatever DefaultPath says. An
                    ' existing temp copy must be free or the download is refused, since it will be
                    ' overwritten.
                    vFilePath = IO.Path.Combine(IO.Path.GetTempPath(), vFileName)
                    vPath = IO.Path.GetTempPath()
                    If IO.File.Exists(vFilePath) Then
                        Try
                            Using fs As System.IO.FileStream = IO.File.Open(vFilePath, IO.FileMode.Open, IO.FileAccess.Write, IO.FileShare.None)
                            End Using
                        Catch ex As Exception
                            DevExpress.XtraEditors.XtraMessageBox.Show(String.Format(My.Resources.FH_FileOpened2, vFileName), My.Resources.G_Error, MessageBoxButtons.OK)
                            Exit Sub
                        End Try

                    End If
                    Dim vFile As New FileTransferFile
                    vFile.FileName = vFileName
                    vFile.PrimKey = vPrimKey
                    vFile.Watched = False
                    vFileTransferDialog = New afFileTransferDialog(vFile, vPath, gBoundSource.RecordSource.ViewName)
                End If
                ' FileCompletedInt, not FileCompleted, is hooked because FileDownloadedInt needs
                ' the file info, including its Watched flag and final path.
                AddHandler vFileTransferDialog.FileCompletedInt, AddressOf FileDownloadedInt
                AddHandler vFileTransferDialog.AllFilesCompleted, AddressOf AllFilesDownloadFinished
                AddHandler vFileTransferDialog.CancelAppears, AddressOf DownloadCancelAppears
                AddHandler vFileTransferDialog.Disposed, AddressOf DownloadFinished
                vFileTransferDialog.OpenAfterDownload = True
            Catch ex As Exception
                CR3.HandleException(ex)
            End Try
            ' The dialog is shown outside the Try, so each row's download runs in its own modal
            ' dialog before the next row is handled.
            If Not vFileTransferDialog Is Nothing Then
                vFileTransferDialog.ResetFocus = True
                vFileTransferDialog.ShowDialog()
            End If
        Next

    End Sub


    ''' <summary>
    ''' For an existing checked-out copy, decides between opening it as is and downloading again. It
    ''' returns True when it opened the copy or reported a missing database file, and False after
    ''' setting gPrimKey so the caller downloads.
    ''' </summary>
    Private Function CheckTimesAndOpen(ByVal pFilename As String, ByVal pFilepath As String, ByVal pPrimkey As String, ByVal pLastUpdate As Date, Optional ByVal pWatch As Boolean = True) As Boolean

        ' A copy no newer than the record's Updated time, shifted by the clock lag, is stale and
        ' is always downloaded again. So is any copy when check-in/out is off.
        If Me.UseCheckInAndOutFunctionality AndAlso My.Computer.FileSystem.GetFileInfo(pFilepath).LastWriteTime > pLastUpdate.AddSeconds(gTimeZoneLag) Then
            Dim vAfCRC32 As New Braletix.Common.Data.Utils.CRC32
            ' The local CRC32 is compared with the CRC stored with the database file to tell real
            ' edits from a mere touch.
            Dim vFileCRC As Int32 = vAfCRC32.GetCrc32(pFilepath)
            Dim vPrimKey As String
            Dim vResult As Object
            Dim vRecordSource As New Braletix.Common.Data.afRecordSource(gBoundSource.RecordSource.ViewName)


            ' The view is queried for the row's FileRef. The key is embedded in a quoted literal
            ' with single quotes doubled, so O'Brien becomes O''Brien.
            vRecordSource.SelectColumns.Add("FileRef")
            vRecordSource.SelectColumns.ExcludePrimKey = True
            vRecordSource.WhereClause = "PrimKey='" & pPrimkey.Replace("'", "''") & "'"

            vResult = Braletix.Common.Data.afAccessLayer.GetDataScalar(vRecordSource)
            If vResult Is Nothing Then Throw New Exception("Record was not found in view " & gBoundSource.RecordSource.ViewName & " (" & pPrimkey & ")")

            vPrimKey = vResult.ToString


            ' The FileRef value, not the row key, is passed as the procedure's PrimKey parameter.
            ' The first result table supplies CRC and FileSize.
            Dim vProc As New Braletix.Common.Data.afProcedureCall("sstp_System_GetFileStoreFilesCRC")
            vProc.Parameters.Add("PrimKey", vPrimKey)
            Dim vDT As DataTable = (Braletix.Common.Data.afAccessLayer.ExecProcedure(vProc)).Tables(0)

            If vDT.Rows.Count = 0 Then
                DevExpress.XtraEditors.XtraMessageBox.Show("Indicated file does not exist in database", My.Resources.G_Error, MessageBoxButtons.OK)
                Return True
            End If

            If IsDBNull(vDT.Rows(0).Item("CRC")) Then
                DevExpress.XtraEditors.XtraMessageBox.Show("Indicated file does not exist in database", My.Resources.G_Error, MessageBoxButtons.OK)
                Return True
            End If

            ' Unparseable CRC or FileSize values stay 0 and then simply take part in the
            ' comparisons below.
            Dim vCRC As Int32 = 0
            Try
                vCRC = Integer.Parse(vDT.Rows(0).Item("CRC").ToString())
            Catch ex As Exception
            End Try
            Dim vFileSize As Int64 = 0
            Try
                vFileSize = Int64.Parse(vDT.Rows(0).Item("FileSize").ToString())
            Catch ex As Exception
            End Try
            ' Same CRC: the copy matches the database and is opened. Different CRC with a
            ' different size: the copy is treated as the user's edit and opened. Different CRC
            ' with the same size: the current user, if they hold the check-out, is asked whether
            ' to keep the local copy; everyone else gets a fresh download.
            If vFileCRC <> vCRC Then
                If My.Computer.FileSystem.GetFileInfo(pFilepath).Length = vFileSize Then
                    ' The comparison is case-insensitive and reads CheckedOutBy from the current
                    ' row, not from the row being opened.
                    If Braletix.Common.UserSession.User.Username.Equals(gBoundSource.CurrentRow().Item("CheckedOutBy").ToString, StringComparison.CurrentCultureIgnoreCase) Then
                        Dim vMessage As String = String.Format(My.Resources.FH_FileNewer, pFilename)
                        If DevExpress.XtraEditors.XtraMessageBox.Show(vMessage, My.Resources.G_Warning, MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                            OpenLocalFile(pFilepath, String.Empty, pPrimkey, pWatch)
                            Return True
                        Else
                            ' Declining, or not holding the check-out, falls through to a download
                            ' that overwrites the local copy.
                            gPrimKey = pPrimkey
                        End If
                    Else
                        gPrimKey = pPrimkey
                    End If

                Else
                    OpenLocalFile(pFilepath, String.Empty, pPrimkey, pWatch)
                    Return True
                End If
            Else
                OpenLocalFile(pFilepath, String.Empty, pPrimkey, pWatch)
                Return True
            End If

        Else
            ' Stale or check-in/out off: the caller downloads, and gPrimKey lets FileDownloadedInt
            ' watch the result.
            gPrimKey = pPrimkey

        End If

        Return False
    End Function
    ''' <summary>
    ''' Launches a local checked-out copy. It first offers to move a copy found at the older
    ''' location. When enforcement is on, it registers the path in one of the two watch maps so the
    ''' user is asked to check in after closing it.
    ''' </summary>
    Private Sub OpenLocalFile(ByVal pFilepath As String, ByVal pOldFilepath As String, ByVal pPrimkey As String, Optional ByVal pWatch As Boolean = True)
        ' With FileAttribute.Normal, Dir finds only files that have no special attributes, so a
        ' read-only or hidden copy counts as missing here.
        If Dir(pFilepath, FileAttribute.Normal).Length = 0 Then
            If Dir(pOldFilepath).Length > 0 Then
                If DevExpress.XtraEditors.XtraMessageBox.Show("Checked out file was not found in default location, however such file was found in old stored location. Do you want to move it to default stored location and open it?", My.Resources.G_Warning, MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                    My.Computer.FileSystem.CreateDirectory(IO.Path.GetDirectoryName(pFilepath))
                    IO.File.Move(pOldFilepath, pFilepath)
                Else
                    DevExpress.XtraEditors.XtraMessageBox.Show("File was not found on local computer.", My.Resources.G_Error)
                    Return
                End If
            Else
                DevExpress.XtraEditors.XtraMessageBox.Show("File was not found on local computer.", My.Resources.G_Error)
                Return
            End If

        End If

        ' The file path itself is started, so the system decides which program opens it.
        Dim vProcess As New Process
        vProcess.EnableRaisingEvents = True

        vProcess.StartInfo = New System.Diagnostics.ProcessStartInfo(pFilepath)

        With vProcess
            .Start()

        End With
        ' Right after launch, an exclusive open that succeeds means the program does not lock the
        ' file. Such files go to the event-driven map and are noticed on the next write. A failure
        ' means the program holds the file, so it goes to the polled map.
        If gEnforceSaveAfterDocumentClosed Then
            Try
                Using fs As System.IO.FileStream = IO.File.Open(pFilepath, IO.FileMode.Open, IO.FileAccess.Write, IO.FileShare.None)
                End Using
                ' pWatch False opens the file without registering it.
                If pWatch Then
                    If gWatchedThroughEventFiles Is Nothing Then
                        gWatchedThroughEventFiles = New Dictionary(Of String, String)()
                        gWatchedThroughEventFiles.Add(pFilepath, pPrimkey)

                    Else
                        SyncLock gWatchedThroughEventFiles
                            If Not (gWatchedThroughEventFiles.ContainsKey(pFilepath)) Then
                                gWatchedThroughEventFiles.Add(pFilepath, pPrimkey)
                            Else
                                DevExpress.XtraEditors.XtraMessageBox.Show(My.Resources.FH_FileSame, My.Resources.G_Warning, MessageBoxButtons.OK)
                            End If
                        End SyncLock
                    End If
                End If
            Catch ex As Exception

                ' An empty or missing polled map means no poller thread is running, since
                ' FileClosedCheck exits when its map empties. A new thread is started in that case
                ' only.
                If pWatch Then
                    If gWatchedFiles Is Nothing OrElse gWatchedFiles.Count = 0 Then
                        gWatchedFiles = New Dictionary(Of String, String)()
                        SyncLock gWatchLock
                            If Not (gWatchedFiles.ContainsKey(pFilepath)) Then
                                gWatchedFiles.Add(pFilepath, pPrimkey)
                            End If
                        End SyncLock
                        Dim vThread As New System.Threading.Thread(AddressOf FileClosedCheck)
                        vThread.Start()
                    Else
                        SyncLock gWatchLock
                            If Not (gWatchedFiles.ContainsKey(pFilepath)) Then
                                gWatchedFiles.Add(pFilepath, pPrimkey)
                            End If
                        End SyncLock
                    End If
                End If
            End Try

        End If
    End Sub
    ''' <summary>
    ''' Per-file download callback, marshalled to the UI thread. It reports the saved path and, for
    ''' a check-out under enforcement, routes the file into one of the two watch maps exactly as
    ''' OpenLocalFile does.
    ''' </summary>
    Private Sub FileDownloadedInt(ByVal sender As Object, ByVal e As FileCompletedEventArgs)
        If Me.InvokeRequired Then

            Dim vDelegate As EventHandler(Of FileCompletedEventArgs) = AddressOf FileDownloadedInt

            Me.Invoke(vDelegate, New Object() {sender, e})
        Else
            If Not e.FileInfo Is Nothing Then
                RaiseEvent AfterFileDownload(e.FileInfo.Path)
                ' gPrimKey is set only on the check-out paths. Plain downloads leave it Nothing
                ' and skip watching.
                If gEnforceSaveAfterDocumentClosed And Not gPrimKey Is Nothing Then
                    Try
                        Using fs As System.IO.FileStream = IO.File.Open(e.FileInfo.Path, IO.FileMode.Open, IO.FileAccess.Write, IO.FileShare.None)
                        End Using
                        ' Only files downloaded with Watched set are registered. A download saved
                        ' elsewhere without check-out is not watched.
                        If e.FileInfo.Watched Then
                            If gWatchedThroughEventFiles Is Nothing Then
                                gWatchedThroughEventFiles = New Dictionary(Of String, String)()
                                SyncLock gWatchedThroughEventFiles
                                    gWatchedThroughEventFiles.Add(e.FileInfo.Path, gPrimKey)

                                End SyncLock
                            Else
                                SyncLock (gWatchedThroughEventFiles)
                                    If Not (gWatchedThroughEventFiles.ContainsKey(e.FileInfo.Path)) Then
                                        gWatchedThroughEventFiles.Add(e.FileInfo.Path, gPrimKey)

                                    Else
                                        DevExpress.XtraEditors.XtraMessageBox.Show(My.Resources.FH_FileSame, My.Resources.G_Warning, MessageBoxButtons.OK)
                                    End If
                                End SyncLock
                            End If
                        End If


                    Catch ex As Exception

                        ' The file is held by its opener, so it goes to the polled map. A poller
                        ' thread is started only when the map was empty, as in OpenLocalFile.
                        If e.FileInfo.Watched Then
                            If gWatchedFiles Is Nothing OrElse gWatchedFiles.Count = 0 Then
                                gWatchedFiles = New Dictionary(Of String, String)()
                                SyncLock gWatchLock
                                    If Not (gWatchedFiles.ContainsKey(e.FileInfo.Path)) Then
                                        gWatchedFiles.Add(e.FileInfo.Path, gPrimKey)
                                    End If
                                End SyncLock
                                Dim vThread As New System.Threading.Thread(AddressOf FileClosedCheck)
                                vThread.Start()
                            Else
                                SyncLock gWatchLock
                                    If Not (gWatchedFiles.ContainsKey(e.FileInfo.Path)) Then
                                        gWatchedFiles.Add(e.FileInfo.Path, gPrimKey)
                                    End If
                                End SyncLock
                            End If

                        End If

                    End Try
                    ' Cleared after one use so a later plain download cannot register under this
                    ' key.
                    gPrimKey = Nothing
                End If


            End If
        End If
    End Sub

    ''' <summary>
    ''' Watcher callback for writes under the storage path. The first change to a file in the
    ''' event-driven map asks the user to check it in. The entry is then removed whatever the
    ''' answer, so later saves do not ask again.
    ''' </summary>
    Private Sub FileChanged(ByVal source As Object, ByVal e As System.IO.FileSystemEventArgs)
        If Me.InvokeRequired Then
            Dim vDelagate As System.EventHandler(Of System.IO.FileSystemEventArgs) = AddressOf FileChanged
            Me.Invoke(vDelagate, New Object() {source, e})
        Else
            ' e.FullPath must match the registered path exactly, including case and form, as built
            ' by Path.Combine in the download code.
            If Not gWatchedThroughEventFiles Is Nothing AndAlso gWatchedThroughEventFiles.ContainsKey(e.FullPath) Then
                Dim vKey As String = Nothing
                vKey = gWatchedThroughEventFiles(e.FullPath)
                If DevExpress.XtraEditors.XtraMessageBox.Show(String.Format(My.Resources.FH_FileCheckIn, IO.Path.GetFileName(e.Name)), My.Resources.G_Warning, MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                    CheckInAfterClose(e.FullPath, vKey)
                End If
                SyncLock gWatchedThroughEventFiles
                    gWatchedThroughEventFiles.Remove(e.FullPath)
                End SyncLock

            End If
        End If
    End Sub
    ''' <summary>
    ''' Download batch finished: subscribers are told and icons rebuilt. No data refresh is needed
    ''' because downloading does not change rows.
    ''' </summary>
    Sub AllFilesDownloadFinished()
        If Me.InvokeRequired Then
            Dim vDelegate As New ParameterlessDelegate(AddressOf AllFilesDownloadFinished)
            Me.Invoke(vDelegate)
        Else
            RaiseEvent AllFilesDownloaded(Me, Nothing)

            BoundSourceChanged(Nothing, Nothing)
        End If
    End Sub


    ''' <summary>
    ''' Cancelled downloads are reported with the Cancelled status and the affected files through
    ''' the upload event.
    ''' </summary>
    Private Sub DownloadCancelAppears(ByVal pFiles As FileTransferFiles)
        If Me.InvokeRequired Then
            Dim vDelegate As New SingleParamDelegate(Of FileTransferFiles)(AddressOf DownloadCancelAppears)
            Me.Invoke(vDelegate, New Object() {pFiles})
        Else

            Dim vArgs As New ProcessFinishedEventArgs(ProcessFinishedEventArgs.Status.Cancelled, pFiles)
            RaiseEvent AllFilesUploaded(Me, vArgs)
            BoundSourceChanged(Nothing, Nothing)

        End If
    End Sub

    Private Sub DownloadFinished()
        RaiseEvent DownloadProcessFinished(Me, Nothing)

    End Sub

    ''' <summary>
    ''' Saves selected files where the user chooses. Several rows go into one chosen folder with one
    ''' dialog each. One row goes through a save-file dialog. Check-out is allowed only for a single
    ''' row.
    ''' </summary>
    Public Sub DownloadAndSave(ByVal pCheckOut As Boolean)
        Dim vFileName As String = Nothing
        Dim vPrimKey As String = Nothing
        Dim vRows As Integer() = Nothing
        Dim vFileTransferDialog As afFileTransferDialog
        Dim vPath As String


        If gGridView Is Nothing Then
            Exit Sub
        End If
        vRows = gGridView.GetSelectedRows()

        ' Several rows with check-out are refused outright. Without check-out, each row gets its
        ' own transfer dialog in the chosen folder.
        If vRows.Length > 1 Then
            If pCheckOut Then
                DevExpress.XtraEditors.XtraMessageBox.Show("You cannot check-out a bulk of files. " & _
                                                           "Please do it one file at the time.", My.Resources.G_Error, MessageBoxButtons.OK)
            Else
                If cFolderBrowserDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                    For Each vRow As Integer In vRows
                        vFileName = gGridView.GetRowCellValue(vRow, "FileName")
                        vPrimKey = gGridView.GetRowCellValue(vRow, "PrimKey").ToString
                        vFileTransferDialog = New afFileTransferDialog(cFolderBrowserDialog.SelectedPath, vFileName, gBoundSource.RecordSource.ViewName, vPrimKey)
                        AddHandler vFileTransferDialog.FileCompletedInt, AddressOf FileDownloadedInt
                        AddHandler vFileTransferDialog.AllFilesCompleted, AddressOf AllFilesDownloadFinished
                        AddHandler vFileTransferDialog.CancelAppears, AddressOf DownloadCancelAppears
                        AddHandler vFileTransferDialog.Disposed, AddressOf DownloadFinished

                        vFileTransferDialog.OpenAfterDownload = False
                        vFileTransferDialog.ResetFocus = True
                        vFileTransferDialog.ShowDialog()

                    Next
                End If
            End If
        ElseIf vRows.Length > 0 Then
            ' The save dialog is prefilled with the record's name and its extension, so
            ' "report.docx" suggests that name and .docx.
            vFileName = CType(gBoundSource(gGridView.GetDataSourceRowIndex(vRows(0))), DataRowView).Item("FileName")
            cSaveFileDialog.AddExtension = True
            cSaveFileDialog.FileName = vFileName
            ' DefaultExt takes everything from the last dot onward; a name without one gives none.
            cSaveFileDialog.DefaultExt = System.IO.Path.GetExtension(vFileName)


            If cSaveFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                vPrimKey = gGridView.GetRowCellValue(vRows(0), "PrimKey").ToString
                ' The row is marked through the grid view before the download, with server time
                ' and the current user, and committed with EndEdit.
                If pCheckOut Then
                    gGridView.SetRowCellValue(vRows(0), "CheckedOut", GetServerTime())
                    gGridView.SetRowCellValue(vRows(0), "CheckedOutBy", Braletix.Common.UserSession.User.Username)

                    gBoundSource.EndEdit()
                End If


                ' Keeps the folder part including its trailing separator. "C:\Docs\a.txt" has its
                ' last separator at index 7, and removing from index 8 leaves "C:\Docs\".
                vPath = cSaveFileDialog.FileName.Remove(cSaveFileDialog.FileName.LastIndexOf(System.IO.Path.DirectorySeparatorChar) + 1)
                vFileName = System.IO.Path.GetFileName(cSaveFileDialog.FileName)
                Dim vFile As New FileTransferFile
                vFile.FileName = vFileName
                vFile.PrimKey = vPrimKey
                ' A checked-out save is watched like a normal check-out. FileDownloadedInt skips
                ' it if gPrimKey was not set.
                vFile.Watched = pCheckOut
                vFileTransferDialog = New afFileTransferDialog(vFile, vPath, gBoundSource.RecordSource.ViewName)


                AddHandler vFileTransferDialog.FileCompletedInt, AddressOf FileDownloadedInt

                AddHandler vFileTransferDialog.AllFilesCompleted, AddressOf AllFilesDownloadFinished
                AddHandler vFileTransferDialog.CancelAppears, AddressOf DownloadCancelAppears
                AddHandler vFileTransferDialog.Disposed, AddressOf DownloadFinished

                vFileTransferDialog.OpenAfterDownload = False
                vFileTransferDialog.ResetFocus = True
                vFileTransferDialog.ShowDialog()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Deletes the selected records from the bound source after a confirmation, then refreshes it.
    ''' With nothing selected but rows present, the first row of the source is removed.
    ''' </summary>
    Public Sub DeleteFiles()

        If Not gGridView Is Nothing Then
            Dim vCount As Integer
            Dim vSelRows As Integer() = gGridView.GetSelectedRows()
            Dim vMessage As String
            If vSelRows.Length > 1 Then
                vMessage = Braletix.Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afFileHandler_ConfirmDeleteMessage)
            Else
                vMessage = Braletix.Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afFileHandler_ConfirmDeleteMessage)
            End If

            ' An empty source skips the question entirely.
            If gBoundSource.Count <> 0 AndAlso DevExpress.XtraEditors.XtraMessageBox.Show(vMessage, "Confirmation", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                If vSelRows.Length = 0 Then

                    gBoundSource.RemoveAt(0)
                Else
                    ' The handles are mapped to data-source indexes, which are removed in ascending
                    ' order. Each removal shifts later rows up by one, so every index is reduced by
                    ' the number already removed. Example: indexes 2 and 5 remove index 2, then
                    ' index 4, which is the row first at 5.
                    For Each vIndex As Integer In vSelRows.Select(Function(h) gGridView.GetDataSourceRowIndex(h)).OrderBy(Function(i) i)
                        gBoundSource.RemoveAt(vIndex - vCount)
                        vCount += 1
                    Next
                End If
                gBoundSource.RefreshDataSource()

            End If
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Rebuilds the icon list after the source changes. Large icons are used only for a card view
    ''' with system icons, matching the choice made on Load.
    ''' </summary>
    Private Sub BoundSourceChanged(ByVal sender As Object, ByVal e As EventArgs)
        If Not gAfGrid Is Nothing Or Not gDxGrid Is Nothing Then
            If Not gIconColumn Is Nothing Then
                gIconRepository.SmallImages = cImageList

                Dim vLargeIcons As Boolean
                If TypeOf (gGridView) Is DevExpress.XtraGrid.Views.Card.CardView Then
                    If gUseSystemIcons Then
                        vLargeIcons = True
                    End If
                End If
                InitBoundSource(vLargeIcons)
            End If
        End If
    End Sub

#Region "Control Designer Settings"


    ''' <summary>
    ''' At design time, keeps a reference to the first grid dropped onto the control and sets it up
    ''' for the bound source. A grid added before BoundSource is set is refused and disposed.
    ''' </summary>
    Private Sub afFileHandler_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        If Me.DesignMode Then
            If gBoundSource IsNot Nothing Then
                If TypeOf (e.Control) Is afGrid Then
                    If gAfGrid Is Nothing Then
                        gAfGrid = CType(e.Control, afGrid)
                        gGridView = CType(e.Control, afGrid).DefaultView
                        ConfigureGrid()
                    End If
                ElseIf TypeOf (e.Control) Is DevExpress.XtraGrid.GridControl Then
                    If gDxGrid Is Nothing Then

                        gDxGrid = CType(e.Control, DevExpress.XtraGrid.GridControl)
                        ' Only a table-style GridView is auto-configured. A card view is just
                        ' remembered, and other view types are ignored.
                        If TypeOf (gDxGrid.DefaultView) Is DevExpress.XtraGrid.Views.Grid.GridView Then
                            gGridView = gDxGrid.DefaultView
                            ConfigureGrid()
                        Else
                            If TypeOf (gDxGrid.DefaultView) Is DevExpress.XtraGrid.Views.Card.CardView Then
                                gGridView = gDxGrid.DefaultView
                            End If
                        End If
                    End If
                End If
            Else
                DevExpress.XtraEditors.XtraMessageBox.Show(My.Resources.FH_BoundSource2, My.Resources.G_Warning, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                e.Control.Dispose()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds default columns for a freshly added design-time grid: icon and name from Filename,
    ''' plus size and check-out columns when the record source selects them. A view that already has
    ''' columns is left untouched.
    ''' </summary>
    Private Sub ConfigureGrid()
        If gGridView.Columns.Count = 0 Then
            gGridView.OptionsBehavior.AutoPopulateColumns = False

            gGridView.GridControl.DataSource = gBoundSource
            gGridView.GridControl.Dock = DockStyle.Fill
            If TypeOf (gGridView) Is DevExpress.XtraGrid.Views.Grid.GridView Then
                Dim vGridView As DevExpress.XtraGrid.Views.Grid.GridView = CType(gGridView, DevExpress.XtraGrid.Views.Grid.GridView)
                With vGridView.OptionsView
                    .NewItemRowPosition = DevExpress.XtraGrid.Views.Grid.NewItemRowPosition.None
                    .EnableAppearanceEvenRow = True
                    .ShowHorzLines = False
                    .ShowVertLines = False
                    .ShowGroupPanel = False
                End With
                With vGridView.OptionsSelection
                    .EnableAppearanceFocusedRow = True
                    ' Multi-selection is off when check-in/out is on, since check-out and check-in
                    ' work on one file at a time.
                    .MultiSelect = Not gCanCheckInOut
                    .MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.RowSelect
                End With
            End If
            Dim vC As Braletix.Common.Data.Columns.afColumn
            For Each vC In gBoundSource.RecordSource.SelectColumns
                Select Case vC.Name.ToString.ToLower()
                    ' Filename yields two columns bound to the same field: a narrow icon column at
                    ' index 0, whose editor maps names to images, and the readable name at index
                    ' 1.
                    Case "filename"
                        Dim vGridColumn As DevExpress.XtraGrid.Columns.GridColumn
                        vGridColumn = gGridView.Columns.Add

                        With vGridColumn
                            .FieldName = vC.Name
                            .Width = 24
                            .MinWidth = 22
                            .OptionsColumn.AllowEdit = False
                            .OptionsColumn.FixedWidth = True
                            .Caption = " "
                            .VisibleIndex = 0
                            .OptionsFilter.AllowAutoFilter = False
                        End With
                        gIconColumn = vGridColumn

                        ' A repository assigned earlier is kept, but it is then not attached to
                        ' this new column.
                        If gIconRepository Is Nothing Then
                            gIconRepository = TryCast(gGridView.GridControl.RepositoryItems.Add("ImageComboBoxEdit"), RepositoryItemImageComboBox)
                            vGridColumn.ColumnEdit = gIconRepository

                        End If

                        vGridColumn = gGridView.Columns.Add

                        With vGridColumn
                            .FieldName = vC.Name
                            .Caption = "File Name"
                            .OptionsColumn.AllowEdit = False
                            .VisibleIndex = 1
                        End With

                    Case "filesize"
                        Dim vGridColumn As DevExpress.XtraGrid.Columns.GridColumn
                        vGridColumn = gGridView.Columns.Add
                        With vGridColumn
                            .FieldName = vC.Name
                            .Caption = "File Size"
                            .Width = 70
                            .MinWidth = 50
                            .OptionsColumn.AllowEdit = False
                            .OptionsColumn.FixedWidth = True
                            .VisibleIndex = 2

                        End With
                        ' Assigned through the property so Load applies the file-size display
                        ' format to it.
                        FileSizeColumn = vGridColumn
                    Case "checkedout"
                        Dim vGridColumn As DevExpress.XtraGrid.Columns.GridColumn

                        vGridColumn = gGridView.Columns.Add
                        With vGridColumn
                            .FieldName = vC.Name
                            .Caption = "Checked Out"
                            .Width = 85
                            .MinWidth = 50
                            .OptionsColumn.AllowEdit = False
                            .OptionsColumn.FixedWidth = True
                            .VisibleIndex = 3
                        End With
                    Case "checkedoutby"
                        Dim vGridColumn As DevExpress.XtraGrid.Columns.GridColumn
                        vGridColumn = gGridView.Columns.Add
                        With vGridColumn
                            .FieldName = vC.Name
                            .Caption = "By"
                            .Width = 150
                            .MinWidth = 100
                            .OptionsColumn.AllowEdit = False
                            .OptionsColumn.FixedWidth = True
                            .VisibleIndex = 4
                        End With
                End Select
            Next
        End If
    End Sub

    ''' <summary>
    ''' Clears the grid references when the tracked design-time grid is removed, so a later grid can
    ''' be adopted by ControlAdded.
    ''' </summary>
    Private Sub afFileHandler_ControlRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlRemoved
        If Me.DesignMode Then
            If TypeOf (e.Control) Is afGrid And Not gAfGrid Is Nothing Then
                If gAfGrid.Equals(e.Control) Then
                    gAfGrid = Nothing
                    gGridView = Nothing
                    gIconColumn = Nothing
                    gIconRepository = Nothing
                End If
            ElseIf TypeOf (e.Control) Is DevExpress.XtraGrid.GridControl And Not gDxGrid Is Nothing Then
                If gDxGrid.Equals(e.Control) Then
                    gDxGrid = Nothing
                    gGridView = Nothing
                    gIconColumn = Nothing
                    gIconRepository = Nothing
                End If
            End If
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Right-clicks open the control's file menu at the cursor, only while EnablePopupMenu is on.
    ''' </summary>
    Private Sub GridClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Right And gPopupEnabled Then
            cFilePopupMenu.ShowPopup(MousePosition)
        End If
    End Sub

    ''' <summary>
    ''' Hosts may take over double-clicks by setting Handled. Otherwise a left double-click on a
    ''' data row opens the file.
    ''' </summary>
    Private Sub GridDbClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim vNewArgs As New DoubleClickEventArgs(e.Button, e.Clicks, e.X, e.Y, e.Delta)
        RaiseEvent GridDoubleClicked(Me, vNewArgs)
        If Not vNewArgs.Handled Then
            If e.Button = Windows.Forms.MouseButtons.Left AndAlso (gGridView.FocusedRowHandle >= 0) Then
                If Not gGridView Is Nothing Then
                    ' A row checked out by the current user is reopened as a check-out, so the
                    ' local copy is used. Anyone else gets a read-only download to temp.
                    If gCanCheckInOut Then
                        If StrComp(Braletix.Common.UserSession.User.Username, gGridView.GetFocusedRowCellValue("CheckedOutBy").ToString) = 0 Then
                            DownloadAndOpen(True)
                        Else
                            DownloadAndOpen(False)
                        End If
                    Else
                        'No check in out functionality
                        DownloadAndOpen(False)
                    End If
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' Deleting rows in the table, from DeleteFiles or the grid, is reported to hosts as
    ''' FilesRemoved.
    ''' </summary>
    Private Sub RowsDeleted(ByVal sender As Object, ByVal e As System.EventArgs) Handles gDT.RowDeleted
        RaiseEvent FilesRemoved(Me, Nothing)

    End Sub
    ''' <summary>
    ''' Returns "Batch" for a multi-row selection, the selected or focused row's FileName for one
    ''' row, and an empty string when neither exists. cDAndOButton_ItemClick uses it to word its
    ''' prompt.
    ''' </summary>
    Private Function GetSelectedFileName() As String
        Dim vReturn As String = String.Empty
        If Not gGridView Is Nothing Then
            If gGridView.SelectedRowsCount > 1 Then
                vReturn = "Batch"
            ElseIf gGridView.SelectedRowsCount > 0 Then
                vReturn = CType(gBoundSource(gGridView.GetDataSourceRowIndex(gGridView.GetSelectedRows()(0))), DataRowView).Item("FileName")

            ElseIf (gGridView.FocusedRowHandle >= 0) Then
                vReturn = CType(gBoundSource(gGridView.GetDataSourceRowIndex(gGridView.FocusedRowHandle)), DataRowView).Item("FileName")
            End If
        End If
        Return vReturn
    End Function
    ''' <summary>
    ''' Asks whether to open or save. Yes opens through DownloadAndOpen, No saves through
    ''' DownloadAndSave, and any other result does nothing. Several rows get the batch form of the
    ''' prompt without a name.
    ''' </summary>
    Private Sub cDAndOButton_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cDAndOButton.ItemClick
        Dim vFileName As String = GetSelectedFileName()
        Dim vResult As DialogResult

        Dim vPromptForm As OpenSavePrompt
        If vFileName Is Nothing Then Exit Sub
        If vFileName.Equals("Batch") Then
            vPromptForm = New OpenSavePrompt()
        Else
            vPromptForm = New OpenSavePrompt(vFileName)
        End If
        vResult = vPromptForm.ShowDialog()

        If vResult = DialogResult.Yes Then
            DownloadAndOpen(False)
        ElseIf vResult = DialogResult.No Then
            DownloadAndSave(False)
        End If

    End Sub

    Private Sub cUploadButton_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cUploadButton.ItemClick
        UploadFiles()
    End Sub

    ''' <summary>
    ''' Puts the open-file dialog in multi-select upload mode. Selected files reach UploadSelFiles
    ''' through cOpenFileDialog_FileOk.
    ''' </summary>
    Public Sub UploadFiles()
        gReplacefiles = False
        cOpenFileDialog.Multiselect = True
        cOpenFileDialog.ShowDialog()
    End Sub

    Private Sub BarButtonItem3_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cDeleteButton.ItemClick
        DeleteFiles()
    End Sub


    ''' <summary>
    ''' Checks in the selected row's copy from its checkout folder. Both the toolbar and popup items
    ''' use this handler.
    ''' </summary>
    Private Sub cCheckIn_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cCheckIn.ItemClick, cPopupCheckIn.ItemClick
        ReplaceDocument(True, Nothing)
    End Sub

    ''' <summary>
    ''' Check In From lets the user pick any single file and uploads it over the selected row,
    ''' releasing its check-out. FileOk reads these flags.
    ''' </summary>
    Private Sub cCheckInFrom_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cCheckInFrom.ItemClick, cPopupCheckInFrom.ItemClick
        gReplacefiles = True
        gCheckInAfterReplace = True
        cOpenFileDialog.Multiselect = False
        cOpenFileDialog.ShowDialog()
    End Sub

#Region "Cancel Check Out"
    ''' <summary>
    ''' Cancels check-out for the selected rows. Exceptions are handled here so the UI is not torn
    ''' down.
    ''' </summary>
    Private Sub cCancelCheckOut_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cCancelCheckOut.ItemClick, cPopupCancelCheckOut.ItemClick
        If Not gGridView Is Nothing Then
            Try
                CancelCheckOut(gGridView.GetSelectedRows())
            Catch ex As Exception
                CR3.HandleException(ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' For each row: stop watching its local copy, delete the copy and its key folder if no program
    ''' holds it, then clear the check-out fields. One EndEdit commits all rows.
    ''' </summary>
    Private Sub CancelCheckOut(ByVal pSelected As ICollection(Of Integer))
        Dim vRow As Object
        Dim vFilename As String
        For Each i As Integer In pSelected
            vRow = gBoundSource(gGridView.GetDataSourceRowIndex(i))
            ' The path is built from DefaultPath, not GetStoragePath, so with an empty DefaultPath
            ' it is a relative path.
            vFilename = IO.Path.Combine(IO.Path.Combine(Me.DefaultPath, vRow("PrimKey").ToString), vRow("Filename").ToString)
            Me.RemoveFromWatch(vFilename)
            Try
                ' The exclusive open ensures no program holds the file before deletion. Any
                ' failure, including a missing copy, is swallowed, and the row is released anyway
                ' while the file stays on disk.
                Using fs As System.IO.FileStream = IO.File.Open(vFilename, IO.FileMode.Open, IO.FileAccess.Write, IO.FileShare.None)
                End Using
                My.Computer.FileSystem.DeleteFile(vFilename)
                My.Computer.FileSystem.DeleteDirectory(IO.Path.GetDirectoryName(vFilename), FileIO.DeleteDirectoryOption.DeleteAllContents)

            Catch ex As Exception

            End Try
            vRow("CheckedOut") = DBNull.Value
            vRow("CheckedOutBy") = DBNull.Value
        Next
        gBoundSource.EndEdit()

        ' Buttons are set as for a free row, whatever the last selected row was.
        CheckInEnabled = False
        CheckOutEnabled = True
        CancelCheckOutEnabled = False
        cUploadGroup.Enabled = False
    End Sub

    ''' <summary>
    ''' Stops watching a path in both maps, so neither the poller nor the watcher asks for its
    ''' check-in later.
    ''' </summary>
    Private Sub RemoveFromWatch(ByVal pFilename As String)
        If gWatchedFiles IsNot Nothing Then
            SyncLock gWatchLock
                If gWatchedFiles.ContainsKey(pFilename) Then
                    gWatchedFiles.Remove(pFilename)
                End If
            End SyncLock
        End If
        If gWatchedThroughEventFiles IsNot Nothing Then
            SyncLock gWatchedThroughEventFiles
                If gWatchedThroughEventFiles.ContainsKey(pFilename) Then
                    gWatchedThroughEventFiles.Remove(pFilename)
                End If
            End SyncLock
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Checks out the current row if it is free, or explains who holds it and sets the buttons
    ''' accordingly.
    ''' </summary>
    Private Sub cCheckOut_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cCheckOut.ItemClick, cPopupCheckOut.ItemClick
        ' The row is reloaded first so a check-out made meanwhile by another user is seen before
        ' this one is attempted.
        Me.gBoundSource.RefreshCurrentRow()
        If IsDBNull(gBoundSource.CurrentRow.Item("CheckedOut")) Then
            DownloadAndOpen(True)
        Else
            ' The current user is matched case-insensitively. Their own checked-out row enables
            ' check-in and the upload group, and cancel also follows CancelCheckOutAlwaysEnabled.
            Dim vCheckedOutByCurrentUser As Boolean = String.Equals(gBoundSource.CurrentRow.Item("CheckedOutBy").ToString, Braletix.Common.UserSession.User.Username, StringComparison.OrdinalIgnoreCase)

            Me.CheckOutEnabled = False
            Me.CheckInEnabled = vCheckedOutByCurrentUser
            Me.CancelCheckOutEnabled = If(CancelCheckOutAlwaysEnabled, True, vCheckedOutByCurrentUser)
            Me.cUploadGroup.Enabled = vCheckedOutByCurrentUser
            DevExpress.XtraEditors.XtraMessageBox.Show("The file has been already checked out by other user.", My.Resources.G_Warning, MessageBoxButtons.OK)
        End If
    End Sub

    ''' <summary>
    ''' Replace uploads a chosen file over the selected row without touching its check-out state.
    ''' </summary>
    Private Sub cReplace_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cReplace.ItemClick, cPopupReplace.ItemClick
        gReplacefiles = True
        gCheckInAfterReplace = False
        cOpenFileDialog.Multiselect = False
        cOpenFileDialog.ShowDialog()
    End Sub

    ''' <summary>
    ''' Check In As New copies the checked-out file under a name from the prompt and uploads it as a
    ''' new record. Arming gCheckInPrimkey makes FileUploaded release the original row's check-out
    ''' once the upload completes.
    ''' </summary>
    Private Sub cCheckInAsNew_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cCheckInAsNew.ItemClick, cPopupCheckInAsNew.ItemClick
        Dim vCheckInRows As Integer()
        Dim vChckInFilename As Object
        Dim vDialog As CheckInAsPrompt
        Dim vTempPath As String
        Dim vTempFilename As String
        If gGridView IsNot Nothing Then
            vCheckInRows = gGridView.GetSelectedRows()
            If vCheckInRows.Length = 0 Then
                DevExpress.XtraEditors.XtraMessageBox.Show("You have not selected any file", My.Resources.G_Warning, MessageBoxButtons.OK)
            ElseIf vCheckInRows.Length > 1 Then
                DevExpress.XtraEditors.XtraMessageBox.Show("You cannot check-in a bulk of files. Please do it one file at the time.", My.Resources.G_Warning, MessageBoxButtons.OK)
            Else
                vChckInFilename = gGridView.GetRowCellValue(vCheckInRows(0), "FileName")
                vDialog = New CheckInAsPrompt(vChckInFilename)
                If vDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                    ' Only one row can get this far, so the array holds exactly one path.
                    Dim vFiles(vCheckInRows.Length - 1) As String
                    vTempPath = GetStoragePath()
                    If String.IsNullOrEmpty(vTempPath) Then Exit Sub
                    vTempFilename = IO.Path.Combine(vTempPath, vDialog.NewName)
                    ' A file of the new name already in the storage folder is overwritten without
                    ' asking.
                    If IO.File.Exists(vTempFilename) Then IO.File.Delete(vTempFilename)
                    ' Source is the checkout copy at storage\key\name. If it is missing, File.Copy
                    ' throws and nothing is uploaded.
                    IO.File.Copy(IO.Path.Combine(IO.Path.Combine(vTempPath, gGridView.GetRowCellValue(vCheckInRows(0), "PrimKey").ToString), vChckInFilename), vTempFilename)
                    vFiles(0) = vTempFilename
                    gCheckInPrimkey = gGridView.GetRowCellValue(vCheckInRows(0), "PrimKey")
                    Me.UploadSelFiles(vFiles)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Popup counterpart of the download button. It always shows the prompt without a file name,
    ''' and a selection-free grid still gets the prompt.
    ''' </summary>
    Private Sub cDAndOpen_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cDAndOpen.ItemClick
        Dim vFileName As String = GetSelectedFileName()
        If vFileName Is Nothing Then Exit Sub

        Dim vPromptForm As New OpenSavePrompt
        Dim vResult As DialogResult = vPromptForm.ShowDialog()


        If vResult = DialogResult.Yes Then
            DownloadAndOpen(False)
        ElseIf vResult = DialogResult.No Then
            DownloadAndSave(False)
        End If
    End Sub

    Private Sub cDelete_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cDelete.ItemClick
        DeleteFiles()
    End Sub

    ''' <summary>
    ''' Keeps button states in step with the focused row. A focused row with nothing selected
    ''' becomes selected, so selection-based actions have a row to act on.
    ''' </summary>
    Private Sub CurrentRowChanged(ByVal sender As Object, ByVal e As EventArgs) Handles gGridView.FocusedRowChanged
        Dim vIsAnyRowSelected As Boolean = sender.FocusedRowHandle >= 0
        If sender.GetSelectedRows.Length = 0 And vIsAnyRowSelected Then
            sender.SelectRow(sender.FocusedRowHandle)
        End If
        Dim vIsLoggedInUser As Boolean
        Dim vIsCheckedOut As Boolean
        ' Without check-in/out, any focused row counts as checked out. Check Out then stays
        ' disabled and Cancel follows CancelCheckOutAlwaysEnabled.
        vIsCheckedOut = vIsAnyRowSelected
        vIsLoggedInUser = False
        If vIsAnyRowSelected AndAlso UseCheckInAndOutFunctionality Then
            ' Any non-empty CheckedOut value counts as checked out. Only then is CheckedOutBy
            ' compared with the current user, case-insensitively.
            vIsCheckedOut = gBoundSource(sender.FocusedRowHandle).Item("CheckedOut").ToString.Length > 0
            If vIsCheckedOut Then
                vIsLoggedInUser = String.Equals(gBoundSource(sender.FocusedRowHandle).Item("CheckedOutBy"), Braletix.Common.UserSession.User.Username, StringComparison.OrdinalIgnoreCase)
            End If
        End If

        Me.cDAndOButton.Enabled = vIsAnyRowSelected
        Me.cReplace.Enabled = vIsAnyRowSelected
        Me.cDeleteButton.Enabled = vIsAnyRowSelected

        Me.CheckInEnabled = vIsLoggedInUser
        Me.CheckOutEnabled = Not vIsCheckedOut And vIsAnyRowSelected
        ' With CancelCheckOutAlwaysEnabled, cancel is offered for any checked-out row, even one
        ' held by another user. Otherwise only the holder gets it. For example, a row held by
        ' someone else with the flag on has cancel enabled but check-in disabled.
        CancelCheckOutEnabled = If(CancelCheckOutAlwaysEnabled, vIsCheckedOut, vIsLoggedInUser)
        Me.cUploadGroup.Enabled = vIsLoggedInUser

    End Sub

    ''' <summary>
    ''' Uploads need the master's current row for link-field values, so the upload button follows
    ''' whether one exists.
    ''' </summary>
    Private Sub MasterChanged(ByVal sender As Object, ByVal e As EventArgs)
        cUploadButton.Enabled = Not sender.CurrentRow Is Nothing
    End Sub

    ''' <summary>
    ''' Reads the database server's current time from a system view, so check-out stamps and the
    ''' clock lag share one clock.
    ''' </summary>
    Private Function GetServerTime() As Date

        Dim vRecordSource As New Braletix.Common.Data.afRecordSource("sviw_System_GetDate")
        vRecordSource.SelectColumns.Add("SysDate")
        Return Braletix.Common.Data.afSqlAccessLayer.SqlGetDataScalar(vRecordSource)

    End Function

End Class
End Namespace
