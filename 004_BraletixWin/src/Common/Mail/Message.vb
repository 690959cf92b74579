' Declares the designer-managed toolbar, formatting controls and working state of a mail message
' form built on afForm. A BarManager with four dock controls hosts the bar items, including a
' priority sub-menu with three priority buttons plus resend and signature commands. Label, combo
' and button editors offer font, colour, link, image and list formatting. The private fields hold
' the message's mode, references, HTML body, recipients, attachments and data rows, and two Shared
' references are common to every instance.
Imports System
Imports DevExpress
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraPrinting
Imports System.Runtime.Remoting.Messaging
Imports System.Data
Imports Braletix.Win.Controls
Imports DevExpress.XtraTab
Imports Braletix.Win.HtmlEditor
Imports Braletix.Win.Forms
Imports Braletix.Common.Services
Imports System.ComponentModel
Imports Braletix.Win.Common.Mail.Common


Namespace Common.Mail
  <Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
  Partial Public Class Message
    Inherits Braletix.Win.Forms.afForm

#Region " Windows Form Designer generated code "

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Try/Finally ensures MyBase.Dispose still runs if disposing the component container throws.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
      Try
        ' components stays Nothing when the designer registered no components, and a False
        ' disposing means managed objects must not be touched.
        If disposing AndAlso components IsNot Nothing Then
          components.Dispose()
        End If
      Finally
        MyBase.Dispose(disposing)
      End Try
    End Sub

    ''' <summary>
    ''' The four BarDockControl fields are the edge areas where BarManager1 docks its bars on the
    ''' form.
    ''' </summary>
    Friend WithEvents BarDockControl3 As DevExpress.XtraBars.BarDockControl
    Friend WithEvents BarDockControl4 As DevExpress.XtraBars.BarDockControl
    Friend WithEvents BarDockControl2 As DevExpress.XtraBars.BarDockControl
    Friend WithEvents BarDockControl1 As DevExpress.XtraBars.BarDockControl
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents cPriority As DevExpress.XtraBars.BarSubItem
    Friend WithEvents cPriorityHight As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cPriorityNormal As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cPriorityLow As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cResend As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents cEditSignature As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cButtonLink As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cComboFontSize As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cComboboxFontName As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents cButtonColor As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cButtonAddImage As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cButtonUndeline As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cButtonItalic As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cButtonBold As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cButton_NumberedList As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cButton_Bullets As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents AfImageCollection_Icons As Braletix.Win.Controls.afImageCollection

#End Region

    Private gMailMessageModes As MailMessageModes
    Private gMessageRef As String
    Private gForwardFileRef As String
    Private gMessageHTML As String
    Private gSignature As String
    Private gRecipientsCollection As NameEmailCollection
    ''' <summary>
    ''' Shared, so one value is held for all Message forms in the application domain, and assigning
    ''' it from one form changes it for every other.
    ''' </summary>
    Public Shared gSentItemsRef As String
    Private gDraftsRef As String
    Private gAttachments As AttachmentCollection
    Public Shared gSharedArchivedItemsRef As String
    Private gInsertHTML As String
    Private gSenderEmail As NameEmail
    Private gMessagContentDataRow As System.Data.DataRow
    ''' <summary>
    ''' These DataRow arrays stay Nothing until assigned, so code reading them must check for
    ''' Nothing, not only for an empty array.
    ''' </summary>
    Private gToRows As System.Data.DataRow()
    Private gCcRows As System.Data.DataRow()
    Private gBccRows As System.Data.DataRow()
    Private gSubject As String
    ''' <summary>
    ''' Until assigned this holds DateTime.MinValue, and the Boolean fields below start as False.
    ''' </summary>
    Private gCreated As System.DateTime
    Private gPersonId As String
    Private gSend As Boolean
    Private gSendMailDiscrete As Boolean
    Private gTempFolder As String
    ''' <summary>
    ''' RaiseEvent on either event does nothing when no handler has been attached.
    ''' </summary>
    Public Event FilesUploadCompleted As FilesUploadCompletedEventHandler
    Public Event MessageDeleted As MessageDeletedEventHandler
    Private gIncludeSignature As Boolean
    Private gPrevControl As MyLabelControl

  End Class
End Namespace
