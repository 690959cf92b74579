' Shows a searchable grid of rows from a lookup's record source and writes the picked row's value
' back into the editor that owns the lookup. On Load, the record source's filter is saved, the
' data is loaded, and each column's display settings are copied from the select column
' definitions. Enter in the search box or the refresh button turns the search text into a filter
' through WhereStatement, then calls ReloadData(False). ReloadData replaces <%name%> placeholders
' in the where clause with values read from controls on the owner's form, and it queries again
' only when the where clause, the filter or ForceReloadPopup calls for it. Releasing the mouse on
' a row, or pressing Return or Space, passes the focused row to SetPopupValue, which sets the
' owner's value and raises EditValueChangedAf.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports Braletix.Common.Data
Imports Braletix.Common.Data.Columns
Imports Braletix.Win.Data
Imports System.ComponentModel


Namespace Controls.Utils.afGridLookup
Public Class afGridLookupContainer

    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Raised after a row is picked; the ConvertEventArgs carries the picked DataRow as its value,
    ''' with DataRow as its type.
    ''' </summary>
    Public Event EditValueChangedAf(ByVal sender As Object, ByVal e As ConvertEventArgs)

    Private gMouseClicked As Boolean = False
    Private gButtonEdit As afGridLookupRepositoryItem
    Private gRecordSource As afRecordSource
    ''' <summary>
    ''' Filter string the record source had when the popup loaded; it is restored whenever the
    ''' search box is empty or ReloadData resets the filter.
    ''' </summary>
    Private gOriginalFilter As String
    ''' <summary>
    ''' Search text last applied or used for a pick; the refresh button compares it with the current
    ''' text to choose between filtering again and a plain requery.
    ''' </summary>
    Private gPrevFilter As String
    ''' <summary>
    ''' Where clause of the last query, after placeholder substitution; ReloadData skips the query
    ''' when it has not changed.
    ''' </summary>
    Private gPrevWhere As String

    ''' <summary>
    ''' Row set by SetPopupValue; it stays Nothing until a row is picked.
    ''' </summary>
    Private gSelectedRow As DataRow
    Public Property SelectedRow() As DataRow
        Get
            Return gSelectedRow
        End Get
        Set(ByVal Value As DataRow)
            gSelectedRow = Value
        End Set
    End Property

    ''' <summary>
    ''' The record source is read again in Load, so a record source assigned to the item after
    ''' construction is still the one used.
    ''' </summary>
    Public Sub New(ByRef pButtonEdit As afGridLookupRepositoryItem)
        MyBase.New()
        gButtonEdit = pButtonEdit
        gRecordSource = gButtonEdit.RecordSource
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Runs on mouse release over the grid. Only a hit on a row with a handle of zero or more picks
    ''' a row; headers and empty space give negative handles and are ignored.
    ''' </summary>
    Private Sub AfGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles afGridView1.MouseUp

        Dim _HitInfo As GridHitInfo = New GridHitInfo
        _HitInfo = afGridView1.CalcHitInfo(e.X, e.Y)

        If _HitInfo.RowHandle >= 0 Then
            SetPopupValue()
        End If
    End Sub

    Private Sub afLookupForm_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles afGridView1.KeyUp
        If e.KeyCode = Keys.Return Or e.KeyCode = Keys.Space Then
            SetPopupValue()
        End If
    End Sub

    Public Function PreviousSearch()
        Return gPrevFilter
    End Function

    ''' <summary>
    ''' Exits without setting anything or raising the event when no data row is focused. The value
    ''' is taken from the ValueMember column, or from the first column when ValueMember is empty. It
    ''' goes to OwnerEdit when set, otherwise to the OwnerEdit of PopupControl.
    ''' </summary>
    Private Sub SetPopupValue()
        Dim aRow As DataRow = Nothing
        aRow = afGridView1.GetDataRow(afGridView1.FocusedRowHandle)
        If aRow Is Nothing Then Exit Sub
        Me.SelectedRow = aRow
        If Not gButtonEdit Is Nothing Then
            If Not gButtonEdit.OwnerEdit Is Nothing Then
                If Not gButtonEdit.ValueMember Is Nothing AndAlso gButtonEdit.ValueMember <> "" Then
                    gButtonEdit.OwnerEdit.EditValue = aRow.Item(gButtonEdit.ValueMember)
                Else
                    gButtonEdit.OwnerEdit.EditValue = aRow.Item(0)
                End If
            ElseIf Not gButtonEdit.PopupControl Is Nothing AndAlso Not gButtonEdit.PopupControl.OwnerEdit Is Nothing Then
                If Not gButtonEdit.ValueMember Is Nothing AndAlso gButtonEdit.ValueMember <> "" Then
                    gButtonEdit.PopupControl.OwnerEdit.EditValue = aRow.Item(gButtonEdit.ValueMember)
                Else
                    gButtonEdit.PopupControl.OwnerEdit.EditValue = aRow.Item(0)
                End If
            End If
        End If
        ' Keeps the search that led to this pick, so PreviousSearch can return it.
        gPrevFilter = cSearch.EditValue
        Dim e1 As New ConvertEventArgs(aRow, GetType(DataRow))
        RaiseEvent EditValueChangedAf(Me, e1)
    End Sub

    ''' <summary>
    ''' Up or Down in the search box moves focus to the grid, so further arrow keys move through its
    ''' rows.
    ''' </summary>
    Private Sub afGridLookupContainer_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cSearch.KeyDown

        If e.KeyCode = Keys.Down Or e.KeyCode = Keys.Up Then
            afGrid1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The original filter must be saved before ReloadData, because the reset inside ReloadData
    ''' restores it. Each grid column is found by FieldAlias when one is set, otherwise by Name.
    ''' </summary>
    Private Sub afLookupForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        gRecordSource = gButtonEdit.RecordSource
        gOriginalFilter = gRecordSource.FilterString
        Call ReloadData()
        Dim colObj As DevExpress.XtraGrid.Columns.GridColumn = Nothing
        Try
            Dim SCol As afSelectColumn
            For Each SCol In gButtonEdit.RecordSource.SelectColumns
                If String.IsNullOrEmpty(SCol.FieldAlias) Then
                    colObj = DirectCast(afGrid1.Views(0), GridView).Columns(SCol.Name)
                Else
                    colObj = DirectCast(afGrid1.Views(0), GridView).Columns(SCol.FieldAlias)
                End If
                colObj.Width = SCol.DisplayWidth
                colObj.DisplayFormat.FormatType = SCol.DisplayFormatType
                colObj.DisplayFormat.FormatString = SCol.DisplayFormatString
                colObj.AppearanceCell.TextOptions.HAlignment = SCol.DisplayAlignment
                colObj.Visible = Not SCol.Hidden
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' cSearch.Tag saves the filter in place before the change, so ReloadData can see that the
    ''' filter differs and query again. False keeps the new filter and the search text instead of
    ''' resetting them.
    ''' </summary>
    Private Sub cSearch_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cSearch.KeyDown
        If e.KeyCode = Keys.Enter Then
            Dim DataObj As New Braletix.Win.Data.afDataObject
            gRecordSource.SelectColumns.ExcludePrimKey = True
            cSearch.Tag = gRecordSource.FilterString
            If Not gButtonEdit Is Nothing AndAlso cSearch.EditValue <> "" Then
                gRecordSource.FilterString = WhereStatement(cSearch.EditValue)
            Else
                gRecordSource.FilterString = gOriginalFilter
            End If
            gPrevFilter = cSearch.EditValue
            ReloadData(False)
        End If
    End Sub

    ''' <summary>
    ''' Only sets the text; no filtering happens until Enter or the refresh button.
    ''' </summary>
    Public Sub SetSearchValue(ByVal pSearch As String)
        cSearch.Text = pSearch
    End Sub

    ''' <summary>
    ''' With the default True, the filter is reset to the original one and the search box is
    ''' cleared, while Tag keeps the filter that was active. The record source's where clause is
    ''' never changed here, so its placeholders stay available for the next call.
    ''' </summary>
    Public Sub ReloadData(Optional ByVal pResetFilter As Boolean = True)
        Dim DataObj As New Braletix.Win.Data.afDataObject
        gRecordSource.SelectColumns.ExcludePrimKey = True
        If pResetFilter Then
            cSearch.Tag = gRecordSource.FilterString
            gRecordSource.FilterString = gOriginalFilter
            cSearch.Text = ""
        End If
        Dim aWhereClause As String = gRecordSource.WhereClause

        If aWhereClause IsNot Nothing AndAlso aWhereClause <> "" AndAlso aWhereClause.Contains("<%") Then
            ' Example: "A = '<%cCust%>' AND B = '<%grid1.Code%>'" splits on ">" into "A =
            ' '<%cCust%", "' AND B = '<%grid1.Code%" and "'". The text after the last "<", with
            ' "%" removed, gives the names cCust and grid1.Code. A piece with no "<" yields its
            ' whole text as the name.
            Dim aArray() As String = aWhereClause.Split(">")
            For aCnt As Integer = 0 To aArray.Length - 1


                Dim aControlStr As String = aArray(aCnt).Substring(aArray(aCnt).LastIndexOf("<") + 1).Replace("%", "")
                Dim aControl As Object = Nothing
                Dim aValue As String = ""
                ' In the standalone-editor case, the owner's form is searched recursively. For a
                ' dotted name, the part before the dot names the control and the part after it
                ' names the column in that grid's current row. Single quotes in the value are
                ' doubled before it replaces the placeholder.
                If Not gButtonEdit.OwnerEdit Is Nothing AndAlso aControlStr.Length > 0 Then
                    If Not gButtonEdit.OwnerEdit Is Nothing AndAlso Not aControlStr.Contains(".") Then
                        If gButtonEdit.OwnerEdit.FindForm.Controls.Find(aControlStr, True).Length > 0 Then
                            aControl = gButtonEdit.OwnerEdit.FindForm.Controls.Find(aControlStr, True)(0)
                        End If
                    ElseIf aControlStr.Contains(".") Then
                        If gButtonEdit.OwnerEdit.FindForm.Controls.Find(aControlStr.Split(".")(0), True).Length > 0 Then
                            aControl = gButtonEdit.OwnerEdit.FindForm.Controls.Find(aControlStr.Split(".")(0), True)(0)
                        End If
                    End If
                    aValue = GetControlValue(aControl, aControlStr)
                    If Not aValue Is Nothing Then
                        aWhereClause = aWhereClause.Replace("<%" & aControlStr & "%>", Replace(aValue, "'", "''"))
                    End If
                ElseIf Not gButtonEdit.PopupControl Is Nothing AndAlso aControlStr.Length > 0 Then
                    'this is to handle table lookups
                    Try
                        ' In the grid-cell case, the form is reached through the grid that
                        ' contains the popup's owner editor. Any exception here is caught, and
                        ' that placeholder stays unreplaced.
                        Dim aFieldName As String
                        If aControlStr.Contains(".") Then
                            aFieldName = aControlStr.Split(".")(1)
                        Else
                            aFieldName = aControlStr
                        End If
                        If CType(gButtonEdit.PopupControl.OwnerEdit.Parent, Braletix.Win.Controls.afGrid).Views(0).GridControl.FindForm.Controls.Find(aControlStr.Split(".")(0), True).Length > 0 Then

                            aControl = CType(gButtonEdit.PopupControl.OwnerEdit.Parent, Braletix.Win.Controls.afGrid).Views(0).GridControl.FindForm.Controls.Find(aControlStr.Split(".")(0), True)(0)
                            If aValue Is Nothing Or aValue = "" Then
                                aValue = GetControlValue(aControl, aControlStr)
                            End If
                            aWhereClause = aWhereClause.Replace("<%" & aControlStr & "%>", Replace(aValue, "'", "''"))

                        End If
                    Catch ex As Exception

                    End Try
                End If
            Next
        End If

        ' The query is skipped only when the substituted where clause matches the last query, a
        ' query has already run, ForceReloadPopup is off, and the filter equals the one saved in
        ' cSearch.Tag. Example: reopening the popup with the same form values and no search reuses
        ' the loaded rows.
        If gPrevWhere = aWhereClause AndAlso Not gPrevWhere Is Nothing AndAlso Not gButtonEdit.ForceReloadPopup _
            AndAlso StrComp(cSearch.Tag, gRecordSource.FilterString) = 0 Then
            'do nothing 
        Else
            ' A separate record source gets the substituted where clause, so the shared one keeps
            ' its placeholders while keeping columns, ordering, grouping and limits.
            Dim aRecordsource As New afRecordSource
            aRecordsource.SelectColumns = gRecordSource.SelectColumns
            aRecordsource.WhereClause = aWhereClause
            aRecordsource.FilterString = gRecordSource.FilterString
            aRecordsource.OrderByColumns = gRecordSource.OrderByColumns
            aRecordsource.GroupByColumns = gRecordSource.GroupByColumns
            aRecordsource.MaxRecords = gRecordSource.MaxRecords
            aRecordsource.ViewName = gRecordSource.ViewName
            aRecordsource.IgnoreDesignTimeMaxRecords = gRecordSource.IgnoreDesignTimeMaxRecords
            aRecordsource.DistinctRows = gRecordSource.DistinctRows
            DataObj.RecordSource = aRecordsource
            DataObj.RefreshDataSource()
            afGrid1.DataSource = DataObj
            gPrevWhere = aWhereClause
        End If
        ' Selecting all the text lets the next keystroke replace the previous search.
        cSearch.Focus()
        cSearch.SelectAll()
    End Sub

    ''' <summary>
    ''' Returns the edit value as a string for the listed editor types. For an afGrid, it returns
    ''' the named column of the current row, which requires a dotted name. It returns Nothing for a
    ''' null control, another control type, or a grid with no current row.
    ''' </summary>
    Private Function GetControlValue(ByVal pControl As Control, ByVal pControlName As String) As Object
        Dim aValue As Object = Nothing
        If TypeOf pControl Is DevExpress.XtraEditors.TextEdit Then
            aValue = Convert.ToString(CType(pControl, DevExpress.XtraEditors.TextEdit).EditValue)
        ElseIf TypeOf pControl Is DevExpress.XtraEditors.TextEdit Then
            aValue = Convert.ToString(CType(pControl, DevExpress.XtraEditors.TextEdit).EditValue)
        ElseIf TypeOf pControl Is Braletix.Win.Controls.afGridLookup Then
            aValue = Convert.ToString(CType(pControl, Braletix.Win.Controls.afGridLookup).EditValue)
        ElseIf TypeOf pControl Is DevExpress.XtraEditors.ComboBoxEdit Then
            aValue = Convert.ToString(CType(pControl, DevExpress.XtraEditors.ComboBoxEdit).EditValue)
        ElseIf TypeOf pControl Is Braletix.Win.Controls.afGrid Then
            Dim dso As afDataObject = CType(pControl, Braletix.Win.Controls.afGrid).DataSource
            If dso.Current IsNot Nothing Then
                Dim aDataRow As DataRow = CType(dso.Current, DataRowView).Row
                aValue = Convert.ToString(aDataRow.Item(pControlName.Split(".")(1)))
            End If
        End If
        Return aValue
    End Function

    ''' <summary>
    ''' Splits the search text into terms at spaces and plus signs outside double quotes. Each
    ''' non-empty term becomes a group that ORs a LIKE N'%term%' test over every select column
    ''' except PrimKey, and the groups are joined with AND. Example: red "big box" gives red and big
    ''' box, each becoming one group. If every term is empty, the result is Nothing.
    ''' </summary>
    Private Function WhereStatement(ByVal pValue As String)
        Dim lValue As String = Nothing

        Dim sCollection As New System.Collections.Specialized.StringCollection
        If InStr(cSearch.Text, " ") > 0 Or InStr(cSearch.Text, "+") > 0 Then
            Dim quote As Boolean = False
            Dim aCnt As Integer = 1
            Dim aStart As Integer = 1
            Dim first As Boolean = True
            ' aCnt is the 1-based position of the current character for Mid. At a separator, the
            ' text from aStart up to the character before it becomes a term.
            For Each aChar As Char In cSearch.Text ' Loop through all characters.
                If CStr(aChar) = """" Then quote = Not quote
                If Not quote And (CStr(aChar) = " " Or CStr(aChar) = "+") Then
                    sCollection.Add(Trim(Mid(cSearch.Text, aStart, aCnt - aStart)))
                    first = True
                    aStart = aCnt + 1
                End If
                aCnt += 1
            Next
            ' Adds the text after the last separator as the final term.
            sCollection.Add(Trim(Mid(cSearch.Text, aStart, aCnt - aStart)))
        Else
            sCollection.Add(pValue)
        End If

        For Each aValue As String In sCollection
            ' Quotes only group words into one term during the split; they are removed before
            ' matching.
            aValue = Replace(aValue, """", "")
            If Not String.IsNullOrEmpty(aValue) Then
                If lValue Is Nothing Then
                    lValue += "("
                Else
                    lValue += " AND ("
                End If
                If Not gRecordSource.SelectColumns Is Nothing Then
                    Dim aCnt As Integer = 0
                    For aColumnIndex As Integer = 0 To gRecordSource.SelectColumns.Count - 1
                        If Not gRecordSource.SelectColumns(aColumnIndex).Name.Equals("PrimKey", StringComparison.InvariantCultureIgnoreCase) Then
                            If aCnt = 0 Then
                                lValue += gRecordSource.SelectColumns(aColumnIndex).Name &
                                    " like N'%" & aValue.Replace("'", "''") & "%'"
                            Else
                                lValue += " OR " & gRecordSource.SelectColumns(aColumnIndex).Name &
                                    " like N'%" & aValue.Replace("'", "''") & "%'"
                            End If
                            aCnt += 1
                        End If
                    Next
                End If
                lValue += ")"
            End If
        Next
        Return lValue
    End Function

    ''' <summary>
    ''' When the text differs from the last applied search, the filter is rebuilt as on Enter.
    ''' Otherwise the current data source is queried again without rebuilding the record source or
    ''' substituting placeholders.
    ''' </summary>
    Private Sub PictureEdit1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cRefreshBttn.Click
        If StrComp(gPrevFilter, cSearch.Text) <> 0 Then
            cSearch.Tag = gRecordSource.FilterString
            If Not gButtonEdit Is Nothing AndAlso cSearch.EditValue <> "" Then
                gRecordSource.FilterString = WhereStatement(cSearch.EditValue)
            Else
                gRecordSource.FilterString = gOriginalFilter
            End If
            gPrevFilter = cSearch.EditValue
            ReloadData(False)
        Else
            afGrid1.DataSource.RefreshDataSource()
        End If
        cSearch.Focus()
    End Sub

End Class
End Namespace
