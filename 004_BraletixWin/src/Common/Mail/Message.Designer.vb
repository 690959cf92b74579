Imports DevExpress.XtraEditors.Repository

Namespace Common.Mail
Partial Class Message
    Inherits Braletix.Win.Forms.afForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Message))
        Me.cTo = New DevExpress.XtraEditors.MemoEdit
        Me.cCc = New DevExpress.XtraEditors.MemoEdit
        Me.cBccLabel = New DevExpress.XtraEditors.LabelControl
        Me.cBcc = New DevExpress.XtraEditors.MemoEdit
        Me.cFromlabel = New DevExpress.XtraEditors.LabelControl
        Me.cFrom = New DevExpress.XtraEditors.MemoEdit
        Me.cTopPanel = New DevExpress.XtraEditors.PanelControl
        Me.cAddressPanel = New System.Windows.Forms.TableLayoutPanel
        Me.cSubject = New DevExpress.XtraEditors.MemoEdit
        Me.cFromBccPanel = New DevExpress.XtraEditors.PanelControl
        Me.cFileFlowPanel = New System.Windows.Forms.FlowLayoutPanel
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl
        Me.cReadReceiptCbx = New DevExpress.XtraEditors.CheckEdit
        Me.cToButton = New DevExpress.XtraEditors.SimpleButton
        Me.cImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.cSubjectLabel = New DevExpress.XtraEditors.LabelControl
        Me.cFromBccLblPnl = New DevExpress.XtraEditors.PanelControl
        Me.BarButtonItem2 = New DevExpress.XtraBars.BarButtonItem
        Me.BarButtonItem3 = New DevExpress.XtraBars.BarButtonItem
        Me.BarButtonItem4 = New DevExpress.XtraBars.BarButtonItem
        Me.BarButtonItem5 = New DevExpress.XtraBars.BarButtonItem
        Me.cSend = New DevExpress.XtraBars.BarButtonItem
        Me.cSaveAsDraft = New DevExpress.XtraBars.BarButtonItem
        Me.cAttachFile = New DevExpress.XtraBars.BarButtonItem
        Me.cPrint = New DevExpress.XtraBars.BarButtonItem
        Me.cInsertSignature = New DevExpress.XtraBars.BarButtonItem
        Me.cEditSignature = New DevExpress.XtraBars.BarButtonItem
        Me.cReply = New DevExpress.XtraBars.BarButtonItem
        Me.cReplyAll = New DevExpress.XtraBars.BarButtonItem
        Me.cForward = New DevExpress.XtraBars.BarButtonItem
        Me.BarSubItem1 = New DevExpress.XtraBars.BarSubItem
        Me.cInsertFile = New DevExpress.XtraBars.BarButtonItem
        Me.BarButtonItem7 = New DevExpress.XtraBars.BarButtonItem
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
        Me.RepositoryItemComboBox1 = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
        Me.cSenderLabel = New DevExpress.XtraBars.BarStaticItem
        Me.RepositoryItemTextEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
        Me.RepositoryItemTextEdit3 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
        Me.RepositoryItemSenderEmail = New DevExpress.XtraEditors.Repository.RepositoryItemComboBox
        Me.cSenderEmail = New DevExpress.XtraBars.BarEditItem
        Me.RepositoryItemLookUpEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
        Me.sviw_Mail_GetSenderEmailAddresses = New Braletix.Win.Data.afDataObject(Me.components)
        Me.cPrintingSystem = New DevExpress.XtraPrinting.PrintingSystem(Me.components)
        Me.cOpenPerson = New DevExpress.XtraBars.BarButtonItem
        Me.cDeleteBtn = New DevExpress.XtraBars.BarButtonItem
        Me.cMessageHTML = New Braletix.Win.Controls.afWebBrowser
        Me.cTabPanel = New DevExpress.XtraTab.XtraTabControl
        Me.cTab1 = New DevExpress.XtraTab.XtraTabPage
        Me.cTab2 = New DevExpress.XtraTab.XtraTabPage
        Me.cActions1 = New DevExpress.XtraEditors.PanelControl
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl
        Me.cButton_NumberedList = New DevExpress.XtraEditors.SimpleButton
        Me.AfImageCollection_Icons = New Braletix.Win.Controls.afImageCollection
        Me.cButton_Bullets = New DevExpress.XtraEditors.SimpleButton
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl
        Me.cButtonLink = New DevExpress.XtraEditors.SimpleButton
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl
        Me.cComboFontSize = New DevExpress.XtraEditors.ComboBoxEdit
        Me.cComboboxFontName = New DevExpress.XtraEditors.ComboBoxEdit
        Me.cButtonColor = New DevExpress.XtraEditors.SimpleButton
        Me.cButtonAddImage = New DevExpress.XtraEditors.SimpleButton
        Me.cButtonUndeline = New DevExpress.XtraEditors.SimpleButton
        Me.cButtonItalic = New DevExpress.XtraEditors.SimpleButton
        Me.cButtonBold = New DevExpress.XtraEditors.SimpleButton
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.BarDockControl1 = New DevExpress.XtraBars.BarDockControl
        Me.BarDockControl2 = New DevExpress.XtraBars.BarDockControl
        Me.BarDockControl3 = New DevExpress.XtraBars.BarDockControl
        Me.BarDockControl4 = New DevExpress.XtraBars.BarDockControl
        Me.cPriority = New DevExpress.XtraBars.BarSubItem
        Me.cPriorityHight = New DevExpress.XtraBars.BarButtonItem
        Me.cPriorityNormal = New DevExpress.XtraBars.BarButtonItem
        Me.cPriorityLow = New DevExpress.XtraBars.BarButtonItem
        Me.cResend = New DevExpress.XtraBars.BarButtonItem
        CType(Me.BarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cTo.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cCc.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cBcc.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cFrom.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cTopPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cTopPanel.SuspendLayout()
        Me.cAddressPanel.SuspendLayout()
        CType(Me.cSubject.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cFromBccPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cFromBccPanel.SuspendLayout()
        CType(Me.cReadReceiptCbx.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cFromBccLblPnl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cFromBccLblPnl.SuspendLayout()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemSenderEmail, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemLookUpEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sviw_Mail_GetSenderEmailAddresses, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cPrintingSystem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cTabPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cTabPanel.SuspendLayout()
        Me.cTab1.SuspendLayout()
        CType(Me.cActions1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cActions1.SuspendLayout()
        CType(Me.AfImageCollection_Icons, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cComboFontSize.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cComboboxFontName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'barManager
        '
        Me.BarManager.Images = Me.cImageList
        Me.BarManager.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.cSend, Me.cSaveAsDraft, Me.cAttachFile, Me.cInsertSignature, Me.cReply, Me.cReplyAll, Me.cForward, Me.cPrint, Me.BarButtonItem7, Me.cSenderLabel, Me.cSenderEmail, Me.cEditSignature, Me.cOpenPerson, Me.cDeleteBtn, Me.cPriority, Me.cPriorityHight, Me.cPriorityNormal, Me.cPriorityLow, Me.cResend})
        Me.BarManager.MaxItemId = 33
        Me.BarManager.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemTextEdit1, Me.RepositoryItemComboBox1, Me.RepositoryItemTextEdit2, Me.RepositoryItemTextEdit3, Me.RepositoryItemSenderEmail, Me.RepositoryItemLookUpEdit1})
        '
        'ToolBar
        '
        Me.ToolBar.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.cSend, "", True, True, True, 0, Nothing, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.cSaveAsDraft, CType(DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph, DevExpress.XtraBars.BarItemPaintStyle)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.cAttachFile, CType(DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph, DevExpress.XtraBars.BarItemPaintStyle)), New DevExpress.XtraBars.LinkPersistInfo(Me.cResend), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.cReply, CType(DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph, DevExpress.XtraBars.BarItemPaintStyle)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.cReplyAll, CType(DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph, DevExpress.XtraBars.BarItemPaintStyle)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.cForward, CType(DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph, DevExpress.XtraBars.BarItemPaintStyle)), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.cPrint, CType(DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph, DevExpress.XtraBars.BarItemPaintStyle)), New DevExpress.XtraBars.LinkPersistInfo(Me.cDeleteBtn), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.cSenderLabel, "", True, True, True, 0, Nothing, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.Width, Me.cSenderEmail, "", False, True, True, 139), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.cOpenPerson, CType(DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph, DevExpress.XtraBars.BarItemPaintStyle)), New DevExpress.XtraBars.LinkPersistInfo(Me.cPriority, True), New DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, Me.cInsertSignature, "", True, True, True, 0, Nothing, DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph), New DevExpress.XtraBars.LinkPersistInfo(Me.cEditSignature)})
        Me.ToolBar.OptionsBar.AllowRename = True
        '
        'MainBar
        '
        Me.MainBar.OptionsBar.MultiLine = True
        Me.MainBar.OptionsBar.UseWholeRow = True
        Me.MainBar.Visible = False
        '
        'cTo
        '
        resources.ApplyResources(Me.cTo, "cTo")
        Me.cTo.EnterMoveNextControl = True
        Me.cTo.MinimumSize = New System.Drawing.Size(150, 0)
        Me.cTo.Name = "cTo"
        '
        'cCc
        '
        resources.ApplyResources(Me.cCc, "cCc")
        Me.cAddressPanel.SetColumnSpan(Me.cCc, 2)
        Me.cCc.EnterMoveNextControl = True
        Me.cCc.Name = "cCc"
        Me.cCc.Properties.LinesCount = 1
        Me.cCc.Properties.WordWrap = False
        '
        'cBccLabel
        '
        resources.ApplyResources(Me.cBccLabel, "cBccLabel")
        Me.cBccLabel.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.cBccLabel.Appearance.Options.UseFont = True
        Me.cBccLabel.Name = "cBccLabel"
        '
        'cBcc
        '
        resources.ApplyResources(Me.cBcc, "cBcc")
        Me.cBcc.Name = "cBcc"
        '
        'cFromlabel
        '
        resources.ApplyResources(Me.cFromlabel, "cFromlabel")
        Me.cFromlabel.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.cFromlabel.Appearance.Options.UseFont = True
        Me.cFromlabel.Name = "cFromlabel"
        '
        'cFrom
        '
        resources.ApplyResources(Me.cFrom, "cFrom")
        Me.cFrom.EnterMoveNextControl = True
        Me.cFrom.Name = "cFrom"
        Me.cFrom.Properties.LinesCount = 1
        Me.cFrom.Properties.WordWrap = False
        '
        'cTopPanel
        '
        Me.cTopPanel.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.cTopPanel.Controls.Add(Me.cAddressPanel)
        resources.ApplyResources(Me.cTopPanel, "cTopPanel")
        Me.cTopPanel.Name = "cTopPanel"
        '
        'cAddressPanel
        '
        resources.ApplyResources(Me.cAddressPanel, "cAddressPanel")
        Me.cAddressPanel.Controls.Add(Me.cSubject, 1, 3)
        Me.cAddressPanel.Controls.Add(Me.cFromBccPanel, 1, 2)
        Me.cAddressPanel.Controls.Add(Me.cFileFlowPanel, 1, 4)
        Me.cAddressPanel.Controls.Add(Me.LabelControl1, 0, 1)
        Me.cAddressPanel.Controls.Add(Me.cTo, 1, 0)
        Me.cAddressPanel.Controls.Add(Me.cReadReceiptCbx, 2, 0)
        Me.cAddressPanel.Controls.Add(Me.cToButton, 0, 0)
        Me.cAddressPanel.Controls.Add(Me.cCc, 1, 1)
        Me.cAddressPanel.Controls.Add(Me.cSubjectLabel, 0, 3)
        Me.cAddressPanel.Controls.Add(Me.cFromBccLblPnl, 0, 2)
        Me.cAddressPanel.Name = "cAddressPanel"
        '
        'cSubject
        '
        resources.ApplyResources(Me.cSubject, "cSubject")
        Me.cAddressPanel.SetColumnSpan(Me.cSubject, 2)
        Me.cSubject.EnterMoveNextControl = True
        Me.cSubject.Name = "cSubject"
        Me.cSubject.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.cSubject.Properties.Appearance.Options.UseFont = True
        Me.cSubject.Properties.LinesCount = 1
        Me.cSubject.Properties.WordWrap = False
        '
        'cFromBccPanel
        '
        resources.ApplyResources(Me.cFromBccPanel, "cFromBccPanel")
        Me.cFromBccPanel.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.cAddressPanel.SetColumnSpan(Me.cFromBccPanel, 2)
        Me.cFromBccPanel.Controls.Add(Me.cFrom)
        Me.cFromBccPanel.Controls.Add(Me.cBcc)
        Me.cFromBccPanel.Name = "cFromBccPanel"
        '
        'cFileFlowPanel
        '
        resources.ApplyResources(Me.cFileFlowPanel, "cFileFlowPanel")
        Me.cFileFlowPanel.BackColor = System.Drawing.Color.White
        Me.cFileFlowPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cAddressPanel.SetColumnSpan(Me.cFileFlowPanel, 2)
        Me.cFileFlowPanel.Name = "cFileFlowPanel"
        '
        'LabelControl1
        '
        resources.ApplyResources(Me.LabelControl1, "LabelControl1")
        Me.LabelControl1.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LabelControl1.Appearance.Options.UseFont = True
        Me.LabelControl1.Name = "LabelControl1"
        '
        'cReadReceiptCbx
        '
        resources.ApplyResources(Me.cReadReceiptCbx, "cReadReceiptCbx")
        Me.cReadReceiptCbx.Name = "cReadReceiptCbx"
        Me.cReadReceiptCbx.Properties.AutoWidth = True
        Me.cReadReceiptCbx.Properties.Caption = resources.GetString("cReadReceiptCbx.Properties.Caption")
        '
        'cToButton
        '
        resources.ApplyResources(Me.cToButton, "cToButton")
        Me.cToButton.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.cToButton.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.cToButton.Appearance.Options.UseBackColor = True
        Me.cToButton.Appearance.Options.UseFont = True
        Me.cToButton.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.cToButton.ImageIndex = 23
        Me.cToButton.ImageList = Me.cImageList
        Me.cToButton.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.UltraFlat
        Me.cToButton.Name = "cToButton"
        '
        'cImageList
        '
        Me.cImageList.ImageStream = CType(resources.GetObject("cImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.cImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.cImageList.Images.SetKeyName(0, "Folder")
        Me.cImageList.Images.SetKeyName(1, "Archive")
        Me.cImageList.Images.SetKeyName(2, "SentItems")
        Me.cImageList.Images.SetKeyName(3, "MailMessage")
        Me.cImageList.Images.SetKeyName(4, "Inbox")
        Me.cImageList.Images.SetKeyName(5, "ReadMail")
        Me.cImageList.Images.SetKeyName(6, "CopyFolder")
        Me.cImageList.Images.SetKeyName(7, "DeleteRecord")
        Me.cImageList.Images.SetKeyName(8, "DeleteDocument")
        Me.cImageList.Images.SetKeyName(9, "Drafts")
        Me.cImageList.Images.SetKeyName(10, "Recycle")
        Me.cImageList.Images.SetKeyName(11, "MarkAsUnread")
        Me.cImageList.Images.SetKeyName(12, "Reply")
        Me.cImageList.Images.SetKeyName(13, "ReplyAll")
        Me.cImageList.Images.SetKeyName(14, "Contact")
        Me.cImageList.Images.SetKeyName(15, "NewMessage")
        Me.cImageList.Images.SetKeyName(16, "FollowUp")
        Me.cImageList.Images.SetKeyName(17, "Forward")
        Me.cImageList.Images.SetKeyName(18, "Web")
        Me.cImageList.Images.SetKeyName(19, "Public")
        Me.cImageList.Images.SetKeyName(20, "SharedFolders")
        Me.cImageList.Images.SetKeyName(21, "SharedBy")
        Me.cImageList.Images.SetKeyName(22, "AttachFile")
        Me.cImageList.Images.SetKeyName(23, "0041.ico")
        Me.cImageList.Images.SetKeyName(24, "FilePrint")
        Me.cImageList.Images.SetKeyName(25, "Send")
        Me.cImageList.Images.SetKeyName(26, "Signature")
        Me.cImageList.Images.SetKeyName(27, "SaveDraft")
        Me.cImageList.Images.SetKeyName(28, "Urgent")
        Me.cImageList.Images.SetKeyName(29, "UrgentMail")
        Me.cImageList.Images.SetKeyName(30, "NormalMail")
        Me.cImageList.Images.SetKeyName(31, "PriorityHight")
        Me.cImageList.Images.SetKeyName(32, "PriorityLow")
        Me.cImageList.Images.SetKeyName(33, "PriorityNormal")
        Me.cImageList.Images.SetKeyName(34, "Resend")
        '
        'cSubjectLabel
        '
        resources.ApplyResources(Me.cSubjectLabel, "cSubjectLabel")
        Me.cSubjectLabel.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.cSubjectLabel.Appearance.Options.UseFont = True
        Me.cSubjectLabel.Name = "cSubjectLabel"
        '
        'cFromBccLblPnl
        '
        resources.ApplyResources(Me.cFromBccLblPnl, "cFromBccLblPnl")
        Me.cFromBccLblPnl.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.cFromBccLblPnl.Controls.Add(Me.cFromlabel)
        Me.cFromBccLblPnl.Controls.Add(Me.cBccLabel)
        Me.cFromBccLblPnl.Name = "cFromBccLblPnl"
        '
        'BarButtonItem2
        '
        resources.ApplyResources(Me.BarButtonItem2, "BarButtonItem2")
        Me.BarButtonItem2.Id = 3
        Me.BarButtonItem2.Name = "BarButtonItem2"
        '
        'BarButtonItem3
        '
        resources.ApplyResources(Me.BarButtonItem3, "BarButtonItem3")
        Me.BarButtonItem3.Id = 4
        Me.BarButtonItem3.Name = "BarButtonItem3"
        '
        'BarButtonItem4
        '
        resources.ApplyResources(Me.BarButtonItem4, "BarButtonItem4")
        Me.BarButtonItem4.Id = 6
        Me.BarButtonItem4.Name = "BarButtonItem4"
        '
        'BarButtonItem5
        '
        resources.ApplyResources(Me.BarButtonItem5, "BarButtonItem5")
        Me.BarButtonItem5.Id = 7
        Me.BarButtonItem5.Name = "BarButtonItem5"
        '
        'cSend
        '
        resources.ApplyResources(Me.cSend, "cSend")
        Me.cSend.Id = 1
        Me.cSend.ImageIndex = 25
        Me.cSend.ItemShortcut = New DevExpress.XtraBars.BarShortcut(CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                        Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys))
        Me.cSend.Name = "cSend"
        '
        'cSaveAsDraft
        '
        resources.ApplyResources(Me.cSaveAsDraft, "cSaveAsDraft")
        Me.cSaveAsDraft.Id = 2
        Me.cSaveAsDraft.ImageIndex = 1
        Me.cSaveAsDraft.ItemShortcut = New DevExpress.XtraBars.BarShortcut(CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys))
        Me.cSaveAsDraft.Name = "cSaveAsDraft"
        '
        'cAttachFile
        '
        resources.ApplyResources(Me.cAttachFile, "cAttachFile")
        Me.cAttachFile.Id = 3
        Me.cAttachFile.ImageIndex = 22
        Me.cAttachFile.Name = "cAttachFile"
        '
        'cPrint
        '
        resources.ApplyResources(Me.cPrint, "cPrint")
        Me.cPrint.Id = 4
        Me.cPrint.ImageIndex = 24
        Me.cPrint.Name = "cPrint"
        '
        'cInsertSignature
        '
        resources.ApplyResources(Me.cInsertSignature, "cInsertSignature")
        Me.cInsertSignature.Id = 5
        Me.cInsertSignature.ImageIndex = 26
        Me.cInsertSignature.Name = "cInsertSignature"
        '
        'cEditSignature
        '
        resources.ApplyResources(Me.cEditSignature, "cEditSignature")
        Me.cEditSignature.Id = 32
        Me.cEditSignature.ImageIndex = 26
        Me.cEditSignature.Name = "cEditSignature"
        Me.cEditSignature.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'cReply
        '
        resources.ApplyResources(Me.cReply, "cReply")
        Me.cReply.Id = 6
        Me.cReply.ImageIndex = 12
        Me.cReply.Name = "cReply"
        '
        'cReplyAll
        '
        resources.ApplyResources(Me.cReplyAll, "cReplyAll")
        Me.cReplyAll.Id = 7
        Me.cReplyAll.ImageIndex = 13
        Me.cReplyAll.Name = "cReplyAll"
        '
        'cForward
        '
        resources.ApplyResources(Me.cForward, "cForward")
        Me.cForward.Id = 8
        Me.cForward.ImageIndex = 17
        Me.cForward.Name = "cForward"
        '
        'BarSubItem1
        '
        resources.ApplyResources(Me.BarSubItem1, "BarSubItem1")
        Me.BarSubItem1.Id = 11
        Me.BarSubItem1.Name = "BarSubItem1"
        '
        'cInsertFile
        '
        resources.ApplyResources(Me.cInsertFile, "cInsertFile")
        Me.cInsertFile.Id = 16
        Me.cInsertFile.Name = "cInsertFile"
        '
        'BarButtonItem7
        '
        resources.ApplyResources(Me.BarButtonItem7, "BarButtonItem7")
        Me.BarButtonItem7.Id = 6
        Me.BarButtonItem7.Name = "BarButtonItem7"
        '
        'RepositoryItemTextEdit1
        '
        resources.ApplyResources(Me.RepositoryItemTextEdit1, "RepositoryItemTextEdit1")
        Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        '
        'RepositoryItemComboBox1
        '
        resources.ApplyResources(Me.RepositoryItemComboBox1, "RepositoryItemComboBox1")
        Me.RepositoryItemComboBox1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("RepositoryItemComboBox1.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.RepositoryItemComboBox1.Name = "RepositoryItemComboBox1"
        '
        'cSenderLabel
        '
        Me.cSenderLabel.Border = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        resources.ApplyResources(Me.cSenderLabel, "cSenderLabel")
        Me.cSenderLabel.Id = 9
        Me.cSenderLabel.Name = "cSenderLabel"
        Me.cSenderLabel.TextAlignment = System.Drawing.StringAlignment.Near
        '
        'RepositoryItemTextEdit2
        '
        resources.ApplyResources(Me.RepositoryItemTextEdit2, "RepositoryItemTextEdit2")
        Me.RepositoryItemTextEdit2.Name = "RepositoryItemTextEdit2"
        '
        'RepositoryItemTextEdit3
        '
        resources.ApplyResources(Me.RepositoryItemTextEdit3, "RepositoryItemTextEdit3")
        Me.RepositoryItemTextEdit3.Name = "RepositoryItemTextEdit3"
        '
        'RepositoryItemSenderEmail
        '
        resources.ApplyResources(Me.RepositoryItemSenderEmail, "RepositoryItemSenderEmail")
        Me.RepositoryItemSenderEmail.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("RepositoryItemSenderEmail.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.RepositoryItemSenderEmail.Name = "RepositoryItemSenderEmail"
        '
        'cSenderEmail
        '
        resources.ApplyResources(Me.cSenderEmail, "cSenderEmail")
        Me.cSenderEmail.Edit = Me.RepositoryItemLookUpEdit1
        Me.cSenderEmail.Id = 13
        Me.cSenderEmail.Name = "cSenderEmail"
        '
        'RepositoryItemLookUpEdit1
        '
        resources.ApplyResources(Me.RepositoryItemLookUpEdit1, "RepositoryItemLookUpEdit1")
        Me.RepositoryItemLookUpEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("RepositoryItemLookUpEdit1.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.RepositoryItemLookUpEdit1.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo(resources.GetString("RepositoryItemLookUpEdit1.Columns"), CType(resources.GetObject("RepositoryItemLookUpEdit1.Columns1"), Integer), resources.GetString("RepositoryItemLookUpEdit1.Columns2")), New DevExpress.XtraEditors.Controls.LookUpColumnInfo(resources.GetString("RepositoryItemLookUpEdit1.Columns3"), CType(resources.GetObject("RepositoryItemLookUpEdit1.Columns4"), Integer), resources.GetString("RepositoryItemLookUpEdit1.Columns5"))})
        Me.RepositoryItemLookUpEdit1.DataSource = Me.sviw_Mail_GetSenderEmailAddresses
        Me.RepositoryItemLookUpEdit1.DisplayMember = "SenderEmail"
        Me.RepositoryItemLookUpEdit1.DropDownRows = 4
        Me.RepositoryItemLookUpEdit1.Name = "RepositoryItemLookUpEdit1"
        Me.RepositoryItemLookUpEdit1.PopupFormMinSize = New System.Drawing.Size(350, 50)
        Me.RepositoryItemLookUpEdit1.ValueMember = "SenderEmail"
        '
        'sviw_Mail_GetSenderEmailAddresses
        '
        Me.sviw_Mail_GetSenderEmailAddresses.DomainChanged = False
        Me.sviw_Mail_GetSenderEmailAddresses.FilterCriteria = Nothing
        Me.sviw_Mail_GetSenderEmailAddresses.IgnoreIListServerRequests = False
        Me.sviw_Mail_GetSenderEmailAddresses.IsDataNavigatorFilter = False
        Me.sviw_Mail_GetSenderEmailAddresses.IsGridFilter = False
        Me.sviw_Mail_GetSenderEmailAddresses.LinkFields = New Braletix.Win.Data.Utils.MasterChild(-1) {}
        Me.sviw_Mail_GetSenderEmailAddresses.MasterDataSource = Nothing
        Me.sviw_Mail_GetSenderEmailAddresses.Parent = Me
        Me.sviw_Mail_GetSenderEmailAddresses.RecordSource.DisableAutoLoad = False
        Me.sviw_Mail_GetSenderEmailAddresses.RecordSource.DistinctRows = False
        Me.sviw_Mail_GetSenderEmailAddresses.RecordSource.FilterString = ""
        Me.sviw_Mail_GetSenderEmailAddresses.RecordSource.IgnoreDesignTimeMaxRecords = False
        Me.sviw_Mail_GetSenderEmailAddresses.RecordSource.InitMode = False
        Me.sviw_Mail_GetSenderEmailAddresses.RecordSource.MasterChildCriteria = CType(resources.GetObject("resource.MasterChildCriteria"), System.Collections.Generic.List(Of System.Collections.Generic.KeyValuePair(Of String, Object)))
        Me.sviw_Mail_GetSenderEmailAddresses.RecordSource.MaxRecords = 0
        Me.sviw_Mail_GetSenderEmailAddresses.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Mail_GetSenderEmailAddresses.RecordSource.SelectColumns.Add(CType(resources.GetObject("resource.SelectColumns1"), Braletix.Common.Data.Columns.afSelectColumn))
        Me.sviw_Mail_GetSenderEmailAddresses.RecordSource.UniqueTable = "sviw_Mail_GetSenderEmailAddresses"
        Me.sviw_Mail_GetSenderEmailAddresses.RecordSource.ViewName = "sviw_Mail_GetSenderEmailAddresses"
        Me.sviw_Mail_GetSenderEmailAddresses.RecordSource.WhereClause = ""
        Me.sviw_Mail_GetSenderEmailAddresses.RecordSourceXML = resources.GetString("sviw_Mail_GetSenderEmailAddresses.RecordSourceXML")
        Me.sviw_Mail_GetSenderEmailAddresses.TabPage = Nothing
        '
        'cOpenPerson
        '
        resources.ApplyResources(Me.cOpenPerson, "cOpenPerson")
        Me.cOpenPerson.Id = 17
        Me.cOpenPerson.ImageIndex = 21
        Me.cOpenPerson.Name = "cOpenPerson"
        '
        'cDeleteBtn
        '
        resources.ApplyResources(Me.cDeleteBtn, "cDeleteBtn")
        Me.cDeleteBtn.Id = 18
        Me.cDeleteBtn.ImageIndex = 8
        Me.cDeleteBtn.Name = "cDeleteBtn"
        Me.cDeleteBtn.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'cMessageHTML
        '
        resources.ApplyResources(Me.cMessageHTML, "cMessageHTML")
        Me.cMessageHTML.DomainIndependant = False
        Me.cMessageHTML.MinimumSize = New System.Drawing.Size(20, 20)
        Me.cMessageHTML.Name = "cMessageHTML"
        '
        'cTabPanel
        '
        resources.ApplyResources(Me.cTabPanel, "cTabPanel")
        Me.cTabPanel.Name = "cTabPanel"
        Me.cTabPanel.SelectedTabPage = Me.cTab1
        Me.cTabPanel.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.cTab1, Me.cTab2})
        '
        'cTab1
        '
        Me.cTab1.Controls.Add(Me.cMessageHTML)
        Me.cTab1.Name = "cTab1"
        resources.ApplyResources(Me.cTab1, "cTab1")
        '
        'cTab2
        '
        Me.cTab2.Name = "cTab2"
        resources.ApplyResources(Me.cTab2, "cTab2")
        '
        'cActions1
        '
        Me.cActions1.Controls.Add(Me.LabelControl5)
        Me.cActions1.Controls.Add(Me.cButton_NumberedList)
        Me.cActions1.Controls.Add(Me.cButton_Bullets)
        Me.cActions1.Controls.Add(Me.LabelControl3)
        Me.cActions1.Controls.Add(Me.cButtonLink)
        Me.cActions1.Controls.Add(Me.LabelControl2)
        Me.cActions1.Controls.Add(Me.LabelControl4)
        Me.cActions1.Controls.Add(Me.cComboFontSize)
        Me.cActions1.Controls.Add(Me.cComboboxFontName)
        Me.cActions1.Controls.Add(Me.cButtonColor)
        Me.cActions1.Controls.Add(Me.cButtonAddImage)
        Me.cActions1.Controls.Add(Me.cButtonUndeline)
        Me.cActions1.Controls.Add(Me.cButtonItalic)
        Me.cActions1.Controls.Add(Me.cButtonBold)
        resources.ApplyResources(Me.cActions1, "cActions1")
        Me.cActions1.Name = "cActions1"
        '
        'LabelControl5
        '
        resources.ApplyResources(Me.LabelControl5, "LabelControl5")
        Me.LabelControl5.Name = "LabelControl5"
        '
        'cButton_NumberedList
        '
        Me.cButton_NumberedList.ImageIndex = 2
        Me.cButton_NumberedList.ImageList = Me.AfImageCollection_Icons
        resources.ApplyResources(Me.cButton_NumberedList, "cButton_NumberedList")
        Me.cButton_NumberedList.Name = "cButton_NumberedList"
        Me.cButton_NumberedList.TabStop = False
        '
        'AfImageCollection_Icons
        '
        Me.AfImageCollection_Icons.ImageStream = CType(resources.GetObject("AfImageCollection_Icons.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        '
        'cButton_Bullets
        '
        Me.cButton_Bullets.ImageIndex = 1
        Me.cButton_Bullets.ImageList = Me.AfImageCollection_Icons
        resources.ApplyResources(Me.cButton_Bullets, "cButton_Bullets")
        Me.cButton_Bullets.Name = "cButton_Bullets"
        Me.cButton_Bullets.TabStop = False
        '
        'LabelControl3
        '
        resources.ApplyResources(Me.LabelControl3, "LabelControl3")
        Me.LabelControl3.Name = "LabelControl3"
        '
        'cButtonLink
        '
        resources.ApplyResources(Me.cButtonLink, "cButtonLink")
        Me.cButtonLink.ImageList = Me.cImageList
        Me.cButtonLink.Name = "cButtonLink"
        Me.cButtonLink.TabStop = False
        '
        'LabelControl2
        '
        resources.ApplyResources(Me.LabelControl2, "LabelControl2")
        Me.LabelControl2.Name = "LabelControl2"
        '
        'LabelControl4
        '
        resources.ApplyResources(Me.LabelControl4, "LabelControl4")
        Me.LabelControl4.Name = "LabelControl4"
        '
        'cComboFontSize
        '
        resources.ApplyResources(Me.cComboFontSize, "cComboFontSize")
        Me.cComboFontSize.MenuManager = Me.BarManager
        Me.cComboFontSize.Name = "cComboFontSize"
        Me.cComboFontSize.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("cComboFontSize.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.cComboFontSize.Properties.Items.AddRange(New Object() {resources.GetString("cComboFontSize.Properties.Items"), resources.GetString("cComboFontSize.Properties.Items1"), resources.GetString("cComboFontSize.Properties.Items2"), resources.GetString("cComboFontSize.Properties.Items3"), resources.GetString("cComboFontSize.Properties.Items4")})
        Me.cComboFontSize.TabStop = False
        '
        'cComboboxFontName
        '
        resources.ApplyResources(Me.cComboboxFontName, "cComboboxFontName")
        Me.cComboboxFontName.MenuManager = Me.BarManager
        Me.cComboboxFontName.Name = "cComboboxFontName"
        Me.cComboboxFontName.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("cComboboxFontName.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.cComboboxFontName.Properties.Items.AddRange(New Object() {resources.GetString("cComboboxFontName.Properties.Items"), resources.GetString("cComboboxFontName.Properties.Items1"), resources.GetString("cComboboxFontName.Properties.Items2"), resources.GetString("cComboboxFontName.Properties.Items3"), resources.GetString("cComboboxFontName.Properties.Items4"), resources.GetString("cComboboxFontName.Properties.Items5"), resources.GetString("cComboboxFontName.Properties.Items6"), resources.GetString("cComboboxFontName.Properties.Items7"), resources.GetString("cComboboxFontName.Properties.Items8")})
        Me.cComboboxFontName.TabStop = False
        '
        'cButtonColor
        '
        Me.cButtonColor.ImageIndex = 0
        Me.cButtonColor.ImageList = Me.AfImageCollection_Icons
        resources.ApplyResources(Me.cButtonColor, "cButtonColor")
        Me.cButtonColor.Name = "cButtonColor"
        Me.cButtonColor.TabStop = False
        '
        'cButtonAddImage
        '
        Me.cButtonAddImage.ImageIndex = 3
        Me.cButtonAddImage.ImageList = Me.cImageList
        resources.ApplyResources(Me.cButtonAddImage, "cButtonAddImage")
        Me.cButtonAddImage.Name = "cButtonAddImage"
        Me.cButtonAddImage.TabStop = False
        '
        'cButtonUndeline
        '
        Me.cButtonUndeline.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline)
        Me.cButtonUndeline.Appearance.Options.UseFont = True
        resources.ApplyResources(Me.cButtonUndeline, "cButtonUndeline")
        Me.cButtonUndeline.Name = "cButtonUndeline"
        Me.cButtonUndeline.TabStop = False
        '
        'cButtonItalic
        '
        Me.cButtonItalic.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic)
        Me.cButtonItalic.Appearance.Options.UseFont = True
        resources.ApplyResources(Me.cButtonItalic, "cButtonItalic")
        Me.cButtonItalic.Name = "cButtonItalic"
        Me.cButtonItalic.TabStop = False
        '
        'cButtonBold
        '
        Me.cButtonBold.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.cButtonBold.Appearance.Options.UseFont = True
        resources.ApplyResources(Me.cButtonBold, "cButtonBold")
        Me.cButtonBold.Name = "cButtonBold"
        Me.cButtonBold.TabStop = False
        '
        'BarManager1
        '
        Me.BarManager1.DockControls.Add(Me.BarDockControl1)
        Me.BarManager1.DockControls.Add(Me.BarDockControl2)
        Me.BarManager1.DockControls.Add(Me.BarDockControl3)
        Me.BarManager1.DockControls.Add(Me.BarDockControl4)
        Me.BarManager1.Form = Me
        Me.BarManager1.MaxItemId = 1
        '
        'cPriority
        '
        resources.ApplyResources(Me.cPriority, "cPriority")
        Me.cPriority.Id = 23
        Me.cPriority.ImageIndex = 33
        Me.cPriority.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.cPriorityHight), New DevExpress.XtraBars.LinkPersistInfo(Me.cPriorityNormal), New DevExpress.XtraBars.LinkPersistInfo(Me.cPriorityLow)})
        Me.cPriority.Name = "cPriority"
        Me.cPriority.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'cPriorityHight
        '
        resources.ApplyResources(Me.cPriorityHight, "cPriorityHight")
        Me.cPriorityHight.Id = 25
        Me.cPriorityHight.ImageIndex = 31
        Me.cPriorityHight.Name = "cPriorityHight"
        '
        'cPriorityNormal
        '
        resources.ApplyResources(Me.cPriorityNormal, "cPriorityNormal")
        Me.cPriorityNormal.Id = 26
        Me.cPriorityNormal.ImageIndex = 33
        Me.cPriorityNormal.Name = "cPriorityNormal"
        '
        'cPriorityLow
        '
        resources.ApplyResources(Me.cPriorityLow, "cPriorityLow")
        Me.cPriorityLow.Id = 27
        Me.cPriorityLow.ImageIndex = 32
        Me.cPriorityLow.Name = "cPriorityLow"
        '
        'cResend
        '
        resources.ApplyResources(Me.cResend, "cResend")
        Me.cResend.Id = 30
        Me.cResend.ImageIndex = 34
        Me.cResend.Name = "cResend"
        Me.cResend.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.CaptionGlyph
        '
        'Message
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cTabPanel)
        Me.Controls.Add(Me.cActions1)
        Me.Controls.Add(Me.cTopPanel)
        Me.Controls.Add(Me.BarDockControl3)
        Me.Controls.Add(Me.BarDockControl4)
        Me.Controls.Add(Me.BarDockControl2)
        Me.Controls.Add(Me.BarDockControl1)
        Me.Name = "Message"
        Me.Controls.SetChildIndex(Me.BarDockControl1, 0)
        Me.Controls.SetChildIndex(Me.BarDockControl2, 0)
        Me.Controls.SetChildIndex(Me.BarDockControl4, 0)
        Me.Controls.SetChildIndex(Me.BarDockControl3, 0)
        Me.Controls.SetChildIndex(Me.barDockControlTop, 0)
        Me.Controls.SetChildIndex(Me.barDockControlBottom, 0)
        Me.Controls.SetChildIndex(Me.barDockControlRight, 0)
        Me.Controls.SetChildIndex(Me.barDockControlLeft, 0)
        Me.Controls.SetChildIndex(Me.cTopPanel, 0)
        Me.Controls.SetChildIndex(Me.cActions1, 0)
        Me.Controls.SetChildIndex(Me.cTabPanel, 0)
        CType(Me.BarManager, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cTo.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cCc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cBcc.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cFrom.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cTopPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cTopPanel.ResumeLayout(False)
        Me.cAddressPanel.ResumeLayout(False)
        Me.cAddressPanel.PerformLayout()
        CType(Me.cSubject.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cFromBccPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cFromBccPanel.ResumeLayout(False)
        CType(Me.cReadReceiptCbx.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cFromBccLblPnl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cFromBccLblPnl.ResumeLayout(False)
        Me.cFromBccLblPnl.PerformLayout()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemComboBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemSenderEmail, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemLookUpEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sviw_Mail_GetSenderEmailAddresses, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cPrintingSystem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cTabPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cTabPanel.ResumeLayout(False)
        Me.cTab1.ResumeLayout(False)
        CType(Me.cActions1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cActions1.ResumeLayout(False)
        Me.cActions1.PerformLayout()
        CType(Me.AfImageCollection_Icons, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cComboFontSize.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cComboboxFontName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
