Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class afFileHandler
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If gBoundSource IsNot Nothing Then
                    If gBoundSource.MasterDataSource IsNot Nothing Then
                        RemoveHandler gBoundSource.MasterDataSource.ListChanged, AddressOf MasterChanged
                    End If
                    RemoveHandler gBoundSource.CurrentChanged, AddressOf BoundSourceChanged
                End If
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'WARNING: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(afFileHandler))
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.Bar2 = New DevExpress.XtraBars.Bar
        Me.cDAndOButton = New DevExpress.XtraBars.BarButtonItem
        Me.cUploadButton = New DevExpress.XtraBars.BarButtonItem
        Me.cReplace = New DevExpress.XtraBars.BarButtonItem
        Me.cCheckOut = New DevExpress.XtraBars.BarButtonItem
        Me.cCheckIn = New DevExpress.XtraBars.BarButtonItem
        Me.cCancelCheckOut = New DevExpress.XtraBars.BarButtonItem
        Me.cUploadGroup = New DevExpress.XtraBars.BarSubItem
        Me.cCheckInFrom = New DevExpress.XtraBars.BarButtonItem
        Me.cCheckInAsNew = New DevExpress.XtraBars.BarButtonItem
        Me.cDeleteButton = New DevExpress.XtraBars.BarButtonItem
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl
        Me.cOpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.cSaveFileDialog = New System.Windows.Forms.SaveFileDialog
        Me.cFolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog
        Me.cImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.cDAndOpen = New DevExpress.XtraBars.BarButtonItem
        Me.cDAndSave = New DevExpress.XtraBars.BarButtonItem
        Me.cDelete = New DevExpress.XtraBars.BarButtonItem
        Me.cFilePopupMenu = New DevExpress.XtraBars.PopupMenu(Me.components)
        Me.cPopupCheckOut = New DevExpress.XtraBars.BarButtonItem
        Me.cPopupCancelCheckOut = New DevExpress.XtraBars.BarButtonItem
        Me.cPopupReplace = New DevExpress.XtraBars.BarButtonItem
        Me.cPopupCheckIn = New DevExpress.XtraBars.BarButtonItem
        Me.cPopupCheckInFrom = New DevExpress.XtraBars.BarButtonItem
        Me.cPopupCheckInAsNew = New DevExpress.XtraBars.BarButtonItem
        Me.cPopupCheckInAsNewFrom = New DevExpress.XtraBars.BarButtonItem
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cFilePopupMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BarManager1
        '
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar2})
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.cUploadButton, Me.cDAndOButton, Me.cDeleteButton, Me.cDAndOpen, Me.cDAndSave, Me.cDelete, Me.cCheckIn, Me.cCheckOut, Me.cCancelCheckOut, Me.cCheckInFrom, Me.cUploadGroup, Me.cReplace, Me.cCheckInAsNew, Me.cPopupCheckOut, Me.cPopupCancelCheckOut, Me.cPopupReplace, Me.cPopupCheckIn, Me.cPopupCheckInFrom, Me.cPopupCheckInAsNew, Me.cPopupCheckInAsNewFrom})
        Me.BarManager1.MaxItemId = 29
        '
        'Bar2
        '
        Me.Bar2.BarName = "FileHandler Toolbar"
        Me.Bar2.DockCol = 0
        Me.Bar2.DockRow = 0
        Me.Bar2.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar2.FloatLocation = New System.Drawing.Point(352, 179)
        Me.Bar2.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.cDAndOButton), New DevExpress.XtraBars.LinkPersistInfo(Me.cUploadButton), New DevExpress.XtraBars.LinkPersistInfo(Me.cReplace), New DevExpress.XtraBars.LinkPersistInfo(Me.cCheckOut, True), New DevExpress.XtraBars.LinkPersistInfo(Me.cCheckIn), New DevExpress.XtraBars.LinkPersistInfo(Me.cCancelCheckOut), New DevExpress.XtraBars.LinkPersistInfo(Me.cUploadGroup), New DevExpress.XtraBars.LinkPersistInfo(Me.cDeleteButton)})
        Me.Bar2.OptionsBar.AllowQuickCustomization = False
        Me.Bar2.OptionsBar.MultiLine = True
        Me.Bar2.OptionsBar.UseWholeRow = True
        Me.Bar2.Text = "FileHandler Toolbar"
        '
        'cDAndOButton
        '
        Me.cDAndOButton.Glyph = CType(resources.GetObject("cDAndOButton.Glyph"), System.Drawing.Image)
        Me.cDAndOButton.Hint = "Download"
        Me.cDAndOButton.Id = 1
        Me.cDAndOButton.Name = "cDAndOButton"
        '
        'cUploadButton
        '
        Me.cUploadButton.Description = "Upload"
        Me.cUploadButton.Glyph = CType(resources.GetObject("cUploadButton.Glyph"), System.Drawing.Image)
        Me.cUploadButton.Hint = "Upload"
        Me.cUploadButton.Id = 0
        Me.cUploadButton.Name = "cUploadButton"
        '
        'cReplace
        '
        Me.cReplace.Description = "Replace File..."
        Me.cReplace.Glyph = CType(resources.GetObject("cReplace.Glyph"), System.Drawing.Image)
        Me.cReplace.Hint = "Replace File..."
        Me.cReplace.Id = 16
        Me.cReplace.Name = "cReplace"
        Me.cReplace.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'cCheckOut
        '
        Me.cCheckOut.Glyph = CType(resources.GetObject("cCheckOut.Glyph"), System.Drawing.Image)
        Me.cCheckOut.Hint = "Check Out"
        Me.cCheckOut.Id = 10
        Me.cCheckOut.Name = "cCheckOut"
        Me.cCheckOut.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'cCheckIn
        '
        Me.cCheckIn.Glyph = CType(resources.GetObject("cCheckIn.Glyph"), System.Drawing.Image)
        Me.cCheckIn.Hint = "Check In"
        Me.cCheckIn.Id = 9
        Me.cCheckIn.Name = "cCheckIn"
        Me.cCheckIn.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'cCancelCheckOut
        '
        Me.cCancelCheckOut.Glyph = CType(resources.GetObject("cCancelCheckOut.Glyph"), System.Drawing.Image)
        Me.cCancelCheckOut.Hint = "Cancel Check Out"
        Me.cCancelCheckOut.Id = 11
        Me.cCancelCheckOut.Name = "cCancelCheckOut"
        Me.cCancelCheckOut.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'cUploadGroup
        '
        Me.cUploadGroup.Caption = "Advanced Check In"
        Me.cUploadGroup.Hint = "Advanced Check In Options"
        Me.cUploadGroup.Id = 15
        Me.cUploadGroup.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.cCheckInFrom), New DevExpress.XtraBars.LinkPersistInfo(Me.cCheckInAsNew)})
        Me.cUploadGroup.Name = "cUploadGroup"
        Me.cUploadGroup.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'cCheckInFrom
        '
        Me.cCheckInFrom.Caption = "Check In From..."
        Me.cCheckInFrom.Id = 12
        Me.cCheckInFrom.Name = "cCheckInFrom"
        Me.cCheckInFrom.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'cCheckInAsNew
        '
        Me.cCheckInAsNew.Caption = "Check In as new file"
        Me.cCheckInAsNew.Id = 17
        Me.cCheckInAsNew.Name = "cCheckInAsNew"
        Me.cCheckInAsNew.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'cDeleteButton
        '
        Me.cDeleteButton.Glyph = CType(resources.GetObject("cDeleteButton.Glyph"), System.Drawing.Image)
        Me.cDeleteButton.Hint = "Delete"
        Me.cDeleteButton.Id = 2
        Me.cDeleteButton.Name = "cDeleteButton"
        '
        'cOpenFileDialog
        '
        Me.cOpenFileDialog.Filter = "All Files|*.*"
        Me.cOpenFileDialog.Multiselect = True
        '
        'cSaveFileDialog
        '
        Me.cSaveFileDialog.Filter = "All Files|*.*"
        '
        'cImageList
        '
        Me.cImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.cImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.cImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'cDAndOpen
        '
        Me.cDAndOpen.Caption = "Download"
        Me.cDAndOpen.Glyph = CType(resources.GetObject("cDAndOpen.Glyph"), System.Drawing.Image)
        Me.cDAndOpen.Hint = "Download"
        Me.cDAndOpen.Id = 6
        Me.cDAndOpen.Name = "cDAndOpen"
        '
        'cDAndSave
        '
        Me.cDAndSave.Caption = "Download and save"
        Me.cDAndSave.Id = 7
        Me.cDAndSave.Name = "cDAndSave"
        '
        'cDelete
        '
        Me.cDelete.Caption = "Delete"
        Me.cDelete.Glyph = CType(resources.GetObject("cDelete.Glyph"), System.Drawing.Image)
        Me.cDelete.Hint = "Delete"
        Me.cDelete.Id = 8
        Me.cDelete.Name = "cDelete"
        '
        'cFilePopupMenu
        '
        Me.cFilePopupMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.cDAndOpen), New DevExpress.XtraBars.LinkPersistInfo(Me.cPopupCheckOut), New DevExpress.XtraBars.LinkPersistInfo(Me.cPopupReplace, True), New DevExpress.XtraBars.LinkPersistInfo(Me.cPopupCheckIn), New DevExpress.XtraBars.LinkPersistInfo(Me.cPopupCheckInFrom), New DevExpress.XtraBars.LinkPersistInfo(Me.cPopupCheckInAsNew, True), New DevExpress.XtraBars.LinkPersistInfo(Me.cPopupCancelCheckOut, True), New DevExpress.XtraBars.LinkPersistInfo(Me.cDelete)})
        Me.cFilePopupMenu.Manager = Me.BarManager1
        Me.cFilePopupMenu.Name = "cFilePopupMenu"
        '
        'cPopupCheckOut
        '
        Me.cPopupCheckOut.Caption = "Check Out"
        Me.cPopupCheckOut.Description = "Check Out"
        Me.cPopupCheckOut.Glyph = CType(resources.GetObject("cPopupCheckOut.Glyph"), System.Drawing.Image)
        Me.cPopupCheckOut.Hint = "Check Out"
        Me.cPopupCheckOut.Id = 20
        Me.cPopupCheckOut.Name = "cPopupCheckOut"
        '
        'cPopupCancelCheckOut
        '
        Me.cPopupCancelCheckOut.Caption = "Cancel Check Out"
        Me.cPopupCancelCheckOut.Glyph = CType(resources.GetObject("cPopupCancelCheckOut.Glyph"), System.Drawing.Image)
        Me.cPopupCancelCheckOut.Hint = "Cancel Check Out"
        Me.cPopupCancelCheckOut.Id = 21
        Me.cPopupCancelCheckOut.Name = "cPopupCancelCheckOut"
        '
        'cPopupReplace
        '
        Me.cPopupReplace.Caption = "Replace..."
        Me.cPopupReplace.Description = "Replace..."
        Me.cPopupReplace.Glyph = CType(resources.GetObject("cPopupReplace.Glyph"), System.Drawing.Image)
        Me.cPopupReplace.Hint = "Replace File..."
        Me.cPopupReplace.Id = 22
        Me.cPopupReplace.Name = "cPopupReplace"
        '
        'cPopupCheckIn
        '
        Me.cPopupCheckIn.Caption = "Check In"
        Me.cPopupCheckIn.Glyph = CType(resources.GetObject("cPopupCheckIn.Glyph"), System.Drawing.Image)
        Me.cPopupCheckIn.Hint = "Check In"
        Me.cPopupCheckIn.Id = 23
        Me.cPopupCheckIn.Name = "cPopupCheckIn"
        '
        'cPopupCheckInFrom
        '
        Me.cPopupCheckInFrom.Caption = "Check In From..."
        Me.cPopupCheckInFrom.Hint = "Check In From..."
        Me.cPopupCheckInFrom.Id = 24
        Me.cPopupCheckInFrom.Name = "cPopupCheckInFrom"
        '
        'cPopupCheckInAsNew
        '
        Me.cPopupCheckInAsNew.Caption = "Check In as New"
        Me.cPopupCheckInAsNew.Hint = "Check In as New"
        Me.cPopupCheckInAsNew.Id = 25
        Me.cPopupCheckInAsNew.Name = "cPopupCheckInAsNew"
        '
        'cPopupCheckInAsNewFrom
        '
        Me.cPopupCheckInAsNewFrom.Caption = "Check In As New From..."
        Me.cPopupCheckInAsNewFrom.Id = 26
        Me.cPopupCheckInAsNewFrom.Name = "cPopupCheckInAsNewFrom"
        '
        'afFileHandler
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Name = "afFileHandler"
        Me.Size = New System.Drawing.Size(616, 340)
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cFilePopupMenu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents Bar2 As DevExpress.XtraBars.Bar
    Friend WithEvents cUploadButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cDAndOButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cDeleteButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents cOpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents cSaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents cFolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents cImageList As System.Windows.Forms.ImageList
    Friend WithEvents cDAndOpen As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cDAndSave As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cDelete As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cFilePopupMenu As DevExpress.XtraBars.PopupMenu
    Friend WithEvents cCheckIn As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cCheckOut As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cCancelCheckOut As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cCheckInFrom As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cUploadGroup As DevExpress.XtraBars.BarSubItem
    Friend WithEvents cReplace As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cCheckInAsNew As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cPopupCheckOut As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cPopupCancelCheckOut As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cPopupReplace As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cPopupCheckIn As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cPopupCheckInFrom As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cPopupCheckInAsNew As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cPopupCheckInAsNewFrom As DevExpress.XtraBars.BarButtonItem
End Class
End Namespace
