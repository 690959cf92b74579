' Lets the user save, reload, edit, share and delete named layouts of the pivot control assigned
' through the afPivot property. On load, the layouts lookup is narrowed to rows that match the
' parent form's product name and the pivot's name. Choosing a layout fetches its serialized blob,
' restores it into the pivot, and then reapplies per-field widths and areas from a separate column
' table. Saving writes the blob first and then rewrites the column rows, which keeps both stores
' in step. After load, every query and procedure call takes its project and pivot names from the
' first selected row of the lookup view.
Imports Braletix.Common.Data
Imports Braletix.Win.Data

Namespace Controls
Public Class afPivotToolbar

    ''' <summary>
    ''' Backing field for the afPivot property; load filters the layouts only when it is set, while
    ''' the other handlers use it directly.
    ''' </summary>
    Private gafPivot As afPivot
    Public Property afPivot() As afPivot
        Get
            Return gafPivot
        End Get
        Set(ByVal value As afPivot)
            gafPivot = value
        End Set
    End Property

    Private Sub afPivotToolbar_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Skipped in the designer, so no data query runs there.
        If Not Me.DesignMode Then
            If Not gafPivot Is Nothing Then
                ' Single quotes are doubled before the names are embedded in the filter, so a
                ' pivot named Q1's Pivot becomes 'Q1''s Pivot' and stays one SQL literal.
                sviw_WinClient_PivotsLayouts.RecordSource.WhereClause = _
                    "ProjectName = '" & Replace(Me.ParentForm.ProductName, "'", "''") & "' AND PivotName = '" & Replace(gafPivot.Name, "'", "''") & "'"
                sviw_WinClient_PivotsLayouts.RefreshDataSource()
            Else
                DevExpress.XtraEditors.XtraMessageBox.Show("There is no pivot control attached to the toolbar")
            End If
            LoadFilters()
        End If
    End Sub


    Private Sub cButtonSaveLayout_Click(ByVal sender As System.Object, _
                                        ByVal e As System.EventArgs) _
                                        Handles cButtonSaveLayout.Click
        ' A selected layout is overwritten in place; with none selected, the user is asked for a
        ' name through the same dialog that Save As uses.
        If cLookupLayouts.EditValue IsNot Nothing Then
            Dim strm As New IO.MemoryStream
            Try
                ' The pivot serializes its layout into the memory stream, and the stream's bytes
                ' become the Layout parameter.
                Me.afPivot.SaveLayoutToStream(strm)
                Dim cmd As New afProcedureCall("sstp_WinClient_PivotLayoutSave")
                ' The project and pivot names come from the first selected row of the lookup view,
                ' not from the form, so a row must be selected.
                cmd.Parameters.Add("ProjectName", AfGridLookupEdit1View.GetDataRow(AfGridLookupEdit1View.GetSelectedRows()(0))("ProjectName"))
                cmd.Parameters.Add("PivotName", AfGridLookupEdit1View.GetDataRow(AfGridLookupEdit1View.GetSelectedRows()(0))("PivotName"))
                cmd.Parameters.Add("LayoutName", cLookupLayouts.EditValue)
                cmd.Parameters.Add("Layout", strm.ToArray())
                cmd.Timeout = 1200
                cmd.UseTransaction = False
                afAccessLayer.ExecProcedure(cmd)


            Catch ex As Exception
                CR3.HandleException(ex)
                ' Returning here skips SavePivotLayout, so the column rows are not rewritten when
                ' the blob save fails; Finally still closes the stream.
                Return
            Finally
                strm.Close()
            End Try
            ' Column widths and areas are stored apart from the blob so that LoadColumnLayout can
            ' reapply them later.
            SavePivotLayout()
        Else
            ' The dialog receives the serialized layout and saves it itself; on OK the lookup
            ' source is refreshed so the new name exists before it is selected.
            Dim fdlg As New SaveLayoutDlg(Me.ParentForm.ProductName, gafPivot.Name)
            Dim strm1 As New IO.MemoryStream
            Me.afPivot.SaveLayoutToStream(strm1)
            fdlg.PivotLayout = strm1.ToArray()
            If fdlg.ShowDialog = DialogResult.OK Then
                sviw_WinClient_PivotsLayouts.RefreshDataSource()
                ' Assigning EditValue raises cLookupLayouts_EditValueChanged, which reloads the
                ' saved layout before the column rows are written.
                cLookupLayouts.EditValue = fdlg.LayoutName
                SavePivotLayout()
            End If
            strm1.Close()
        End If

    End Sub

    ''' <summary>
    ''' Always asks for a name, even when a layout is selected; otherwise it matches the
    ''' no-selection branch of the Save button.
    ''' </summary>
    Private Sub cButtonSaveLayoutAs_Click(ByVal sender As System.Object, _
                                          ByVal e As System.EventArgs) _
                                          Handles cButtonSaveLayoutAs.Click
        Dim fdlg As New SaveLayoutDlg(Me.ParentForm.ProductName, gafPivot.Name)
        Dim strm As New IO.MemoryStream
        Me.afPivot.SaveLayoutToStream(strm)
        fdlg.PivotLayout = strm.ToArray()
        If fdlg.ShowDialog = DialogResult.OK Then
            sviw_WinClient_PivotsLayouts.RefreshDataSource()
            cLookupLayouts.EditValue = fdlg.LayoutName
            SavePivotLayout()
        End If
        strm.Close()
    End Sub
    ''' <summary>
    ''' Replaces the column rows of the current layout: one delete call clears them, then one save
    ''' call per pivot field stores its FieldName, Width and Area name. A pivot with 5 fields
    ''' therefore makes 6 procedure calls, and an exception midway stops the loop with only the
    ''' earlier fields saved.
    ''' </summary>
    Private Sub SavePivotLayout()
        Try
            Dim cmd As New afProcedureCall("sstp_WinClient_PivotsColumnsDelete")

            cmd.Parameters.Add("LayoutName", cLookupLayouts.EditValue)
            cmd.Parameters.Add("ProjectName", AfGridLookupEdit1View.GetDataRow(AfGridLookupEdit1View.GetSelectedRows()(0))("ProjectName").ToString())
            cmd.Parameters.Add("PivotName", AfGridLookupEdit1View.GetDataRow(AfGridLookupEdit1View.GetSelectedRows()(0))("PivotName").ToString())
            afAccessLayer.ExecProcedure(cmd)
            For Each col As DevExpress.XtraPivotGrid.PivotGridField In Me.afPivot.Fields
                Dim cmd1 As New afProcedureCall("sstp_WinClient_PivotsColumnsSave")
                cmd1.Parameters.Add("LayoutName", cLookupLayouts.EditValue)
                cmd1.Parameters.Add("ProjectName", AfGridLookupEdit1View.GetDataRow(AfGridLookupEdit1View.GetSelectedRows()(0))("ProjectName").ToString())
                cmd1.Parameters.Add("PivotName", AfGridLookupEdit1View.GetDataRow(AfGridLookupEdit1View.GetSelectedRows()(0))("PivotName").ToString())
                cmd1.Parameters.Add("FieldName", col.FieldName)
                cmd1.Parameters.Add("ColumnWidth", col.Width)
                ' The area is stored as its enum name, for example RowArea, which is the text
                ' LoadColumnLayout matches on.
                cmd1.Parameters.Add("PivotLocation", col.Area.ToString())
                afAccessLayer.ExecProcedure(cmd1)
            Next
        Catch ex As Exception
            CR3.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reapplies the stored widths and areas to the pivot's fields, matched by FieldName, for the
    ''' given layout and the selected project and pivot.
    ''' </summary>
    Private Sub LoadColumnLayout(ByVal pLayoutName As Object)
        Dim rs As New afRecordSource("sviw_WinClient_PivotsColumns")
        rs.SelectColumns.Add("FieldName")
        rs.SelectColumns.Add("ColumnWidth")
        rs.SelectColumns.Add("PivotLocation")
        rs.WhereClause = _
            "LayoutName='" & Replace(Convert.ToString(pLayoutName), "'", "''") & "' AND ProjectName = '" & Replace(AfGridLookupEdit1View.GetDataRow(AfGridLookupEdit1View.GetSelectedRows()(0))("ProjectName").ToString(), "'", "''") & _
            "' AND PivotName = '" & Replace(AfGridLookupEdit1View.GetDataRow(AfGridLookupEdit1View.GetSelectedRows()(0))("PivotName").ToString(), "'", "''") & "'"
        Dim dt As DataTable = Nothing
        Try
            ' BeginUpdate batches the field changes, and Finally makes sure EndUpdate runs even
            ' when the query or a row fails.
            Me.afPivot.BeginUpdate()
            dt = afAccessLayer.GetData(rs)
            For Each row As DataRow In dt.Rows
                Dim col As DevExpress.XtraPivotGrid.PivotGridField = Me.afPivot.Fields(row("FieldName"))
                ' Rows whose FieldName has no field in the pivot are skipped by this Nothing
                ' check.
                If Not col Is Nothing Then
                    ' A null width leaves the field's current width in place.
                    If Not IsDBNull(row("ColumnWidth")) Then
                        col.Width = CInt(row("ColumnWidth"))
                    End If
                    ' Any PivotLocation text other than these four area names leaves the field's
                    ' area unchanged.
                    Select Case row("PivotLocation").ToString
                        Case "ColumnArea"
                            col.Area = DevExpress.XtraPivotGrid.PivotArea.ColumnArea
                        Case "DataArea"
                            col.Area = DevExpress.XtraPivotGrid.PivotArea.DataArea
                        Case "FilterArea"
                            col.Area = DevExpress.XtraPivotGrid.PivotArea.FilterArea
                        Case "RowArea"
                            col.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea
                    End Select
                End If

            Next
        Catch ex As Exception
            CR3.HandleException(ex)
        Finally
            Me.afPivot.EndUpdate()
        End Try
        Me.afPivot.Refresh()
    End Sub


    ''' <summary>
    ''' Restores the chosen layout's blob if a non-null one exists, then always applies the column
    ''' rows, even after a failed restore, because LoadColumnLayout runs after the Try.
    ''' </summary>
    Private Sub cLookupLayouts_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cLookupLayouts.EditValueChanged
        Dim rs As New afRecordSource("sviw_WinClient_PivotsLayouts")
        rs.SelectColumns.Add("Layout")
        rs.WhereClause = _
            "Name='" & Replace(Convert.ToString(cLookupLayouts.EditValue), "'", "''") & _
            "' AND ProjectName = '" & Replace(AfGridLookupEdit1View.GetDataRow(AfGridLookupEdit1View.GetSelectedRows()(0))("ProjectName").ToString(), "'", "''") & _
            "' AND PivotName = '" & Replace(AfGridLookupEdit1View.GetDataRow(AfGridLookupEdit1View.GetSelectedRows()(0))("PivotName").ToString(), "'", "''") & "' AND Layout IS NOT NULL"
        Dim dt As DataTable = Nothing
        Try
            dt = afAccessLayer.GetData(rs)
            If dt.Rows.Count > 0 Then
                ' Only the first matching row is used; its only selected column holds the
                ' serialized layout bytes.
                Me.afPivot.RestoreLayoutFromStream(New IO.MemoryStream(CType(dt.Rows(0)(0), Byte())))
            End If
        Catch ex As Exception
            CR3.HandleException(ex)
        End Try
        LoadColumnLayout(cLookupLayouts.EditValue)
    End Sub

    ''' <summary>
    ''' Handles focus moving between columns of the lookup's grid view, treating the Delete, Edit
    ''' and Share columns as per-row action buttons.
    ''' </summary>
    Private Sub cHyperLinkDelete_ButtonClick(ByVal sender As System.Object, _
                                             ByVal e As DevExpress.XtraGrid.Views.Base.FocusedColumnChangedEventArgs) Handles AfGridLookupEdit1View.FocusedColumnChanged

        If e.FocusedColumn.Name = colDelete.Name Then
            ' The confirmation names the layout from the Name column of the first selected row.
            If DevExpress.XtraEditors.XtraMessageBox.Show("Do you want to delete the layout " & AfGridLookupEdit1View.GetDataRow(AfGridLookupEdit1View.GetSelectedRows()(0))("Name").ToString() & " ?", "Delete layout", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                Try
                    Dim cmd As New afProcedureCall("sstp_WinClient_PivotsLayoutsDelete")
                    ' PrimKey identifies the layout to delete; refreshing the source afterwards
                    ' drops it from the lookup.
                    cmd.Parameters.Add("PrimKey", AfGridLookupEdit1View.GetDataRow(AfGridLookupEdit1View.GetSelectedRows()(0))("PrimKey").ToString)
                    cmd.Timeout = 1200
                    cmd.UseTransaction = False
                    afAccessLayer.ExecProcedure(cmd)
                    sviw_WinClient_PivotsLayouts.RefreshDataSource()
                Catch ex As Exception
                    CR3.HandleException(ex)
                End Try
            End If
        ElseIf e.FocusedColumn.Name = colEdit.Name Then
            Dim fdlg As New SaveLayoutDlg(Me.ParentForm.ProductName, gafPivot.Name)
            ' The edit dialog starts with the selected layout's name filled in.
            fdlg.cLayoutName.EditValue = AfGridLookupEdit1View.GetDataRow(AfGridLookupEdit1View.GetSelectedRows()(0))("Name").ToString()
            fdlg.ShowDialog()
        ElseIf e.FocusedColumn.Name = colShare.Name Then

            ' The sharing dialog receives the selected row's ProjectName and PivotName.
            Dim uname As String = CStr(AfGridLookupEdit1View.GetDataRow(AfGridLookupEdit1View.GetSelectedRows()(0))("ProjectName"))
            Dim shForm As New SharingDlg(uname, CStr(AfGridLookupEdit1View.GetDataRow(AfGridLookupEdit1View.GetSelectedRows()(0))("PivotName")))
            shForm.ShowDialog()
        End If
        ' Moving focus back to colName lets a second click on the same action column raise
        ' FocusedColumnChanged again.
        AfGridLookupEdit1View.FocusedColumn = colName
    End Sub

    Private Sub LoadFilters()

    End Sub

    ''' <summary>
    ''' Opens a filter editor over the view name of the pivot's record source; DataSource must be an
    ''' afDataObject for the casts to succeed.
    ''' </summary>
    Private Sub cPickFilterBnt_Click(ByVal sender As System.Object, ByVal e As EventArgs)
        If Not CType(Me.afPivot.DataSource, afDataObject).RecordSource Is Nothing Then
            Dim fdlg As New Utils.afDataNavigator.EditFilter(CType(Me.afPivot.DataSource, afDataObject).RecordSource.ViewName, Nothing, Nothing)
            fdlg.ShowDialog()
            If fdlg.DialogResult = System.Windows.Forms.DialogResult.OK Then
            End If
        Else
            MsgBox("Record source not set", MsgBoxStyle.Critical)
        End If

    End Sub

End Class
End Namespace
