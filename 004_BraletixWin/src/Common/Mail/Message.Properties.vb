#Region " Imports "

Imports System
Imports System.IO.Path
Imports System.Windows.Forms

Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars

Imports Braletix.Common
Imports Braletix.Common.Data
Imports Braletix.Win.Controls
Imports Braletix.Common.Mail


#End Region

Namespace Common.Mail
Partial Public Class Message
    Inherits Braletix.Win.Forms.afForm

    Private gValidate_Window_ID As String = "cValdiate_Window"
    Private gAllFilesAdded As Boolean = False

    Private _MessageInfo As New MessageInfo
    Private gShowSaveToDraft As Boolean = True
    Private gFilePanelAdded As Boolean = False
    Private gDraft As Boolean = False
    Private gShowReadReceipt As Boolean = True

#Region " Properties "
    Public Property ShowSaveToDraftMessage() As Boolean
        Get
            Return gShowSaveToDraft
        End Get
        Set(ByVal value As Boolean)
            gShowSaveToDraft = value
        End Set
    End Property

    ''' <summary>
    ''' The Html that makes up the body of the message
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Body() As String
        Get
            ' The body is held as HTML text. InsertSignature appends to this same field.
            Return gMessageHTML
        End Get
        Set(ByVal Value As String)
            gMessageHTML = Value
        End Set
    End Property
    ''' <summary>
    ''' The Html that makes up the body of the message
    ''' </summary>
    ''' <remarks></remarks>
    <Obsolete("Use Body instead.")> _
    Public Property InsertHTML() As String
        Get
            ' Kept apart from Body, so setting one does not change the other.
            Return gInsertHTML
        End Get
        Set(ByVal Value As String)
            gInsertHTML = Value
        End Set
    End Property


    ''' <summary>
    ''' Collection of Name E-mail object. 
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Recipients() As NameEmailCollection
        Get
            ' The getter never returns Nothing. Assigning Nothing through the setter makes the
            ' next read create a new, empty collection.
            If gRecipientsCollection Is Nothing Then
                gRecipientsCollection = New NameEmailCollection
            End If
            Return gRecipientsCollection
        End Get
        Set(ByVal Value As NameEmailCollection)
            gRecipientsCollection = Value
        End Set
    End Property

    ''' <summary>
    ''' The collection of attachments to attach to the message
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Attachments() As AttachmentCollection
        Get
            ' Created on first read like Recipients, so callers can add attachments without
            ' creating the collection first.
            If gAttachments Is Nothing Then
                gAttachments = New AttachmentCollection
            End If
            Return gAttachments
        End Get
        Set(ByVal Value As AttachmentCollection)
            gAttachments = Value
        End Set
    End Property

    ''' <summary>
    ''' The subject of the message
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Subject() As String
        Get
            Return gSubject
        End Get
        Set(ByVal Value As String)
            gSubject = Value
        End Set
    End Property

    ''' <summary>
    ''' referance to the message, used for storing drafts.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property MessageRef() As String
        Get
            Return gMessageRef
        End Get
        Set(ByVal Value As String)
            gMessageRef = Value
        End Set
    End Property

    ''' <summary>
    ''' If True then automattically includes the current users signature
    ''' </summary>
    ''' <remarks></remarks>
    <Obsolete("Use InsertSignature method instead")> _
    Public Property IncludeSignature() As Boolean
        Get
            Return gIncludeSignature
        End Get
        Set(ByVal Value As Boolean)
            gIncludeSignature = Value
        End Set
    End Property

    ''' <summary>
    ''' Determines if the user is given the chance to set Read Receipt Properties
    ''' </summary>
    ''' <value>True/False</value>
    ''' <returns>True/False</returns>
    ''' <remarks>Defaults to True</remarks>
    Public Property Show_ReadReceipt() As Boolean
        Get
            ' Reports the requested value held in a separate field, so it does not depend on
            ' whether the form is currently shown.
            Return gShowReadReceipt
        End Get
        Set(ByVal Value As Boolean)
            gShowReadReceipt = Value
            cReadReceiptCbx.Visible = Value

            ' A visible read-receipt box takes the second column of the address panel, so cTo
            ' narrows to one column. Hiding it lets cTo span both.
            If Value Then
                cAddressPanel.SetColumnSpan(cTo, 1)
            Else
                cAddressPanel.SetColumnSpan(cTo, 2)
            End If

        End Set
    End Property

    ''' <summary>
    ''' If True then the user can save the message as a draft
    ''' </summary>
    ''' <value>Visible/Never/Automatic</value>
    ''' <returns>Visible/Never/Automatic</returns>
    ''' <remarks>The property exposes three values. 
    ''' Visible, Never and Automatic
    ''' Automatic is the default and will display only if update with rights can be ascertained.
    ''' </remarks>
    Public Property Show_Button_SaveAsDraft() As BarItemVisibility
        Get
            Return cSaveAsDraft.Visibility
        End Get
        Set(ByVal Value As BarItemVisibility)
            cSaveAsDraft.Visibility = Value
            ' The Tag keeps the requested visibility alongside the item's current Visibility, so
            ' the setting is kept even if Visibility later changes.
            cSaveAsDraft.Tag = Value
        End Set
    End Property

    ''' <summary>
    ''' If True, the user can attach files to the message
    ''' </summary>
    ''' <value>Visible/Never/Automatic</value>
    ''' <returns>Visible/Never/Automatic</returns>
    ''' <remarks>The property exposes three values. 
    ''' Visible, Never and Automatic
    ''' Automatic is the default and will display only if insert rights can be ascertained.
    ''' </remarks>
    Public Property Show_Button_AttachFile() As BarItemVisibility
        Get
            Return cAttachFile.Visibility
        End Get
        Set(ByVal Value As BarItemVisibility)
            cAttachFile.Visibility = Value
            ' Tag mirrors the requested visibility, as for the draft button.
            cAttachFile.Tag = Value
        End Set
    End Property

    ''' <summary>
    ''' If True then the resend link is displayed
    ''' </summary>
    ''' <value>Visible/Never/Automatic</value>
    ''' <returns>Visible/Never/Automatic</returns>
    ''' <remarks>The property exposes three values. 
    ''' Visible, Never and Automatic
    ''' Automatic is the default and will display only if insert rights can be ascertained.
    ''' </remarks>
    Public Property Show_Button_Resend() As BarItemVisibility
        Get
            Return cResend.Visibility
        End Get
        Set(ByVal Value As BarItemVisibility)
            cResend.Visibility = Value
            ' Tag mirrors the requested visibility, as for the draft button.
            cResend.Tag = Value
        End Set
    End Property

    ''' <summary>
    ''' If True then the reply link is displayed
    ''' </summary>
    ''' <value>Visible/Never/Automatic</value>
    ''' <returns>Visible/Never/Automatic</returns>
    ''' <remarks>The property exposes three values. 
    ''' Visible, Never and Automatic
    ''' Automatic is the default and will display only if insert rights can be ascertained.
    ''' </remarks>
    Public Property Show_Button_Reply() As BarItemVisibility
        Get
            Return cReply.Visibility
        End Get
        Set(ByVal Value As BarItemVisibility)
            cReply.Visibility = Value
            ' Tag mirrors the requested visibility, as for the draft button.
            cReply.Tag = Value
        End Set
    End Property

    ''' <summary>
    ''' If True then the reply all links is displayed
    ''' </summary>
    ''' <value>Visible/Never/Automatic</value>
    ''' <returns>Visible/Never/Automatic</returns>
    ''' <remarks>The property exposes three values. 
    ''' Visible, Never and Automatic
    ''' Automatic is the default and will display only if insert rights can be ascertained.
    ''' </remarks>
    Public Property Show_Button_ReplyAll() As BarItemVisibility
        Get
            Return cReplyAll.Visibility
        End Get
        Set(ByVal Value As BarItemVisibility)
            cReplyAll.Visibility = Value
            ' Tag mirrors the requested visibility, as for the draft button.
            cReplyAll.Tag = Value
        End Set
    End Property

    ''' <summary>
    ''' If True then the forward link is displayed
    ''' </summary>
    ''' <value>Visible/Never/Automatic</value>
    ''' <returns>Visible/Never/Automatic</returns>
    ''' <remarks>The property exposes three values. 
    ''' Visible, Never and Automatic
    ''' Automatic is the default and will display only if insert rights can be ascertained.
    ''' </remarks>
    Public Property Show_Button_Forward() As BarItemVisibility
        Get
            Return cForward.Visibility
        End Get
        Set(ByVal Value As BarItemVisibility)
            cForward.Visibility = Value
            ' Tag mirrors the requested visibility, as for the draft button.
            cForward.Tag = Value
        End Set
    End Property

    ''' <summary>
    ''' If True then the print link is displayed
    ''' </summary>
    ''' <value>Visible/Never/Automatic</value>
    ''' <returns>Visible/Never/Automatic</returns>
    ''' <remarks>The property exposes three values. 
    ''' Visible, Never and Automatic
    ''' Automatic is the default and will display only if insert rights can be ascertained.
    ''' </remarks>
    Public Property Show_Button_Print() As BarItemVisibility
        Get
            Return cPrint.Visibility
        End Get
        Set(ByVal Value As BarItemVisibility)
            cPrint.Visibility = Value
            ' Tag mirrors the requested visibility, as for the draft button.
            cPrint.Tag = Value
        End Set
    End Property


    ''' <summary>
    ''' If True then the delete link is displayed
    ''' </summary>
    ''' <value>Visible/Never/Automatic</value>
    ''' <returns>Visible/Never/Automatic</returns>
    ''' <remarks>The property exposes three values. 
    ''' Visible, Never and Automatic
    ''' Automatic is the default and will display only if delete rights can be ascertained.
    ''' </remarks>
    Public Property Show_Button_DeleteBtn() As BarItemVisibility
        Get
            Return cDeleteBtn.Visibility
        End Get
        Set(ByVal Value As BarItemVisibility)
            cDeleteBtn.Visibility = Value
            ' Tag mirrors the requested visibility, as for the draft button.
            cDeleteBtn.Tag = Value
        End Set
    End Property

    ''' <summary>
    ''' If True then the priority link is displayed
    ''' </summary>
    ''' <value>Visible/Never/Automatic</value>
    ''' <returns>Visible/Never/Automatic</returns>
    ''' <remarks>The property exposes three values. 
    ''' Visible, Never and Automatic
    ''' Automatic is the default.
    ''' </remarks>
    Public Property Show_Button_Priority() As BarItemVisibility
        Get
            Return cPriority.Visibility
        End Get
        Set(ByVal Value As BarItemVisibility)
            cPriority.Visibility = Value
            ' Tag mirrors the requested visibility, as for the draft button.
            cPriority.Tag = Value
        End Set
    End Property

    ''' <summary>
    ''' If True then the insert signature link is displayed
    ''' </summary>
    ''' <value>Visible/Never/Automatic</value>
    ''' <returns>Visible/Never/Automatic</returns>
    ''' <remarks>The property exposes three values. 
    ''' Visible, Never and Automatic
    ''' Automatic is the default.
    ''' </remarks>
    Public Property Show_Button_InsertSignature() As BarItemVisibility
        Get
            Return cInsertSignature.Visibility
        End Get
        Set(ByVal Value As BarItemVisibility)
            cInsertSignature.Visibility = Value
            ' Tag mirrors the requested visibility, as for the draft button.
            cInsertSignature.Tag = Value
        End Set
    End Property

    ''' <summary>
    ''' If True then the edit signature link is displayed
    ''' </summary>
    ''' <value>Visible/Never/Automatic</value>
    ''' <returns>Visible/Never/Automatic</returns>
    ''' <remarks>The property exposes three values. 
    ''' Visible, Never and Automatic
    ''' Automatic is the default.
    ''' </remarks>
    Public Property Show_Button_EditSignature() As BarItemVisibility
        Get
            Return cEditSignature.Visibility
        End Get
        Set(ByVal Value As BarItemVisibility)
            cEditSignature.Visibility = Value
            ' Tag mirrors the requested visibility, as for the draft button.
            cEditSignature.Tag = Value
        End Set
    End Property

#End Region

#Region " Public Methods "
    Public Sub InsertSignature()
        ' Each call appends the signature again, so calling this twice leaves two copies at the
        ' end of the body. It uses whatever FetchDefaults last loaded.
        gMessageHTML += gSignature

    End Sub

#End Region

#Region " New() "

    Public Sub New()
        MyBase.New()

        ' A form opened without a message reference always starts in NewMail mode.
        gMailMessageModes = MailMessageModes.NewMail

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        FetchDefaults()
        Me.Visible = False
        MoveWindow()

        CheckIfPersonsExists("|")

        'Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub New(ByVal pMessageRef As String, ByVal pMessageMode As MailMessageModes)
        MyBase.New()

        ' The reference and mode are stored before InitializeComponent and FetchDefaults, so both
        ' already hold the caller's values during those calls.
        gMessageRef = pMessageRef
        gMailMessageModes = pMessageMode

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        FetchDefaults()
        ' FetchDefaults runs first, so the defaults are in place before LoadData runs.
        LoadData()

        Me.Visible = False
        MoveWindow()
        'Add any initialization after the InitializeComponent() call.


    End Sub
    ''' <summary>
    ''' Same as the constructor taking MailMessageModes, but accepts a plain integer and limits it
    ''' to the known range.
    ''' </summary>
    Public Sub New(ByVal pMessageRef As String, ByVal pMessageMode As Integer)
        MyBase.New()

        gMessageRef = pMessageRef
        ' Any mode outside 0 to 5 becomes 0, so 3 stays 3 while 7 or -1 both become 0. IIf
        ' evaluates both branches before choosing, which is harmless here because neither has side
        ' effects.
        gMailMessageModes = CType(IIf((pMessageMode >= 0 And pMessageMode <= 5), pMessageMode, 0), MailMessageModes)

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        FetchDefaults()
        LoadData()
        Me.Visible = False
        MoveWindow()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Loads the sender's details, the default mail folders and the signature from a single
    ''' procedure call. It runs in every constructor straight after InitializeComponent.
    ''' </summary>
    Private Sub FetchDefaults()

        Dim lUserSession As New UserSession()
        ' The client type, name and version are passed as fixed strings on every call.
        Dim lProcCall As New afProcedureCall("sstp_System_Authenticate")
        lProcCall.Parameters.Add("ClientType", "Windows", SqlDbType.VarChar)
        lProcCall.Parameters.Add("ClientName", "VelrevanCR3", SqlDbType.VarChar)
        lProcCall.Parameters.Add("ClientVersion", "3", SqlDbType.VarChar)

        Dim ldt As DataTable
        ' Only the first result set of the procedure is used. Every read below takes row 0, so an
        ' empty result throws rather than leaving the defaults unset.
        ldt = afAccessLayer.ExecProcedure(lProcCall).Tables(0)

        ' The folder references and sender are filled only while still Nothing, so a value already
        ' held when this runs is kept.
        If gDraftsRef Is Nothing Then
            ' A DBNull column gives an empty string through ToString, so these fields end up empty
            ' rather than Nothing when the database has no value.
            gDraftsRef = ldt.Rows(0)("DraftsRef").ToString
        End If

        If gSentItemsRef Is Nothing Then
            gSentItemsRef = ldt.Rows(0)("SentItemsRef").ToString
        End If

        If gSharedArchivedItemsRef Is Nothing Then
            gSharedArchivedItemsRef = ldt.Rows(0)("SharedArchivedItemsRef").ToString
        End If

        If gSenderEmail Is Nothing Then
            ' The sender is built from the same row as a MailFrom entry, together with the folder
            ' references.
            gSenderEmail = New NameEmail(ldt.Rows(0)("SenderName").ToString, ldt.Rows(0)("SenderEMail").ToString, RecipientType.MailFrom)
        End If

        ' Unlike the fields above, the signature is always overwritten with the database value.
        gSignature = ldt.Rows(0)("Signature").ToString

    End Sub
    
#End Region


End Class
End Namespace
