' Shows audit details for the current row of a data object: created and updated time and user,
' user names and primary key. The constructor stores the data object, plus an optional URL and
' form name. The load handler fetches the details through a stored procedure and fills the
' dialog's fields. One button copies a plain-text summary to the clipboard, and a second, hidden
' at construction, copies a filtered link built from the stored URL and form name.
Imports Braletix.Common
Imports Braletix.Common.Data
Imports Braletix.Common.Data.Common
Imports System.Text

Namespace Data.Utils
Public Class SystemInfoDlg
    Private gDataObject As afDataObject
    Private gURL As String
    Private gForm As String
    ''' <summary>
    ''' pURL and pForm are read only by the link button's click handler.
    ''' </summary>
    Public Sub New(ByVal pDataObject As afDataObject, Optional ByVal pURL As String = Nothing, Optional ByVal pForm As String = Nothing)
        gDataObject = pDataObject
        gURL = pURL
        gForm = pForm
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        cCopyLinkToClipboard.Visible = False
    End Sub

    Private Sub SystemInfoDlg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The procedure is keyed by the record source's unique table and the current row's
            ' PrimKey as text. A current row without a PrimKey column throws here and goes to the
            ' catch branch.
            Dim vCmd As New Braletix.Common.Data.afProcedureCall("sstp_System_GetSystemInfo")
            vCmd.Parameters.Add("UniqueTable", gDataObject.RecordSource.UniqueTable)
            vCmd.Parameters.Add("PrimKey", gDataObject.CurrentRow().Item("PrimKey").ToString)
            vCmd.Timeout = 1200
            vCmd.UseTransaction = False
            Dim vInfoTable As DataTable = afAccessLayer.ExecProcedure(vCmd).Tables(0)

            ' Only the first returned row is read, and each column is optional. A missing column
            ' leaves its field at its designer value, as does an empty result.
            If vInfoTable.Rows.Count > 0 Then
                If vInfoTable.Columns.Contains("CreatedUserTime") Then
                    cCreated.Text = vInfoTable.Rows(0).Item("CreatedUserTime").ToString
                End If
                If vInfoTable.Columns.Contains("CreatedBy") Then
                    cCreatedBy.Text = vInfoTable.Rows(0).Item("CreatedBy").ToString
                End If
                If vInfoTable.Columns.Contains("CreatedByName") Then
                    cCreatedByName.Text = vInfoTable.Rows(0).Item("CreatedByName").ToString
                End If
                If vInfoTable.Columns.Contains("UpdatedUserTime") Then
                    cUpdated.Text = vInfoTable.Rows(0).Item("UpdatedUserTime").ToString
                End If
                If vInfoTable.Columns.Contains("UpdatedBy") Then
                    cUpdatedBy.Text = vInfoTable.Rows(0).Item("UpdatedBy").ToString
                End If
                If vInfoTable.Columns.Contains("UpdatedByName") Then
                    cUpdatedByName.Text = vInfoTable.Rows(0).Item("UpdatedByName").ToString
                End If
                If vInfoTable.Columns.Contains("PrimKey") Then
                    cPrimKey.Text = vInfoTable.Rows(0).Item("PrimKey").ToString
                End If
            End If

        Catch ex As Exception
            cCreated.Text = "Information Unavailable"
            cCreatedBy.Text = "Information Unavailable"
            cCreatedByName.Text = "Information Unavailable"
            cUpdated.Text = "Information Unavailable"
            cUpdatedBy.Text = "Information Unavailable"
            cUpdatedByName.Text = "Information Unavailable"
            ' The primary key can still come from the in-memory row when the procedure fails. The
            ' inner Try covers the case where that lookup also throws.
            Try
                cPrimKey.Text = gDataObject.CurrentRow().Item("PrimKey").ToString
            Catch
                cPrimKey.Text = "Information Unavailable"
            End Try
        End Try
    End Sub


    Private Sub cCopyToClipboard_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cCopyToClipboard.KeyDown, cPrimKey.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    Private Sub cCopyToClipboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cCopyToClipboard.Click
        ' The name fields are left out of this summary. Each entry after the first starts on a new
        ' CRLF line.
        Dim sb As New StringBuilder

        sb.Append("Created: " + cCreated.Text)
        sb.Append(vbCrLf + "Created By: " + cCreatedBy.Text)
        sb.Append(vbCrLf + "Updated: " + cUpdated.Text)
        sb.Append(vbCrLf + "Updated By: " + cUpdatedBy.Text)
        sb.Append(vbCrLf + "PrimKey: " + cPrimKey.Text)
        Windows.Forms.Clipboard.SetData(Windows.Forms.DataFormats.Text, sb.ToString)

    End Sub

    Private Sub cCopyLinkToClipboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cCopyLinkToClipboard.Click
        ' Plain concatenation with no encoding. For example, URL "u", form "f", domain "d" and key
        ' 5 give "u?ProjectName=f&Domain=d&Filter=PrimKey='5'".
        Dim vLink As String = gURL + "?ProjectName=" + gForm + "&Domain=" + UserSession.User.CurrentDomain + "&Filter=PrimKey='" + cPrimKey.Text + "'"
        Windows.Forms.Clipboard.SetData(Windows.Forms.DataFormats.Text, vLink)
    End Sub

End Class
End Namespace
