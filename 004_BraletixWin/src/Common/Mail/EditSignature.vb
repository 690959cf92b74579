' A dialog for editing the HTML signature stored for a sender address. The constructor keeps the
' starting address. On load, the sender lookup is refreshed and a blank page is opened, and the
' page's DocumentCompleted handler makes it an editor. Choosing an address loads that address's
' stored signature into the page body. OK saves the body, rereads the stored signature into
' Signature, and closes.
Imports Braletix.Common.Data
Imports Braletix.Win.Localization

Namespace Common.Mail
Public Class EditSignature
    Private gEmail As String
    Private gSignature As String

    ''' <summary>
    ''' Set only on OK. SaveRecord first fills it with the edited HTML, then SetCurrentSignature
    ''' replaces that with the stored signature of the starting address when that query returns a
    ''' row.
    ''' </summary>
    Public Property Signature() As String
        Get
            Return gSignature
        End Get
        Set(ByVal value As String)
            gSignature = value
        End Set
    End Property

    ''' <summary>
    ''' pEmail is held until the page finishes loading, where it becomes the selected sender.
    ''' </summary>
    Public Sub New(ByVal pEmail As String)
        gEmail = pEmail
        InitializeComponent()
    End Sub
    Private Sub Localization()
        cOk.Text = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_OK)
        cCancel.Text = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Cancel)
        LabelControl1.Text = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_SenderEmail)
        Name = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_EditSignature)
        Text = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Mail_EditSignature)
    End Sub

    Private Sub EditSignature_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Localization()
        sviw_Mail_GetSenderEmailAddresses.RefreshDataSource()
        ' Navigating creates a document, which raises DocumentCompleted where the editor is set
        ' up; it runs only when no document exists yet.
        If cMessageHTML.Document Is Nothing Then cMessageHTML.Navigate("about:blank")
    End Sub

    Private Sub cOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cOk.Click
        ' SaveRecord writes the edit before SetCurrentSignature reads the stored value back into
        ' Signature.
        SaveRecord()
        SetCurrentSignature()
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub cCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub cMessageHTML_DocumentCompleted(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles cMessageHTML.DocumentCompleted
        Dim lEditable As onlyconnect.IHTMLElement3
        Dim lDocument As onlyconnect.IHTMLDocument2 = cMessageHTML.Document.DomDocument
        ' The new style sheet fixes the fonts and margins for body text, headings, tables and
        ' paragraphs in the editable page.
        Dim ss As onlyconnect.IHTMLStyleSheet = lDocument.CreateStyleSheet("", 0)
        ss.AddRule("BODY", "FONT: 10pt Verdana", 0)
        ss.AddRule("H2", "FONT-WEIGHT: bold; FONT-SIZE: 14pt; MARGIN-BOTTOM: 2px; FONT-FAMILY: Tahoma", 0)
        ss.AddRule("H3", "FONT-WEIGHT: bold; FONT-SIZE: 12pt; MARGIN-BOTTOM: 2px; FONT-FAMILY: Tahoma", 0)
        ss.AddRule("H4", "FONT-WEIGHT: bold; FONT-SIZE: 10pt; MARGIN-BOTTOM: 2px; FONT-FAMILY: Tahoma", 0)
        ss.AddRule("TABLE", "FONT: 9pt Verdana; WIDTH:100%", 0)
        ss.AddRule("P", "MARGIN-TOP: 0px; MARGIN-BOTTOM: 0px", 0)
        lEditable = cMessageHTML.Document.Body.DomElement
        lEditable.contentEditable = "true"
        ' This is assigned only once the document exists, because the change fires the lookup
        ' handler, which writes into Body.
        cSenderEmail.EditValue = gEmail
    End Sub

    Private Sub AfGridLookup3_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cSenderEmail.EditValueChanged
        Try
            Dim lRS As afRecordSource
            Dim lDT As DataTable
            lRS = New afRecordSource("sviw_Mail_GetSenderEmailAddresses")
            lRS.SelectColumns.Add("signature")
            ' Single quotes are doubled so an address such as o'neil@x stays one string literal in
            ' the filter.
            lRS.WhereClause = "SenderEmail='" & Replace(Convert.ToString(cSenderEmail.EditValue), "'", "''") & "'"
            lDT = afAccessLayer.GetData(lRS)
            ' With no matching row or a null signature the editor is cleared; on any other error
            ' the exception is swallowed and the editor keeps its previous content.
            If lDT.Rows.Count > 0 AndAlso Not IsDBNull(lDT.Rows(0)(0)) Then
                cMessageHTML.Document.Body.InnerHtml = lDT.Rows(0)(0)
            Else
                cMessageHTML.Document.Body.InnerHtml = ""
            End If
        Catch ex As Exception

        End Try

    End Sub
    Private Sub SaveRecord()
        Dim ExecP As New afProcedureCall("sstp_Mail_SaveSignature")
        ' The body HTML is saved under the selected sender. If this fails, the message is shown,
        ' but the dialog still closes with OK.
        ExecP.Parameters.Add("Signature", cMessageHTML.Document.Body.InnerHtml)
        ExecP.Parameters.Add("Email", cSenderEmail.EditValue)
        gSignature = cMessageHTML.Document.Body.InnerHtml
        Try
            Braletix.Common.Data.afAccessLayer.ExecProcedure(ExecP)
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show(ex.Message)
        End Try
    End Sub
    Private Sub SetCurrentSignature()
        Dim lRS As afRecordSource
        Dim lDT As DataTable
        Try
            lRS = New afRecordSource("sviw_Mail_GetSenderEmailAddresses")
            lRS.SelectColumns.Add("signature")
            lRS.WhereClause = "SenderEmail='" & Replace(gEmail, "'", "''") & "'"
            lDT = afAccessLayer.GetData(lRS)
            ' Only the first column of the first row is used. With no row, or a null value, the
            ' exception is caught and Signature keeps the HTML set by SaveRecord.
            gSignature = lDT.Rows(0)(0)
        Catch ex As Exception

        End Try
    End Sub
End Class
End Namespace
