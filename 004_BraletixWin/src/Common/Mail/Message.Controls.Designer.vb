Namespace Common.Mail
Partial Class Message
    Inherits Braletix.Win.Forms.afForm

    Friend WithEvents cTo As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents cCc As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents cBccLabel As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cBcc As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents cFromlabel As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cFrom As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents cTopPanel As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cSubjectLabel As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cSubject As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents BarButtonItem2 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem3 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem4 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem5 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cImageList As System.Windows.Forms.ImageList
    Friend WithEvents cSend As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cSaveAsDraft As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cAttachFile As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cPrint As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cInsertSignature As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cReply As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cReplyAll As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cForward As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarSubItem1 As DevExpress.XtraBars.BarSubItem
    Friend WithEvents cInsertFile As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cFileFlowPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents cAttachControl As Braletix.Win.Common.Mail.MyLabelControl
    Friend WithEvents BarButtonItem7 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cToButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents RepositoryItemComboBox1 As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents cSenderLabel As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemTextEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemTextEdit3 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents RepositoryItemSenderEmail As DevExpress.XtraEditors.Repository.RepositoryItemComboBox
    Friend WithEvents cSenderEmail As DevExpress.XtraBars.BarEditItem
    Friend WithEvents RepositoryItemLookUpEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
    Friend WithEvents sviw_Mail_GetSenderEmailAddresses As Braletix.Win.Data.afDataObject
    Friend WithEvents cPrintingSystem As DevExpress.XtraPrinting.PrintingSystem
    Friend WithEvents cOpenPerson As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cReadReceiptCbx As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents cDeleteBtn As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cAddressPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cFromBccPanel As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cFromBccLblPnl As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cMessageHTML As Braletix.Win.Controls.afWebBrowser
    Friend WithEvents cTabPanel As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents cTab1 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents cTab2 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents cActions1 As DevExpress.XtraEditors.PanelControl
End Class
End Namespace
