Namespace Controls
    Partial Class afRichTextBox
        Inherits DevExpress.XtraEditors.XtraUserControl

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If disposing AndAlso components IsNot Nothing Then
                    components.Dispose()
                End If
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        Friend WithEvents cRichTextBox As System.Windows.Forms.RichTextBox
        Friend WithEvents cBarManager As DevExpress.XtraBars.BarManager
        Friend WithEvents afRichTextBoxMenu As DevExpress.XtraBars.Bar
        Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
        Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
        Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
        Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
        Friend WithEvents cFontEdit As DevExpress.XtraBars.BarEditItem
        Friend WithEvents RepositoryItemFontEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemFontEdit
        Friend WithEvents cColorEdit As DevExpress.XtraBars.BarEditItem
        Friend WithEvents RepositoryItemColorEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemColorEdit
        Friend WithEvents RepositoryItemSpinEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
        Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
        Friend WithEvents cBoldEdit As DevExpress.XtraBars.BarButtonItem
        Friend WithEvents cItalicEdit As DevExpress.XtraBars.BarButtonItem
        Friend WithEvents cUnderlineEdit As DevExpress.XtraBars.BarButtonItem
        Friend WithEvents cLeftAlignEdit As DevExpress.XtraBars.BarButtonItem
        Friend WithEvents cCenterAlignEdit As DevExpress.XtraBars.BarButtonItem
        Friend WithEvents cRightAlignEdit As DevExpress.XtraBars.BarButtonItem
        Friend WithEvents cStrikeoutEdit As DevExpress.XtraBars.BarButtonItem
        Friend WithEvents cSizeEdit As DevExpress.XtraBars.BarEditItem
        Friend WithEvents RepositoryItemComboBox1 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
        Private WithEvents cImageList As System.Windows.Forms.ImageList
        Friend WithEvents RepositoryItemImageComboBox1 As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
        Friend WithEvents cUndo As DevExpress.XtraBars.BarButtonItem
        Friend WithEvents cRedo As DevExpress.XtraBars.BarButtonItem
        Friend WithEvents cPasteEdit As DevExpress.XtraBars.BarButtonItem
        Friend WithEvents cCutEdit As DevExpress.XtraBars.BarButtonItem
        Friend WithEvents cCopyEdit As DevExpress.XtraBars.BarButtonItem

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(afRichTextBox))
            Me.cRichTextBox = New System.Windows.Forms.RichTextBox
            Me.cBarManager = New DevExpress.XtraBars.BarManager(Me.components)
            Me.afRichTextBoxMenu = New DevExpress.XtraBars.Bar
            Me.cFontEdit = New DevExpress.XtraBars.BarEditItem
            Me.RepositoryItemFontEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemFontEdit
            Me.cColorEdit = New DevExpress.XtraBars.BarEditItem
            Me.RepositoryItemColorEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemColorEdit
            Me.cSizeEdit = New DevExpress.XtraBars.BarEditItem
            Me.RepositoryItemComboBox1 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
            Me.cCutEdit = New DevExpress.XtraBars.BarButtonItem
            Me.cCopyEdit = New DevExpress.XtraBars.BarButtonItem
            Me.cPasteEdit = New DevExpress.XtraBars.BarButtonItem
            Me.cBoldEdit = New DevExpress.XtraBars.BarButtonItem
            Me.cItalicEdit = New DevExpress.XtraBars.BarButtonItem
            Me.cUnderlineEdit = New DevExpress.XtraBars.BarButtonItem
            Me.cStrikeoutEdit = New DevExpress.XtraBars.BarButtonItem
            Me.cLeftAlignEdit = New DevExpress.XtraBars.BarButtonItem
            Me.cCenterAlignEdit = New DevExpress.XtraBars.BarButtonItem
            Me.cRightAlignEdit = New DevExpress.XtraBars.BarButtonItem
            Me.cUndo = New DevExpress.XtraBars.BarButtonItem
            Me.cRedo = New DevExpress.XtraBars.BarButtonItem
            Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl
            Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl
            Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl
            Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl
            Me.cImageList = New System.Windows.Forms.ImageList(Me.components)
            Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
            Me.RepositoryItemSpinEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit
            Me.RepositoryItemImageComboBox1 = New DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
            CType(Me.cBarManager, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.RepositoryItemFontEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.RepositoryItemColorEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.RepositoryItemSpinEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.RepositoryItemImageComboBox1, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'cRichTextBox
            '
            Me.cRichTextBox.Dock = System.Windows.Forms.DockStyle.Fill
            Me.cRichTextBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.cRichTextBox.Location = New System.Drawing.Point(0, 84)
            Me.cRichTextBox.Name = "cRichTextBox"
            Me.cRichTextBox.Size = New System.Drawing.Size(374, 239)
            Me.cRichTextBox.TabIndex = 0
            Me.cRichTextBox.Text = ""
            '
            'cBarManager
            '
            Me.cBarManager.AllowCustomization = False
            Me.cBarManager.AllowMoveBarOnToolbar = False
            Me.cBarManager.AllowQuickCustomization = False
            Me.cBarManager.AllowShowToolbarsPopup = False
            Me.cBarManager.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.afRichTextBoxMenu})
            Me.cBarManager.DockControls.Add(Me.barDockControlTop)
            Me.cBarManager.DockControls.Add(Me.barDockControlBottom)
            Me.cBarManager.DockControls.Add(Me.barDockControlLeft)
            Me.cBarManager.DockControls.Add(Me.barDockControlRight)
            Me.cBarManager.Form = Me
            Me.cBarManager.Images = Me.cImageList
            Me.cBarManager.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.cFontEdit, Me.cColorEdit, Me.cBoldEdit, Me.cItalicEdit, Me.cUnderlineEdit, Me.cLeftAlignEdit, Me.cCenterAlignEdit, Me.cRightAlignEdit, Me.cStrikeoutEdit, Me.cSizeEdit, Me.cUndo, Me.cRedo, Me.cPasteEdit, Me.cCutEdit, Me.cCopyEdit})
            Me.cBarManager.MainMenu = Me.afRichTextBoxMenu
            Me.cBarManager.MaxItemId = 20
            Me.cBarManager.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemFontEdit1, Me.RepositoryItemTextEdit1, Me.RepositoryItemColorEdit1, Me.RepositoryItemSpinEdit1, Me.RepositoryItemComboBox1, Me.RepositoryItemImageComboBox1})
            '
            'afRichTextBoxMenu
            '
            Me.afRichTextBoxMenu.BarName = "afRichTextBoxMenu"
            Me.afRichTextBoxMenu.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Top
            Me.afRichTextBoxMenu.DockCol = 0
            Me.afRichTextBoxMenu.DockRow = 0
            Me.afRichTextBoxMenu.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
            Me.afRichTextBoxMenu.FloatLocation = New System.Drawing.Point(470, 239)
            Me.afRichTextBoxMenu.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Width, Me.cFontEdit, "", False, True, True, 142), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Width, Me.cColorEdit, "", False, True, True, 143), New DevExpress.XtraBars.LinkPersistInfo(Me.cSizeEdit), New DevExpress.XtraBars.LinkPersistInfo(Me.cCutEdit), New DevExpress.XtraBars.LinkPersistInfo(Me.cCopyEdit), New DevExpress.XtraBars.LinkPersistInfo(Me.cPasteEdit), New DevExpress.XtraBars.LinkPersistInfo(Me.cBoldEdit, True), New DevExpress.XtraBars.LinkPersistInfo(Me.cItalicEdit), New DevExpress.XtraBars.LinkPersistInfo(Me.cUnderlineEdit), New DevExpress.XtraBars.LinkPersistInfo(Me.cStrikeoutEdit), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.cLeftAlignEdit, "", True, True, True, 0, Nothing, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(Me.cCenterAlignEdit), New DevExpress.XtraBars.LinkPersistInfo(Me.cRightAlignEdit), New DevExpress.XtraBars.LinkPersistInfo(Me.cUndo, True), New DevExpress.XtraBars.LinkPersistInfo(Me.cRedo)})
            Me.afRichTextBoxMenu.OptionsBar.AllowQuickCustomization = False
            Me.afRichTextBoxMenu.OptionsBar.DrawDragBorder = False
            Me.afRichTextBoxMenu.OptionsBar.MultiLine = True
            Me.afRichTextBoxMenu.OptionsBar.UseWholeRow = True
            Me.afRichTextBoxMenu.Text = "afRichTextBoxMenu"
            '
            'cFontEdit
            '
            Me.cFontEdit.Caption = "cFontEdit"
            Me.cFontEdit.Edit = Me.RepositoryItemFontEdit1
            Me.cFontEdit.Id = 0
            Me.cFontEdit.Name = "cFontEdit"
            '
            'RepositoryItemFontEdit1
            '
            Me.RepositoryItemFontEdit1.AutoHeight = False
            Me.RepositoryItemFontEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(-5, DevExpress.XtraEditors.Controls.ButtonPredefines))})
            Me.RepositoryItemFontEdit1.Name = "RepositoryItemFontEdit1"
            '
            'cColorEdit
            '
            Me.cColorEdit.Caption = "cColorEdit"
            Me.cColorEdit.Edit = Me.RepositoryItemColorEdit1
            Me.cColorEdit.Id = 2
            Me.cColorEdit.Name = "cColorEdit"
            '
            'RepositoryItemColorEdit1
            '
            Me.RepositoryItemColorEdit1.AutoHeight = False
            Me.RepositoryItemColorEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(-5, DevExpress.XtraEditors.Controls.ButtonPredefines))})
            Me.RepositoryItemColorEdit1.Name = "RepositoryItemColorEdit1"
            '
            'cSizeEdit
            '
            Me.cSizeEdit.Caption = "BarEditItem1"
            Me.cSizeEdit.Edit = Me.RepositoryItemComboBox1
            Me.cSizeEdit.EditValue = "8"
            Me.cSizeEdit.Id = 12
            Me.cSizeEdit.Name = "cSizeEdit"
            '
            'RepositoryItemComboBox1
            '
            Me.RepositoryItemComboBox1.AutoHeight = False
            Me.RepositoryItemComboBox1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(-5, DevExpress.XtraEditors.Controls.ButtonPredefines))})
            Me.RepositoryItemComboBox1.Items.AddRange(New Object() {"8", "10", "12", "14", "16", "18", "20", "22", "24", "26", "28", "30", "32", "34", "36", "38", "40", "42"})
            Me.RepositoryItemComboBox1.Name = "RepositoryItemComboBox1"
            '
            'cCutEdit
            '
            Me.cCutEdit.Hint = "Cut"
            Me.cCutEdit.Id = 18
            Me.cCutEdit.ImageIndex = 7
            Me.cCutEdit.Name = "cCutEdit"
            Me.cCutEdit.Tag = "Cut"
            '
            'cCopyEdit
            '
            Me.cCopyEdit.Hint = "Copy"
            Me.cCopyEdit.Id = 19
            Me.cCopyEdit.ImageIndex = 5
            Me.cCopyEdit.Name = "cCopyEdit"
            Me.cCopyEdit.Tag = "Copy"
            '
            'cPasteEdit
            '
            Me.cPasteEdit.Hint = "Paste"
            Me.cPasteEdit.Id = 17
            Me.cPasteEdit.ImageIndex = 6
            Me.cPasteEdit.Name = "cPasteEdit"
            Me.cPasteEdit.Tag = "Paste"
            '
            'cBoldEdit
            '
            Me.cBoldEdit.Border = DevExpress.XtraEditors.Controls.BorderStyles.Office2003
            Me.cBoldEdit.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check
            Me.cBoldEdit.Caption = "B"
            Me.cBoldEdit.Id = 4
            Me.cBoldEdit.Name = "cBoldEdit"
            Me.cBoldEdit.Appearance.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.World)
            Me.cBoldEdit.Tag = "Bold"
            Me.cBoldEdit.Appearance.Options.UseFont = True
            '
            'cItalicEdit
            '
            Me.cItalicEdit.Border = DevExpress.XtraEditors.Controls.BorderStyles.Office2003
            Me.cItalicEdit.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check
            Me.cItalicEdit.Caption = "I"
            Me.cItalicEdit.Id = 5
            Me.cItalicEdit.Name = "cItalicEdit"
            Me.cItalicEdit.Appearance.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.World)
            Me.cItalicEdit.Tag = "Italic"
            Me.cItalicEdit.Appearance.Options.UseFont = True
            '
            'cUnderlineEdit
            '
            Me.cUnderlineEdit.Border = DevExpress.XtraEditors.Controls.BorderStyles.Office2003
            Me.cUnderlineEdit.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check
            Me.cUnderlineEdit.Caption = "U"
            Me.cUnderlineEdit.Id = 6
            Me.cUnderlineEdit.Name = "cUnderlineEdit"
            Me.cUnderlineEdit.Appearance.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.World)
            Me.cUnderlineEdit.Tag = "Underline"
            Me.cUnderlineEdit.Appearance.Options.UseFont = True
            '
            'cStrikeoutEdit
            '
            Me.cStrikeoutEdit.Border = DevExpress.XtraEditors.Controls.BorderStyles.Office2003
            Me.cStrikeoutEdit.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check
            Me.cStrikeoutEdit.Caption = "abc"
            Me.cStrikeoutEdit.Id = 11
            Me.cStrikeoutEdit.Name = "cStrikeoutEdit"
            Me.cStrikeoutEdit.Appearance.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Strikeout, System.Drawing.GraphicsUnit.World)
            Me.cStrikeoutEdit.Tag = "Strikeout"
            Me.cStrikeoutEdit.Appearance.Options.UseFont = True
            '
            'cLeftAlignEdit
            '
            Me.cLeftAlignEdit.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check
            Me.cLeftAlignEdit.Down = True
            Me.cLeftAlignEdit.Hint = "Align Left"
            Me.cLeftAlignEdit.Id = 8
            Me.cLeftAlignEdit.ImageIndex = 0
            Me.cLeftAlignEdit.Name = "cLeftAlignEdit"
            Me.cLeftAlignEdit.Tag = "LeftAlign"
            '
            'cCenterAlignEdit
            '
            Me.cCenterAlignEdit.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check
            Me.cCenterAlignEdit.Hint = "Center"
            Me.cCenterAlignEdit.Id = 9
            Me.cCenterAlignEdit.ImageIndex = 1
            Me.cCenterAlignEdit.Name = "cCenterAlignEdit"
            Me.cCenterAlignEdit.Tag = "CenterAlign"
            '
            'cRightAlignEdit
            '
            Me.cRightAlignEdit.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check
            Me.cRightAlignEdit.Hint = "Align Right"
            Me.cRightAlignEdit.Id = 10
            Me.cRightAlignEdit.ImageIndex = 2
            Me.cRightAlignEdit.Name = "cRightAlignEdit"
            Me.cRightAlignEdit.Tag = "RightAlign"
            '
            'cUndo
            '
            Me.cUndo.Hint = "Undo"
            Me.cUndo.Id = 15
            Me.cUndo.ImageIndex = 3
            Me.cUndo.Name = "cUndo"
            Me.cUndo.Tag = "Undo"
            '
            'cRedo
            '
            Me.cRedo.Hint = "Redo"
            Me.cRedo.Id = 16
            Me.cRedo.ImageIndex = 4
            Me.cRedo.Name = "cRedo"
            Me.cRedo.Tag = "Redo"
            '
            'cImageList
            '
            Me.cImageList.ImageStream = CType(resources.GetObject("cImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
            Me.cImageList.TransparentColor = System.Drawing.Color.Transparent
            Me.cImageList.Images.SetKeyName(0, "")
            Me.cImageList.Images.SetKeyName(1, "")
            Me.cImageList.Images.SetKeyName(2, "")
            Me.cImageList.Images.SetKeyName(3, "")
            Me.cImageList.Images.SetKeyName(4, "")
            Me.cImageList.Images.SetKeyName(5, "0381.ico")
            Me.cImageList.Images.SetKeyName(6, "1162.ico")
            Me.cImageList.Images.SetKeyName(7, "0420.ico")
            '
            'RepositoryItemTextEdit1
            '
            Me.RepositoryItemTextEdit1.AutoHeight = False
            Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
            '
            'RepositoryItemSpinEdit1
            '
            Me.RepositoryItemSpinEdit1.AllowFocused = False
            Me.RepositoryItemSpinEdit1.AutoHeight = False
            Me.RepositoryItemSpinEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton})
            Me.RepositoryItemSpinEdit1.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
            Me.RepositoryItemSpinEdit1.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric
            Me.RepositoryItemSpinEdit1.EditValueChangedFiringMode = DevExpress.XtraEditors.Controls.EditValueChangedFiringMode.Default
            Me.RepositoryItemSpinEdit1.Increment = New Decimal(New Integer() {2, 0, 0, 0})
            Me.RepositoryItemSpinEdit1.IsFloatValue = False
            Me.RepositoryItemSpinEdit1.Mask.EditMask = "D"
            Me.RepositoryItemSpinEdit1.MaxValue = New Decimal(New Integer() {72, 0, 0, 0})
            Me.RepositoryItemSpinEdit1.MinValue = New Decimal(New Integer() {8, 0, 0, 0})
            Me.RepositoryItemSpinEdit1.Name = "RepositoryItemSpinEdit1"
            Me.RepositoryItemSpinEdit1.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
            '
            'RepositoryItemImageComboBox1
            '
            Me.RepositoryItemImageComboBox1.AutoHeight = False
            Me.RepositoryItemImageComboBox1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(-5, DevExpress.XtraEditors.Controls.ButtonPredefines))})
            Me.RepositoryItemImageComboBox1.Name = "RepositoryItemImageComboBox1"
            '
            'afRichTextBox
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.Controls.Add(Me.cRichTextBox)
            Me.Controls.Add(Me.barDockControlLeft)
            Me.Controls.Add(Me.barDockControlRight)
            Me.Controls.Add(Me.barDockControlBottom)
            Me.Controls.Add(Me.barDockControlTop)
            Me.Name = "afRichTextBox"
            Me.Size = New System.Drawing.Size(374, 323)
            CType(Me.cBarManager, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.RepositoryItemFontEdit1, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.RepositoryItemColorEdit1, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.RepositoryItemSpinEdit1, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.RepositoryItemImageComboBox1, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
