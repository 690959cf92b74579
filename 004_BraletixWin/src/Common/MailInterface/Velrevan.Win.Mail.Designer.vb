Namespace Common.MailInterface
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MessageWindow
    Inherits Braletix.Win.Forms.afForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MessageWindow))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem
        Me.cBarItem_View = New DevExpress.XtraBars.BarSubItem
        Me.cVisibleFrom = New DevExpress.XtraBars.BarCheckItem
        Me.cVisibleReplyTo = New DevExpress.XtraBars.BarCheckItem
        Me.cVisibleTo = New DevExpress.XtraBars.BarCheckItem
        Me.cVisibleCc = New DevExpress.XtraBars.BarCheckItem
        Me.cVisibleBcc = New DevExpress.XtraBars.BarCheckItem
        Me.cVisibleSubject = New DevExpress.XtraBars.BarCheckItem
        Me.cMessageHTML = New System.Windows.Forms.WebBrowser
        Me.cActions = New DevExpress.XtraEditors.PanelControl
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl
        Me.cButton_NumberedList = New DevExpress.XtraEditors.SimpleButton
        Me.AfImageCollection_Icons = New Braletix.Win.Controls.afImageCollection
        Me.cButton_Bullets = New DevExpress.XtraEditors.SimpleButton
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl
        Me.cButtonLink = New DevExpress.XtraEditors.SimpleButton
        Me.cImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl
        Me.cComboFontSize = New DevExpress.XtraEditors.ComboBoxEdit
        Me.cComboboxFontName = New DevExpress.XtraEditors.ComboBoxEdit
        Me.cButtonColor = New DevExpress.XtraEditors.SimpleButton
        Me.cButtonAddImage = New DevExpress.XtraEditors.SimpleButton
        Me.cButtonUndeline = New DevExpress.XtraEditors.SimpleButton
        Me.cButtonItalic = New DevExpress.XtraEditors.SimpleButton
        Me.cButtonBold = New DevExpress.XtraEditors.SimpleButton
        Me.cTo = New Braletix.Win.Common.MailInterface.Address
        Me.cCc = New Braletix.Win.Common.MailInterface.Address
        Me.cBcc = New Braletix.Win.Common.MailInterface.Address
        Me.cFrom = New Braletix.Win.Common.MailInterface.FromAddress
        Me.cReplyTo = New Braletix.Win.Common.MailInterface.FromAddress
        Me.cSubject = New Braletix.Win.Common.MailInterface.TextField
        Me.cAttachmentsHolder = New DevExpress.XtraNavBar.NavBarControl
        Me.cAttachmentsGroup1 = New DevExpress.XtraNavBar.NavBarGroup
        Me.cAtt1 = New DevExpress.XtraNavBar.NavBarItem
        Me.clargeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.cButton_Send = New DevExpress.XtraBars.BarButtonItem
        Me.cButton_Save = New DevExpress.XtraBars.BarButtonItem
        Me.cButton_Attachment = New DevExpress.XtraBars.BarButtonItem
        Me.cFilter_Rezult_Worker = New System.ComponentModel.BackgroundWorker
        Me.cKey_Press_Wacher = New System.Windows.Forms.Timer(Me.components)
        Me.cButton_InsertSignature = New DevExpress.XtraBars.BarButtonItem
        Me.cButton_Reply = New DevExpress.XtraBars.BarButtonItem
        Me.cButton_ReplyAll = New DevExpress.XtraBars.BarButtonItem
        Me.cButton_Forward = New DevExpress.XtraBars.BarButtonItem
        Me.cButton_Print = New DevExpress.XtraBars.BarButtonItem
        Me.cButton_Delete = New DevExpress.XtraBars.BarButtonItem
        Me.cButton_Priority = New DevExpress.XtraBars.BarSubItem
        Me.cButton_PriorityHigh = New DevExpress.XtraBars.BarButtonItem
        Me.cButton_PriorityNormal = New DevExpress.XtraBars.BarButtonItem
        Me.cButton_PriorityLow = New DevExpress.XtraBars.BarButtonItem
        Me.cBarItem_EditSignature = New DevExpress.XtraBars.BarButtonItem
        Me.cButton_ReadReceipt = New DevExpress.XtraBars.BarCheckItem
        Me.cButton_Resend = New DevExpress.XtraBars.BarButtonItem
        CType(Me.BarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cActions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cActions.SuspendLayout()
        CType(Me.AfImageCollection_Icons, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cComboFontSize.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cComboboxFontName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cAttachmentsHolder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BarManager
        '
        Me.BarManager.Images = Me.cImageList
        Me.BarManager.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.cButton_ReadReceipt, Me.cBarItem_View, Me.cVisibleFrom, Me.cVisibleReplyTo, Me.cVisibleTo, Me.cVisibleCc, Me.cVisibleBcc, Me.cVisibleSubject, Me.cButton_Send, Me.cButton_Save, Me.cButton_Attachment, Me.cButton_InsertSignature, Me.cButton_Reply, Me.cButton_ReplyAll, Me.cButton_Forward, Me.cButton_Print, Me.cButton_Delete, Me.cButton_Priority, Me.cButton_PriorityHigh, Me.cButton_PriorityNormal, Me.cButton_PriorityLow, Me.cBarItem_EditSignature, Me.cButton_Resend})
        Me.BarManager.MaxItemId = 7
        '
        'ToolBar
        '
        Me.ToolBar.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.cButton_Send), New DevExpress.XtraBars.LinkPersistInfo(Me.cButton_Save), New DevExpress.XtraBars.LinkPersistInfo(Me.cButton_Resend, True), New DevExpress.XtraBars.LinkPersistInfo(Me.cButton_Reply), New DevExpress.XtraBars.LinkPersistInfo(Me.cButton_ReplyAll), New DevExpress.XtraBars.LinkPersistInfo(Me.cButton_Forward), New DevExpress.XtraBars.LinkPersistInfo(Me.cButton_Attachment, True), New DevExpress.XtraBars.LinkPersistInfo(Me.cButton_InsertSignature), New DevExpress.XtraBars.LinkPersistInfo(Me.cButton_Priority), New DevExpress.XtraBars.LinkPersistInfo(Me.cButton_ReadReceipt, True), New DevExpress.XtraBars.LinkPersistInfo(Me.cButton_Print, True), New DevExpress.XtraBars.LinkPersistInfo(Me.cButton_Delete)})
        Me.ToolBar.OptionsBar.AllowRename = True
        '
        'MainBar
        '
        Me.MainBar.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.cBarItem_View), New DevExpress.XtraBars.LinkPersistInfo(Me.cBarItem_EditSignature)})
        Me.MainBar.OptionsBar.MultiLine = True
        Me.MainBar.OptionsBar.UseWholeRow = True
        '
        'cBarItem_View
        '
        Me.cBarItem_View.Caption = "View"
        Me.cBarItem_View.Id = 6
        Me.cBarItem_View.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.cVisibleFrom), New DevExpress.XtraBars.LinkPersistInfo(Me.cVisibleReplyTo), New DevExpress.XtraBars.LinkPersistInfo(Me.cVisibleTo), New DevExpress.XtraBars.LinkPersistInfo(Me.cVisibleCc), New DevExpress.XtraBars.LinkPersistInfo(Me.cVisibleBcc), New DevExpress.XtraBars.LinkPersistInfo(Me.cVisibleSubject)})
        Me.cBarItem_View.Name = "cBarItem_View"
        '
        'cVisibleFrom
        '
        Me.cVisibleFrom.Caption = "From"
        Me.cVisibleFrom.Checked = True
        Me.cVisibleFrom.Id = 7
        Me.cVisibleFrom.Name = "cVisibleFrom"
        '
        'cVisibleReplyTo
        '
        Me.cVisibleReplyTo.Caption = "Reply-To"
        Me.cVisibleReplyTo.Checked = True
        Me.cVisibleReplyTo.Id = 8
        Me.cVisibleReplyTo.Name = "cVisibleReplyTo"
        '
        'cVisibleTo
        '
        Me.cVisibleTo.Caption = "To"
        Me.cVisibleTo.Checked = True
        Me.cVisibleTo.Id = 9
        Me.cVisibleTo.Name = "cVisibleTo"
        '
        'cVisibleCc
        '
        Me.cVisibleCc.Caption = "Cc"
        Me.cVisibleCc.Checked = True
        Me.cVisibleCc.Id = 13
        Me.cVisibleCc.Name = "cVisibleCc"
        '
        'cVisibleBcc
        '
        Me.cVisibleBcc.Caption = "Bcc"
        Me.cVisibleBcc.Checked = True
        Me.cVisibleBcc.Id = 14
        Me.cVisibleBcc.Name = "cVisibleBcc"
        '
        'cVisibleSubject
        '
        Me.cVisibleSubject.Caption = "Subject"
        Me.cVisibleSubject.Checked = True
        Me.cVisibleSubject.Id = 15
        Me.cVisibleSubject.Name = "cVisibleSubject"
        '
        'cMessageHTML
        '
        Me.cMessageHTML.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cMessageHTML.Location = New System.Drawing.Point(0, 226)
        Me.cMessageHTML.MinimumSize = New System.Drawing.Size(20, 20)
        Me.cMessageHTML.Name = "cMessageHTML"
        Me.cMessageHTML.Size = New System.Drawing.Size(864, 293)
        Me.cMessageHTML.TabIndex = 6
        '
        'cActions
        '
        Me.cActions.Controls.Add(Me.LabelControl5)
        Me.cActions.Controls.Add(Me.cButton_NumberedList)
        Me.cActions.Controls.Add(Me.cButton_Bullets)
        Me.cActions.Controls.Add(Me.LabelControl3)
        Me.cActions.Controls.Add(Me.cButtonLink)
        Me.cActions.Controls.Add(Me.LabelControl2)
        Me.cActions.Controls.Add(Me.LabelControl1)
        Me.cActions.Controls.Add(Me.cComboFontSize)
        Me.cActions.Controls.Add(Me.cComboboxFontName)
        Me.cActions.Controls.Add(Me.cButtonColor)
        Me.cActions.Controls.Add(Me.cButtonAddImage)
        Me.cActions.Controls.Add(Me.cButtonUndeline)
        Me.cActions.Controls.Add(Me.cButtonItalic)
        Me.cActions.Controls.Add(Me.cButtonBold)
        Me.cActions.Dock = System.Windows.Forms.DockStyle.Top
        Me.cActions.Location = New System.Drawing.Point(0, 183)
        Me.cActions.Name = "cActions"
        Me.cActions.Size = New System.Drawing.Size(995, 43)
        Me.cActions.TabIndex = 5
        '
        'LabelControl5
        '
        Me.LabelControl5.Location = New System.Drawing.Point(380, 3)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(50, 13)
        Me.LabelControl5.TabIndex = 30
        Me.LabelControl5.Text = "Paragraph"
        '
        'cButton_NumberedList
        '
        Me.cButton_NumberedList.ImageIndex = 2
        Me.cButton_NumberedList.ImageList = Me.AfImageCollection_Icons
        Me.cButton_NumberedList.Location = New System.Drawing.Point(405, 16)
        Me.cButton_NumberedList.Name = "cButton_NumberedList"
        Me.cButton_NumberedList.Size = New System.Drawing.Size(24, 22)
        Me.cButton_NumberedList.TabIndex = 29
        Me.cButton_NumberedList.TabStop = False
        Me.cButton_NumberedList.ToolTip = "Numbered list"
        '
        'AfImageCollection_Icons
        '
        Me.AfImageCollection_Icons.ImageStream = CType(resources.GetObject("AfImageCollection_Icons.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        '
        'cButton_Bullets
        '
        Me.cButton_Bullets.ImageIndex = 1
        Me.cButton_Bullets.ImageList = Me.AfImageCollection_Icons
        Me.cButton_Bullets.Location = New System.Drawing.Point(378, 16)
        Me.cButton_Bullets.Name = "cButton_Bullets"
        Me.cButton_Bullets.Size = New System.Drawing.Size(24, 22)
        Me.cButton_Bullets.TabIndex = 28
        Me.cButton_Bullets.TabStop = False
        Me.cButton_Bullets.ToolTip = "Bulleted list"
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(456, 2)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(54, 13)
        Me.LabelControl3.TabIndex = 13
        Me.LabelControl3.Text = "Insert Item"
        Me.LabelControl3.Visible = False
        '
        'cButtonLink
        '
        Me.cButtonLink.Enabled = False
        Me.cButtonLink.ImageList = Me.cImageList
        Me.cButtonLink.Location = New System.Drawing.Point(540, 15)
        Me.cButtonLink.Name = "cButtonLink"
        Me.cButtonLink.Size = New System.Drawing.Size(85, 22)
        Me.cButtonLink.TabIndex = 12
        Me.cButtonLink.TabStop = False
        Me.cButtonLink.Text = "Add Link"
        Me.cButtonLink.ToolTip = "Add Link"
        Me.cButtonLink.Visible = False
        '
        'cImageList
        '
        Me.cImageList.ImageStream = CType(resources.GetObject("cImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.cImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.cImageList.Images.SetKeyName(0, "Mail")
        Me.cImageList.Images.SetKeyName(1, "Save")
        Me.cImageList.Images.SetKeyName(2, "Attachment")
        Me.cImageList.Images.SetKeyName(3, "0214.ico")
        Me.cImageList.Images.SetKeyName(4, "678217.png")
        Me.cImageList.Images.SetKeyName(5, "5324331.png")
        Me.cImageList.Images.SetKeyName(6, "3269214.png")
        Me.cImageList.Images.SetKeyName(7, "3207729.png")
        Me.cImageList.Images.SetKeyName(8, "2004802.png")
        Me.cImageList.Images.SetKeyName(9, "2435776.png")
        Me.cImageList.Images.SetKeyName(10, "3037605.png")
        Me.cImageList.Images.SetKeyName(11, "2300358.png")
        Me.cImageList.Images.SetKeyName(12, "2926991.png")
        Me.cImageList.Images.SetKeyName(13, "4649975.png")
        Me.cImageList.Images.SetKeyName(14, "3492050.png")
        Me.cImageList.Images.SetKeyName(15, "1523907.png")
        Me.cImageList.Images.SetKeyName(16, "3386531.png")
        Me.cImageList.Images.SetKeyName(17, "197413.png")
        Me.cImageList.Images.SetKeyName(18, "4309811.png")
        '
        'LabelControl2
        '
        Me.LabelControl2.Location = New System.Drawing.Point(188, 3)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(49, 13)
        Me.LabelControl2.TabIndex = 11
        Me.LabelControl2.Text = "Font Style"
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(11, 4)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(95, 13)
        Me.LabelControl1.TabIndex = 10
        Me.LabelControl1.Text = "Font Name and Size"
        '
        'cComboFontSize
        '
        Me.cComboFontSize.EditValue = "Small"
        Me.cComboFontSize.Location = New System.Drawing.Point(111, 17)
        Me.cComboFontSize.MenuManager = Me.BarManager
        Me.cComboFontSize.Name = "cComboFontSize"
        Me.cComboFontSize.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cComboFontSize.Properties.Items.AddRange(New Object() {"X-Small", "Small", "Normal", "Large", "X-Large"})
        Me.cComboFontSize.Size = New System.Drawing.Size(59, 20)
        Me.cComboFontSize.TabIndex = 9
        Me.cComboFontSize.TabStop = False
        Me.cComboFontSize.ToolTip = "Size"
        '
        'cComboboxFontName
        '
        Me.cComboboxFontName.EditValue = "Arial"
        Me.cComboboxFontName.Location = New System.Drawing.Point(9, 17)
        Me.cComboboxFontName.MenuManager = Me.BarManager
        Me.cComboboxFontName.Name = "cComboboxFontName"
        Me.cComboboxFontName.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cComboboxFontName.Properties.Items.AddRange(New Object() {"Arial", "Arial black", "Comic Sans MS", "Courier New", "Lucida Console", "Tahoma", "Times New Roman", "Trebuchet MS", "Verdana"})
        Me.cComboboxFontName.Size = New System.Drawing.Size(100, 20)
        Me.cComboboxFontName.TabIndex = 8
        Me.cComboboxFontName.TabStop = False
        '
        'cButtonColor
        '
        Me.cButtonColor.ImageIndex = 17
        Me.cButtonColor.ImageList = Me.cImageList
        Me.cButtonColor.Location = New System.Drawing.Point(267, 16)
        Me.cButtonColor.Name = "cButtonColor"
        Me.cButtonColor.Size = New System.Drawing.Size(87, 22)
        ToolTipTitleItem1.Text = "Color"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        Me.cButtonColor.SuperTip = SuperToolTip1
        Me.cButtonColor.TabIndex = 7
        Me.cButtonColor.TabStop = False
        Me.cButtonColor.Text = "Text Color"
        Me.cButtonColor.ToolTip = "Text Color"
        '
        'cButtonAddImage
        '
        Me.cButtonAddImage.ImageIndex = 3
        Me.cButtonAddImage.ImageList = Me.cImageList
        Me.cButtonAddImage.Location = New System.Drawing.Point(453, 15)
        Me.cButtonAddImage.Name = "cButtonAddImage"
        Me.cButtonAddImage.Size = New System.Drawing.Size(85, 22)
        Me.cButtonAddImage.TabIndex = 6
        Me.cButtonAddImage.TabStop = False
        Me.cButtonAddImage.Text = "Add Image"
        Me.cButtonAddImage.ToolTip = "Add Image"
        Me.cButtonAddImage.Visible = False
        '
        'cButtonUndeline
        '
        Me.cButtonUndeline.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline)
        Me.cButtonUndeline.Appearance.Options.UseFont = True
        Me.cButtonUndeline.Location = New System.Drawing.Point(240, 16)
        Me.cButtonUndeline.Name = "cButtonUndeline"
        Me.cButtonUndeline.Size = New System.Drawing.Size(24, 22)
        Me.cButtonUndeline.TabIndex = 4
        Me.cButtonUndeline.TabStop = False
        Me.cButtonUndeline.Text = "U"
        Me.cButtonUndeline.ToolTip = "Underlined"
        '
        'cButtonItalic
        '
        Me.cButtonItalic.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic)
        Me.cButtonItalic.Appearance.Options.UseFont = True
        Me.cButtonItalic.Location = New System.Drawing.Point(213, 16)
        Me.cButtonItalic.Name = "cButtonItalic"
        Me.cButtonItalic.Size = New System.Drawing.Size(24, 22)
        Me.cButtonItalic.TabIndex = 5
        Me.cButtonItalic.TabStop = False
        Me.cButtonItalic.Text = "I"
        Me.cButtonItalic.ToolTip = "Italic"
        '
        'cButtonBold
        '
        Me.cButtonBold.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.cButtonBold.Appearance.Options.UseFont = True
        Me.cButtonBold.Location = New System.Drawing.Point(186, 16)
        Me.cButtonBold.Name = "cButtonBold"
        Me.cButtonBold.Size = New System.Drawing.Size(24, 22)
        Me.cButtonBold.TabIndex = 3
        Me.cButtonBold.TabStop = False
        Me.cButtonBold.Text = "B"
        Me.cButtonBold.ToolTip = "Bold"
        '
        'cTo
        '
        Me.cTo._Caption = "ITo"
        Me.cTo._EnableButtonBar = True
        Me.cTo.Dock = System.Windows.Forms.DockStyle.Top
        Me.cTo.Location = New System.Drawing.Point(0, 95)
        Me.cTo.Name = "cTo"
        Me.cTo.Size = New System.Drawing.Size(995, 22)
        Me.cTo.TabIndex = 2
        '
        'cCc
        '
        Me.cCc._Caption = "ICc"
        Me.cCc._EnableButtonBar = True
        Me.cCc.Dock = System.Windows.Forms.DockStyle.Top
        Me.cCc.Location = New System.Drawing.Point(0, 117)
        Me.cCc.Name = "cCc"
        Me.cCc.Size = New System.Drawing.Size(995, 22)
        Me.cCc.TabIndex = 3
        '
        'cBcc
        '
        Me.cBcc._Caption = "IBcc"
        Me.cBcc._EnableButtonBar = True
        Me.cBcc.Dock = System.Windows.Forms.DockStyle.Top
        Me.cBcc.Location = New System.Drawing.Point(0, 139)
        Me.cBcc.Name = "cBcc"
        Me.cBcc.Size = New System.Drawing.Size(995, 22)
        Me.cBcc.TabIndex = 4
        '
        'cFrom
        '
        Me.cFrom._Caption = "IFrom"
        Me.cFrom.Dock = System.Windows.Forms.DockStyle.Top
        Me.cFrom.Location = New System.Drawing.Point(0, 51)
        Me.cFrom.Name = "cFrom"
        Me.cFrom.Size = New System.Drawing.Size(995, 22)
        Me.cFrom.TabIndex = 0
        '
        'cReplyTo
        '
        Me.cReplyTo._Caption = "IReply-To"
        Me.cReplyTo.Dock = System.Windows.Forms.DockStyle.Top
        Me.cReplyTo.Location = New System.Drawing.Point(0, 73)
        Me.cReplyTo.Name = "cReplyTo"
        Me.cReplyTo.Size = New System.Drawing.Size(995, 22)
        Me.cReplyTo.TabIndex = 1
        '
        'cSubject
        '
        Me.cSubject._Caption = "ISubject"
        Me.cSubject._Value = Nothing
        Me.cSubject.Dock = System.Windows.Forms.DockStyle.Top
        Me.cSubject.Location = New System.Drawing.Point(0, 161)
        Me.cSubject.Name = "cSubject"
        Me.cSubject.Size = New System.Drawing.Size(995, 22)
        Me.cSubject.TabIndex = 5
        '
        'cAttachmentsHolder
        '
        Me.cAttachmentsHolder.ActiveGroup = Me.cAttachmentsGroup1
        Me.cAttachmentsHolder.AllowSelectedLink = True
        Me.cAttachmentsHolder.ContentButtonHint = Nothing
        Me.cAttachmentsHolder.Dock = System.Windows.Forms.DockStyle.Right
        Me.cAttachmentsHolder.Groups.AddRange(New DevExpress.XtraNavBar.NavBarGroup() {Me.cAttachmentsGroup1})
        Me.cAttachmentsHolder.Items.AddRange(New DevExpress.XtraNavBar.NavBarItem() {Me.cAtt1})
        Me.cAttachmentsHolder.LargeImages = Me.clargeImageList
        Me.cAttachmentsHolder.Location = New System.Drawing.Point(864, 226)
        Me.cAttachmentsHolder.Name = "cAttachmentsHolder"
        Me.cAttachmentsHolder.OptionsNavPane.ExpandedWidth = 137
        Me.cAttachmentsHolder.Size = New System.Drawing.Size(131, 293)
        Me.cAttachmentsHolder.TabIndex = 7
        Me.cAttachmentsHolder.Text = "NavBarControl1"
        Me.cAttachmentsHolder.Visible = False
        '
        'cAttachmentsGroup1
        '
        Me.cAttachmentsGroup1.Caption = "Attachments"
        Me.cAttachmentsGroup1.Expanded = True
        Me.cAttachmentsGroup1.GroupCaptionUseImage = DevExpress.XtraNavBar.NavBarImage.Large
        Me.cAttachmentsGroup1.GroupStyle = DevExpress.XtraNavBar.NavBarGroupStyle.LargeIconsList
        Me.cAttachmentsGroup1.ItemLinks.AddRange(New DevExpress.XtraNavBar.NavBarItemLink() {New DevExpress.XtraNavBar.NavBarItemLink(Me.cAtt1)})
        Me.cAttachmentsGroup1.Name = "cAttachmentsGroup1"
        '
        'cAtt1
        '
        Me.cAtt1.Appearance.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.cAtt1.Appearance.Options.UseImage = True
        Me.cAtt1.Caption = "Attachment.txt"
        Me.cAtt1.LargeImageIndex = 0
        Me.cAtt1.Name = "cAtt1"
        '
        'clargeImageList
        '
        Me.clargeImageList.ImageStream = CType(resources.GetObject("clargeImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.clargeImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.clargeImageList.Images.SetKeyName(0, "Attachments")
        '
        'cButton_Send
        '
        Me.cButton_Send.Caption = "Send"
        Me.cButton_Send.Id = 17
        Me.cButton_Send.ImageIndex = 12
        Me.cButton_Send.Name = "cButton_Send"
        Me.cButton_Send.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'cButton_Save
        '
        Me.cButton_Save.Caption = "Save as Draft"
        Me.cButton_Save.Id = 18
        Me.cButton_Save.ImageIndex = 13
        Me.cButton_Save.Name = "cButton_Save"
        Me.cButton_Save.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'cButton_Attachment
        '
        Me.cButton_Attachment.Caption = "Attach File"
        Me.cButton_Attachment.Id = 19
        Me.cButton_Attachment.ImageIndex = 11
        Me.cButton_Attachment.Name = "cButton_Attachment"
        Me.cButton_Attachment.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'cKey_Press_Wacher
        '
        Me.cKey_Press_Wacher.Enabled = True
        Me.cKey_Press_Wacher.Interval = 10
        '
        'cButton_InsertSignature
        '
        Me.cButton_InsertSignature.Caption = "Insert Signature"
        Me.cButton_InsertSignature.Id = 20
        Me.cButton_InsertSignature.ImageIndex = 10
        Me.cButton_InsertSignature.Name = "cButton_InsertSignature"
        Me.cButton_InsertSignature.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'cButton_Reply
        '
        Me.cButton_Reply.Caption = "Reply"
        Me.cButton_Reply.Id = 21
        Me.cButton_Reply.ImageIndex = 6
        Me.cButton_Reply.Name = "cButton_Reply"
        Me.cButton_Reply.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'cButton_ReplyAll
        '
        Me.cButton_ReplyAll.Caption = "Reply All"
        Me.cButton_ReplyAll.Id = 22
        Me.cButton_ReplyAll.ImageIndex = 8
        Me.cButton_ReplyAll.Name = "cButton_ReplyAll"
        Me.cButton_ReplyAll.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'cButton_Forward
        '
        Me.cButton_Forward.Caption = "Forward"
        Me.cButton_Forward.Id = 23
        Me.cButton_Forward.ImageIndex = 9
        Me.cButton_Forward.Name = "cButton_Forward"
        Me.cButton_Forward.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'cButton_Print
        '
        Me.cButton_Print.Caption = "Print"
        Me.cButton_Print.Id = 24
        Me.cButton_Print.ImageIndex = 15
        Me.cButton_Print.Name = "cButton_Print"
        Me.cButton_Print.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'cButton_Delete
        '
        Me.cButton_Delete.Caption = "Delete"
        Me.cButton_Delete.Id = 25
        Me.cButton_Delete.ImageIndex = 16
        Me.cButton_Delete.Name = "cButton_Delete"
        Me.cButton_Delete.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'cButton_Priority
        '
        Me.cButton_Priority.Caption = "Priority"
        Me.cButton_Priority.Id = 27
        Me.cButton_Priority.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.cButton_PriorityHigh), New DevExpress.XtraBars.LinkPersistInfo(Me.cButton_PriorityNormal), New DevExpress.XtraBars.LinkPersistInfo(Me.cButton_PriorityLow)})
        Me.cButton_Priority.Name = "cButton_Priority"
        Me.cButton_Priority.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'cButton_PriorityHigh
        '
        Me.cButton_PriorityHigh.Caption = "High"
        Me.cButton_PriorityHigh.Id = 28
        Me.cButton_PriorityHigh.ImageIndex = 4
        Me.cButton_PriorityHigh.Name = "cButton_PriorityHigh"
        '
        'cButton_PriorityNormal
        '
        Me.cButton_PriorityNormal.Caption = "Normal"
        Me.cButton_PriorityNormal.Id = 29
        Me.cButton_PriorityNormal.ImageIndex = 12
        Me.cButton_PriorityNormal.Name = "cButton_PriorityNormal"
        '
        'cButton_PriorityLow
        '
        Me.cButton_PriorityLow.Caption = "Low"
        Me.cButton_PriorityLow.Id = 30
        Me.cButton_PriorityLow.ImageIndex = 14
        Me.cButton_PriorityLow.Name = "cButton_PriorityLow"
        '
        'cBarItem_EditSignature
        '
        Me.cBarItem_EditSignature.Caption = "Edit Signature"
        Me.cBarItem_EditSignature.Id = 31
        Me.cBarItem_EditSignature.Name = "cBarItem_EditSignature"
        '
        'cButton_ReadReceipt
        '
        Me.cButton_ReadReceipt.Caption = "IReadReceipt"
        Me.cButton_ReadReceipt.Id = 6
        Me.cButton_ReadReceipt.Name = "cButton_ReadReceipt"
        '
        'cButton_Resend
        '
        Me.cButton_Resend.Caption = "Resend"
        Me.cButton_Resend.Id = 6
        Me.cButton_Resend.ImageIndex = 18
        Me.cButton_Resend.Name = "cButton_Resend"
        Me.cButton_Resend.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'MessageWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(995, 519)
        Me.Controls.Add(Me.cMessageHTML)
        Me.Controls.Add(Me.cAttachmentsHolder)
        Me.Controls.Add(Me.cActions)
        Me.Controls.Add(Me.cSubject)
        Me.Controls.Add(Me.cBcc)
        Me.Controls.Add(Me.cCc)
        Me.Controls.Add(Me.cTo)
        Me.Controls.Add(Me.cReplyTo)
        Me.Controls.Add(Me.cFrom)
        Me.Name = "MessageWindow"
        Me.Text = "Velrevan Message"
        Me.Controls.SetChildIndex(Me.barDockControlTop, 0)
        Me.Controls.SetChildIndex(Me.barDockControlBottom, 0)
        Me.Controls.SetChildIndex(Me.barDockControlRight, 0)
        Me.Controls.SetChildIndex(Me.barDockControlLeft, 0)
        Me.Controls.SetChildIndex(Me.cFrom, 0)
        Me.Controls.SetChildIndex(Me.cReplyTo, 0)
        Me.Controls.SetChildIndex(Me.cTo, 0)
        Me.Controls.SetChildIndex(Me.cCc, 0)
        Me.Controls.SetChildIndex(Me.cBcc, 0)
        Me.Controls.SetChildIndex(Me.cSubject, 0)
        Me.Controls.SetChildIndex(Me.cActions, 0)
        Me.Controls.SetChildIndex(Me.cAttachmentsHolder, 0)
        Me.Controls.SetChildIndex(Me.cMessageHTML, 0)
        CType(Me.BarManager, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cActions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cActions.ResumeLayout(False)
        Me.cActions.PerformLayout()
        CType(Me.AfImageCollection_Icons, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cComboFontSize.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cComboboxFontName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cAttachmentsHolder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cBarItem_View As DevExpress.XtraBars.BarSubItem
    Friend WithEvents cVisibleFrom As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents cMessageHTML As System.Windows.Forms.WebBrowser
    Friend WithEvents cActions As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cTo As Address
    Friend WithEvents cCc As Address
    Friend WithEvents cBcc As Address
    Friend WithEvents cFrom As FromAddress
    Friend WithEvents cReplyTo As FromAddress
    Friend WithEvents cVisibleReplyTo As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents cVisibleTo As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents cVisibleCc As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents cVisibleBcc As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents cVisibleSubject As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents cSubject As TextField
    Friend WithEvents cButtonUndeline As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cButtonItalic As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cButtonBold As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cAttachmentsHolder As DevExpress.XtraNavBar.NavBarControl
    Friend WithEvents cAttachmentsGroup1 As DevExpress.XtraNavBar.NavBarGroup
    Friend WithEvents cButton_Send As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cButton_Save As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cAtt1 As DevExpress.XtraNavBar.NavBarItem
    Friend WithEvents cImageList As System.Windows.Forms.ImageList
    Friend WithEvents cButton_Attachment As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents clargeImageList As System.Windows.Forms.ImageList
    Friend WithEvents cFilter_Rezult_Worker As System.ComponentModel.BackgroundWorker
    Friend WithEvents cKey_Press_Wacher As System.Windows.Forms.Timer
    Friend WithEvents cButton_InsertSignature As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cButton_Reply As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cButton_ReplyAll As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cButton_Forward As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cButton_Print As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cButton_Delete As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cButton_Priority As DevExpress.XtraBars.BarSubItem
    Friend WithEvents cButton_PriorityHigh As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cButton_PriorityNormal As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cButton_PriorityLow As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cButtonAddImage As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cButtonColor As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cBarItem_EditSignature As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cButton_ReadReceipt As DevExpress.XtraBars.BarCheckItem
    Friend WithEvents cComboboxFontName As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cComboFontSize As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cButtonLink As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cButton_Resend As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cButton_NumberedList As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cButton_Bullets As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents AfImageCollection_Icons As Braletix.Win.Controls.afImageCollection

End Class
End Namespace
