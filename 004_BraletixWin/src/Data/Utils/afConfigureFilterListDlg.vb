' Shows the fields of the data object's view and lets the user attach a value-list record source
' to each field, stored as XML in the field row. The constructor limits the field list to the data
' object's view. The grid then picks a Build or Edit button for each value-list cell, and either
' button opens a record source editor on the cell's current XML. Closing commits any pending cell
' edit before returning OK.
Option Strict On
Option Explicit On 

Imports Braletix.Common.Data
Imports Braletix.Common.Enums
Imports System.Xml
Imports System.IO
Imports System.Xml.Serialization
Imports Braletix.Win.Controls
Imports Braletix.Win.Data.Utils.afGridListClasses
Imports DevExpress.XtraGrid
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Views

Namespace Data.Utils
Public Class afConfigureFilterListDlg
    Inherits Braletix.Win.Forms.afDialog
    Private gDataObject As afDataObject

    Public Sub New(ByVal pDataSource As afDataObject)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.gDataObject = pDataSource
        ' Single quotes are doubled so a view name containing an apostrophe stays inside the
        ' string literal, e.g. O'Brien becomes 'O''Brien'.
        Me.sviw_Database_Fields.RecordSource.WhereClause = "DBObjectID = '" & Replace(pDataSource.RecordSource.ViewName, "'", "''") & "'"
        Me.sviw_Database_Fields.RefreshDataSource()


    End Sub

    Private Sub cRepositoryItemRecordSourceBuilder_ButtonClick(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs) Handles cRepositoryItemRecordSourceBuilder.ButtonClick, cRepositoryItemRecordSourceEditor.ButtonClick
        Me.Cursor = Cursors.WaitCursor

        Dim pFrm As New afRecordSourceEditorForm
        Dim pRecordSource As New Braletix.Common.Data.afRecordSource
        Dim pSerializer As New XmlSerializer(pRecordSource.GetType)

        ' If the cell holds DBNull or text that does not deserialize, the exception is swallowed
        ' and the editor opens with the blank record source created above.
        Try
            Dim pXMLReader As New System.IO.StringReader(CStr(Me.sviw_Database_Fields.CurrentRow("ValueListRecordSource")))
            Dim pTextReader As New XmlTextReader(pXMLReader)


            pRecordSource = CType(pSerializer.Deserialize(pTextReader), afRecordSource)
            pFrm.RecordSource = pRecordSource
        Catch ex As Exception

        End Try

        Me.Cursor = Cursors.Default

        If pFrm.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' An empty view name means the user cleared the source, so the cell stores an empty
            ' string rather than XML.
            If pFrm.RecordSource.ViewName <> "" Then
                Me.sviw_Database_Fields.CurrentRow("ValueListRecordSource") = pFrm.RecordSource.ToXML
            Else
                Me.sviw_Database_Fields.CurrentRow("ValueListRecordSource") = ""
            End If
            ' Ending the edit commits the new value to the row before focus moves to the value
            ' member column.
            Me.sviw_Database_Fields.EndEdit()
            Me.cFieldsListGridView.FocusedColumn = Me.colValueListValueMember
        End If
    End Sub

    Private Sub cFieldsListGridView_CustomRowCellEdit(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventArgs) Handles cFieldsListGridView.CustomRowCellEdit
        If e.Column.Equals(Me.colValueListRecordSource) Then
            ' Empty cells get the Build button, except in rows with handles below zero,
            ' which include the auto filter row.
            If IsDBNull(e.CellValue) OrElse e.CellValue Is Nothing Then
                If e.RowHandle < 0 Then
                    e.RepositoryItem = Nothing
                Else
                    e.RepositoryItem = Me.cRepositoryItemRecordSourceBuilder
                End If

            Else
                e.RepositoryItem = Me.cRepositoryItemRecordSourceEditor
            End If
        End If
    End Sub

    Private Sub cClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cClose.Click
        ' PostEditor pushes a value still held in the active cell editor into the row; without it
        ' the last typed value would be lost on close.
        Me.cFieldsListGridView.PostEditor()
        Me.sviw_Database_Fields.EndEdit()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
End Namespace
