' A modal Windows Forms dialog that edits the settings of a grid lookup editor: its record source,
' value member, row count, popup width, data binding, control name, and each column's width,
' format, alignment and hidden flag. Execute builds the dialog from the current settings and shows
' it. The Load handler copies those settings into the editors, fills the data-source, data-member
' and value-member lists and the one-row width grid, and then wires the grid and lookup events.
' Column edits go into gTempCollection and the width grid. cOk_Click validates the inputs and
' writes everything back into the public properties, which the caller reads after the dialog
' closes.
Imports Braletix.Common.Data
Imports Braletix.Common.Data.Columns
Imports Braletix.Win.Data
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Base
Namespace Controls.Utils.afGridLookup
Public Class afGridLookupDesigner
    ''' <summary>
    ''' Working copies of the lookup settings. Load pushes them into the editors and cOk_Click
    ''' overwrites them from the editors.
    ''' </summary>
    Private gRecordSource As Braletix.Common.Data.afRecordSource
    Private gValueMember As String
    Private gRows As Integer
    Private gPopUpWidth As Integer

    ''' <summary>
    ''' Components of the hosting container. LoadMasterRecordData lists the afDataObject members of
    ''' this collection as binding sources, and cDataMember_EditValueChanged scans it for name
    ''' clashes. Nothing skips both.
    ''' </summary>
    Private gComponentCollection As System.ComponentModel.ComponentCollection
    ''' <summary>
    ''' Binding of the edited control's EditValue. cOk_Click replaces it with a new Binding or with
    ''' Nothing.
    ''' </summary>
    Private gDataBinding As System.Windows.Forms.Binding
    Private gControlName As String
    ''' <summary>
    ''' When set, Load disables the value member editor. gDisableDataSource disables the data
    ''' source, data member and name editors.
    ''' </summary>
    Private gDisableValueMember As Boolean
    Private gDisableDataSource As Boolean
    Private gForcePopupReload As Boolean
    Private gChanged As Object = False

    ''' <summary>
    ''' Working list of select columns behind the width grid. FillColumnsWidthTable builds it from
    ''' RecordSource, FieldsGridChanged adds, removes and reorders entries, FillListBoxes clears it
    ''' when another view is picked, and cOk_Click uses it as the final column list when it is not
    ''' empty.
    ''' </summary>
    Private gTempCollection As afSelectColumnCollection = Nothing

    Public Property RecordSource() As Braletix.Common.Data.afRecordSource
        Get
            Return gRecordSource
        End Get
        Set(ByVal value As Braletix.Common.Data.afRecordSource)
            gRecordSource = value
        End Set
    End Property
    Public Property ForcePopupReload() As Boolean
        Get
            Return gForcePopupReload
        End Get
        Set(ByVal value As Boolean)
            gForcePopupReload = value
        End Set
    End Property

    Public Property ControlName() As String
        Get
            Return gControlName
        End Get
        Set(ByVal value As String)
            gControlName = value
        End Set
    End Property

    Public Property ValueMember() As String
        Get
            Return gValueMember
        End Get
        Set(ByVal value As String)
            gValueMember = value
        End Set
    End Property

    Public Property Rows() As Integer
        Get
            Return gRows
        End Get
        Set(ByVal value As Integer)
            gRows = value
        End Set
    End Property

    Public Property PopUpWidth() As Integer
        Get
            Return gPopUpWidth
        End Get
        Set(ByVal value As Integer)
            gPopUpWidth = value
        End Set
    End Property

    Public Property DataBinding() As System.Windows.Forms.Binding
        Get
            Return gDataBinding
        End Get
        Set(ByVal value As System.Windows.Forms.Binding)
            gDataBinding = value
        End Set
    End Property

    ''' <summary>
    ''' Only stores the arguments; every editor is filled later by the Load handler.
    ''' </summary>
    Public Sub New(ByVal pRecordSouce As Braletix.Common.Data.afRecordSource, ByVal pValueMember As String, ByVal pRows As String, ByVal pPopUpWidth As Integer, _
                   ByVal pDataMember As System.Windows.Forms.Binding, ByVal pComponentCollection As System.ComponentModel.ComponentCollection, _
                   ByVal pControlName As String, ByVal pForcePopupReload As Boolean, Optional ByVal pDisableValueMember As Boolean = False, _
                   Optional ByVal pDisableDataSource As Boolean = False)

        gRecordSource = pRecordSouce
        gValueMember = pValueMember
        gPopUpWidth = pPopUpWidth
        gComponentCollection = pComponentCollection
        gDataBinding = pDataMember
        ' pRows arrives as text, and CInt throws when it is not numeric.
        gRows = CInt(pRows)
        gControlName = pControlName
        gDisableValueMember = pDisableValueMember
        gDisableDataSource = pDisableDataSource
        gForcePopupReload = pForcePopupReload
        '
        ' This call is required by the Windows Form Designer.
        '
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The record source control is initialized before the lists are filled. The handlers are
    ''' attached last, so the initial filling of grids and lookups does not also run
    ''' CellWidthChanged, FillListBoxes or FieldsGridChanged.
    ''' </summary>
    Private Sub SmartTag_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        afRecordSourceControl.RecordSource = gRecordSource
        cValueMember.Text = ValueMember
        cForceReload.Checked = gForcePopupReload

        cRows.Text = Rows
        cPopupWidth.Text = PopUpWidth

        ' With no control name the name editor stays disabled, and cDataMember_EditValueChanged
        ' never suggests a name.
        If Not ControlName Is Nothing Then
            cName.Text = ControlName
            cName.Enabled = True
        Else
            cName.Enabled = False
        End If

        afRecordSourceControl.Initialize()
        If Not gComponentCollection Is Nothing Then
            LoadMasterRecordData(gComponentCollection)
        End If

        If Not gDataBinding Is Nothing Then
            ' The binding's source must be an afDataObject, otherwise the cast throws. Setting
            ' cDataSource raises cDataSource_EditValueChanged, which fills the data member list
            ' before the bound field is shown.
            cDataSource.EditValue = CType(gDataBinding.DataSource, afDataObject)
            cDataMember.Text = gDataBinding.BindingMemberInfo.BindingField
        End If

        ' Nothing arguments are passed because this method is also the lookup's EditValueChanged
        ' handler.
        FillListBoxes(Nothing, Nothing)

        If Me.gDisableDataSource Then
            cDataSource.Enabled = False
            cDataMember.Enabled = False
            cName.Enabled = False
        End If
        If Me.gDisableValueMember Then
            cValueMember.Enabled = False
        End If

        FillColumnsWidthTable()
        ' Sizes the left panel to stand for the popup width, less half the splitter and one pixel.
        ' For example, PopUpWidth 400 with a 6-pixel splitter gives 400 - 3 - 1 = 396.
        SplitContainerControl1.Panel1.Width = PopUpWidth - SplitContainerControl1.SplitterBounds.Width / 2 - 1
        SplitContainerControl1.SplitterPosition = SplitContainerControl1.Panel1.Width
        ' Dragging a column border in the width grid rescales the stored widths through
        ' CellWidthChanged.
        AddHandler CType(cColumnsWidth.Views(0), DevExpress.XtraGrid.Views.Grid.GridView).ColumnWidthChanged, AddressOf CellWidthChanged
        AddHandler Me.afRecordSourceControl.cSelectViewLookUp.EditValueChanged, AddressOf FillListBoxes
        ' CellValueChanging fires before the edited value reaches the fields table, so
        ' FieldsGridChanged takes the new value from e.Value rather than from the row.
        AddHandler CType(Me.afRecordSourceControl.cFieldsGrid.Views(0), DevExpress.XtraGrid.Views.Grid.GridView).Columns(3).View.CellValueChanging, AddressOf FieldsGridChanged
    End Sub

    ''' <summary>
    ''' A failed check shows a message and returns without setting DialogResult, so the dialog stays
    ''' open. RecordSource has already been replaced from the record source control by then.
    ''' </summary>
    Private Sub cOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cOk.Click
        RecordSource = afRecordSourceControl.GetRecordSourceWithValues
        Try
            gRows = CInt(cRows.Text)
        Catch ex As Exception
            XtraMessageBox.Show("The number of rows must be a number")
            Exit Sub
        End Try
        ' The typed value member is first looked up as a column name; if that finds nothing, it
        ' must match a column alias. When a found column has an alias, the alias is stored: a
        ' column CustomerID aliased ID stores ID.
        If RecordSource.SelectColumns(cValueMember.Text) Is Nothing Then
            If ColumnWithAliasExist(cValueMember.Text) Then
                ValueMember = cValueMember.Text
            Else
                XtraMessageBox.Show("The ValueMember points to a column that does not exist in the record source")
                Exit Sub
            End If
        Else
            If RecordSource.SelectColumns(cValueMember.Text).FieldAlias = String.Empty Then
                ValueMember = cValueMember.Text
            Else
                ValueMember = RecordSource.SelectColumns(cValueMember.Text).FieldAlias
            End If
        End If
        Try
            PopUpWidth = CInt(cPopupWidth.Text)
        Catch ex As Exception
            XtraMessageBox.Show("The popup width must be a number")
            Exit Sub
        End Try
        gForcePopupReload = cForceReload.Checked
        ' Selecting an afDataObject yields a binding of EditValue to the chosen data member with
        ' formatting enabled. Choosing "(none)" or making no selection clears the binding.
        If TypeOf cDataSource.SelectedItem Is afDataObject Then
            gDataBinding = New System.Windows.Forms.Binding("EditValue", cDataSource.SelectedItem, cDataMember.Text, True)
        Else
            gDataBinding = Nothing
        End If
        ' Setting DialogResult closes the modal form only after this handler returns, so the name
        ' and column list below are still saved.
        DialogResult = Windows.Forms.DialogResult.OK
        ControlName = cName.Text
        ' Nothing orders the columns currently held by the record source control. An empty working
        ' list keeps the columns taken from GetRecordSourceWithValues at the top of this handler.
        If gTempCollection Is Nothing Then
            RecordSource.SelectColumns = GetColumnOrdered(afRecordSourceControl.GetRecordSourceWithValues.SelectColumns)
        ElseIf gTempCollection.Count > 0 Then
            RecordSource.SelectColumns = GetColumnOrdered(gTempCollection)
        End If
    End Sub

    ''' <summary>
    ''' StrComp returns 0 only when the alias equals the text. Each select column is reached
    ''' late-bound through Object.
    ''' </summary>
    Private Function ColumnWithAliasExist(ByVal pAlias As String) As Boolean
        Dim lItem As Object
        For Each lItem In RecordSource.SelectColumns
            If StrComp(pAlias, lItem.FieldAlias) = 0 Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub cCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Lists the columns of the data object's DataTable as bindable members, skipping primkey in
    ''' any letter case. DataSource must be a DataTable or the cast throws; a null object or a null
    ''' source leaves the list empty.
    ''' </summary>
    Private Sub FillDataMemberList(ByVal pComponent As Object)
        Dim lDataObject As afDataObject = CType(pComponent, Braletix.Win.Data.afDataObject)
        Dim lColumn As DataColumn
        cDataMember.Properties.Items.Clear()
        If Not lDataObject Is Nothing AndAlso _
        Not lDataObject.DataSource Is Nothing Then
            For Each lColumn In CType(lDataObject.DataSource, DataTable).Columns
                If Not lColumn.ColumnName.ToLower = "primkey" Then
                    cDataMember.Properties.Items.Add(lColumn.ColumnName)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' "(none)" comes first, followed by each afDataObject in container order. Components of other
    ''' types are ignored.
    ''' </summary>
    Private Sub LoadMasterRecordData(ByVal pComponentList As System.ComponentModel.ComponentCollection)
        With cDataSource.Properties
            .Items.Add("(none)")
            Dim i As Integer
            For i = 0 To pComponentList.Count - 1
                If TypeOf pComponentList(i) Is Braletix.Win.Data.afDataObject Then
                    .Items.Add(pComponentList(i))
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Runs only while a view is selected. It clears the working column list and the width grid,
    ''' then queries the view's column metadata, sorted by column_id and capped at 1500 rows. It
    ''' then refills the value member list from RecordSource's select columns, preferring each alias
    ''' over the name.
    ''' </summary>
    Private Sub FillListBoxes(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not afRecordSourceControl.cSelectViewLookUp.Text = "" Then

            If Not gTempCollection Is Nothing Then
                gTempCollection.Clear()
                cColumnsWidth.DataSource.Rows.Clear()
                CType(cColumnsWidth.Views(0), DevExpress.XtraGrid.Views.Grid.GridView).Columns.Clear()
            End If

            Dim lRecordSource As New Braletix.Common.Data.afRecordSource
            lRecordSource.SelectColumns.Add("name")
            lRecordSource.SelectColumns.Add("TypeName")
            lRecordSource.SelectColumns.Add("max_length")
            lRecordSource.SelectColumns.Add("is_nullable")
            lRecordSource.SelectColumns.ExcludePrimKey = True
            lRecordSource.OrderByColumns.Add("column_id", Braletix.Common.Data.Utils.eDescAsc.Asc)
            lRecordSource.ViewName = "sviw_System_ViewsColumns"
            ' Single quotes in the view name are doubled so the name stays inside the quoted
            ' literal: a'b becomes 'a''b'.
            lRecordSource.WhereClause = "ViewName='" & afRecordSourceControl.cSelectViewLookUp.Text.Replace("'", "''") & "'"
            lRecordSource.MaxRecords = 1500
            lRecordSource.IgnoreDesignTimeMaxRecords = True

            Dim lDataTable As DataTable = Nothing
            Try
                lDataTable = afAccessLayer.GetData(lRecordSource)
                cValueMember.Properties.Items.Clear()
                Dim lItem As Object
                lItem = RecordSource.SelectColumns
                Dim i As Integer
                For i = 0 To RecordSource.SelectColumns.Count - 1
                    If Not String.IsNullOrEmpty(RecordSource.SelectColumns(i).FieldAlias) Then
                        cValueMember.Properties.Items.Add(RecordSource.SelectColumns(i).FieldAlias)
                    Else
                        cValueMember.Properties.Items.Add(RecordSource.SelectColumns(i).Name)
                    End If
                Next
            Catch vException As Exception
                ' If GetData throws, the value member list is left as it was, because it is
                ' cleared only after the query returns.
                CR3.HandleException(vException)
            End Try
        End If
    End Sub

    Private Sub cDataSource_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cDataSource.EditValueChanged
        ' "(none)" clears the member list; any other item is an afDataObject added by
        ' LoadMasterRecordData.
        If CType(sender, DevExpress.XtraEditors.ComboBoxEdit).EditValue.ToString <> "(none)" Then
            FillDataMemberList(CType(sender, DevExpress.XtraEditors.ComboBoxEdit).EditValue)
        Else
            cDataMember.Properties.Items.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Bumps a trailing digit or appends 1. cAmount1 gives cAmount2, and cAmount9 gives cAmount10.
    ''' For cAmount, Integer.Parse fails on "t" and the result is cAmount1.
    ''' </summary>
    Private Function GetName(ByVal pValue As String)
        Try
            Dim lTemp As Integer = Integer.Parse(pValue.Substring(pValue.Length - 1))
            GetName = pValue.Substring(0, pValue.Length - 1) & CStr(lTemp + 1)
        Catch ex As Exception
            GetName = pValue & "1"
        End Try
    End Function

    Private Sub cDataMember_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cDataMember.EditValueChanged
        ' Records whether any component already uses the suggested name, so the plain name is
        ' offered only when there is no clash.
        Dim pFound As Boolean = False
        If Not gComponentCollection Is Nothing Then
            Dim i As Integer
            For i = 0 To gComponentCollection.Count - 1
                ' A new name is suggested only when ControlName is set and does not already start with "c".
                ' The suggested name is "c" plus the chosen field, bumped by GetName when another
                ' component already uses that name.
                If (gComponentCollection(i).Site.Container.Components(i).Site.Name = "c" & CType(sender, DevExpress.XtraEditors.ComboBoxEdit).EditValue And "c" & CType(sender, DevExpress.XtraEditors.ComboBoxEdit).EditValue <> ControlName) AndAlso _
                Not ControlName Is Nothing AndAlso Not ControlName.StartsWith("c") Then
                    cName.Text = GetName("c" & CType(sender, DevExpress.XtraEditors.ComboBoxEdit).EditValue)
                    pFound = True
                End If
            Next
            ' With no clash, "c" plus the field name is suggested and gChanged is set.
            If pFound = False AndAlso Not ControlName Is Nothing AndAlso Not ControlName.StartsWith("c") Then
                gChanged = True
                cName.Text = "c" & CType(sender, DevExpress.XtraEditors.ComboBoxEdit).EditValue
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the dialog and shows it modally. The caller checks DialogResult and reads the
    ''' properties from the returned form.
    ''' </summary>
    Public Shared Function Execute(ByVal pRecordSouce As Braletix.Common.Data.afRecordSource, ByVal pValueMember As String, ByVal pRows As String, _
    ByVal pPopUpWidth As Integer, ByVal pDataMember As System.Windows.Forms.Binding, ByVal pComponentCollection As System.ComponentModel.ComponentCollection, _
    ByVal pControlName As String, ByVal pDisableValueMember As Boolean, ByVal pDisableDataSource As Boolean, ByVal pForceReloadPopup As Boolean) As afGridLookupDesigner

        ' The force-reload flag is passed ahead of the two disable flags to match the
        ' constructor's parameter order.
        Execute = New afGridLookupDesigner(pRecordSouce, pValueMember, pRows, pPopUpWidth, pDataMember, pComponentCollection, pControlName, pForceReloadPopup, pDisableValueMember, pDisableDataSource)
        Execute.ShowDialog()
    End Function

    ''' <summary>
    ''' Reacts only to the select checkbox column of the fields grid. It updates the working column
    ''' list, builds a one-row table whose columns are the chosen fields, rebinds the width grid to
    ''' that table, rescales the widths and refills the value member list with the new column names.
    ''' </summary>
    Private Sub FieldsGridChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs)
        If e.Column.Name = "colSelect" Then
            Try
                Dim lView As DevExpress.XtraGrid.Views.Grid.GridView = CType(cColumnsWidth.Views(0), DevExpress.XtraGrid.Views.Grid.GridView)
                Dim lTable As DataTable = CType(CType(sender, DevExpress.XtraGrid.Views.Grid.GridView).GridControl.DataSource, DataTable)
                ' Rows that were ticked before this change; the row being edited is handled
                ' separately below, using e.Value.
                Dim lRows() = lTable.Select("Select = True")
                Dim lTempTable As New DataTable

                If gTempCollection Is Nothing Then
                    gTempCollection = afRecordSourceControl.GetRecordSourceWithValues.SelectColumns
                End If

                ' Ordering first captures the current grid order, captions and widths into the
                ' working list before the grid columns are rebuilt.
                gTempCollection = GetColumnOrdered(gTempCollection)

                AddRemoveItem(lTable.Rows(e.RowHandle), e.Value) ' This method adds or removes the row from the temporary collection used for writing out the recordsource later on


                Dim lItem As afSelectColumn
                For Each lItem In gTempCollection
                    If String.IsNullOrEmpty(lItem.FieldAlias) Then
                        lTempTable.Columns.Add(New DataColumn(lItem.Name))
                    Else
                        lTempTable.Columns.Add(New DataColumn(lItem.FieldAlias))
                    End If
                Next

                Dim i As Integer
                For i = 0 To lRows.Length - 1
                    ' Adds each ticked field that is not yet present under either its name or its
                    ' alias, so an aliased column is not added twice.
                    If Not lTempTable.Columns.Contains(lRows(i).Item("name").ToString) And Not lTempTable.Columns.Contains(lRows(i).Item("alias").ToString) Then
                        lTempTable.Columns.Add(lRows(i).Item("name").ToString, GetType(String))
                    End If
                Next

                ' e.Value is the new checkbox state. Ticking adds the field's column if it is
                ' absent; unticking removes the column whose name equals the field name.
                If e.Value = True Then
                    If Not lTempTable.Columns.Contains(CStr(lTable.Rows(e.RowHandle).Item("name"))) And Not lTempTable.Columns.Contains(lTable.Rows(e.RowHandle).Item("alias").ToString) Then
                        lTempTable.Columns.Add(CStr(lTable.Rows(e.RowHandle).Item("name")), GetType(String))
                    End If
                Else
                    Dim aColumn As DataColumn
                    For Each aColumn In lTempTable.Columns
                        If aColumn.ColumnName = lTable.Rows(e.RowHandle).Item("name").ToString Then
                            lTempTable.Columns.Remove(aColumn)
                            Exit For
                        End If
                    Next
                End If

                ' One row of zeros gives the grid a row to show; DoChangeCellWidth then overwrites
                ' each cell with its scaled width.
                Dim lNewRow(lTempTable.Columns.Count - 1) As Object
                For i = 0 To lTempTable.Columns.Count - 1
                    lNewRow(i) = 0
                Next

                lTempTable.Rows.Add(lNewRow)

                ' The old columns and data source are dropped before binding lTempTable, so the
                ' view's columns come from the new table.
                lView.Columns.Clear()
                lView.GridControl.DataSource = Nothing
                lView.GridControl.DataSource = lTempTable

                DoChangeCellWidth(lView)

                cValueMember.Properties.Items.Clear()

                For Each lTempColumn As DataColumn In lTempTable.Columns
                    cValueMember.Properties.Items.Add(lTempColumn.ColumnName)
                Next

            Catch vException As Exception
                CR3.HandleException(vException)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Builds the width grid from RecordSource as one string column per select column plus a single
    ''' row of display widths. It starts a fresh working list that holds only each column's name.
    ''' Each grid column takes the stored width, format, alignment and alias caption, and its Tag
    ''' keeps the hidden flag. The first column's settings are shown in the side editors.
    ''' </summary>
    Private Sub FillColumnsWidthTable()
        gTempCollection = New afSelectColumnCollection
        Dim lTable As New DataTable
        If Not RecordSource.SelectColumns Is Nothing Then
            ' With zero select columns the array has length 0, and the row that is added is empty.
            Dim lItems(RecordSource.SelectColumns.Count - 1) As Object
            Dim i As Integer
            For i = 0 To RecordSource.SelectColumns.Count - 1
                lTable.Columns.Add(RecordSource.SelectColumns(i).Name, GetType(String))
                gTempCollection.Add(New afSelectColumn(RecordSource.SelectColumns(i).Name))
                lItems(i) = RecordSource.SelectColumns(i).DisplayWidth
            Next
            lTable.Rows.Add(lItems)
            cColumnsWidth.DataSource = lTable
            Dim pCount As Integer = 0
            For Each pItem As afSelectColumn In RecordSource.SelectColumns
                Dim lColumn As DevExpress.XtraGrid.Columns.GridColumn = CType(cColumnsWidth.Views(0), DevExpress.XtraGrid.Views.Grid.GridView).Columns(pItem.Name)
                lColumn.Width = pItem.DisplayWidth

                ' The width grid is read-only, so widths change only by dragging column borders.
                lColumn.View.OptionsBehavior.Editable = False
                lColumn.DisplayFormat.FormatType = CType(pItem.DisplayFormatType, DevExpress.Utils.FormatType)
                lColumn.DisplayFormat.FormatString = pItem.DisplayFormatString
                lColumn.AppearanceCell.TextOptions.HAlignment = CType(pItem.DisplayAlignment, DevExpress.Utils.HorzAlignment)
                lColumn.Tag = pItem.Hidden

                If Not String.IsNullOrEmpty(pItem.FieldAlias) Then
                    lColumn.Caption = pItem.FieldAlias
                End If
                If pCount = 0 Then
                    SetLookupProperties(pItem.DisplayFormatType, pItem.DisplayFormatString, pItem.DisplayAlignment, pItem.Hidden)
                End If
                pCount += 1
            Next


        End If
        DoChangeCellWidth(CType(cColumnsWidth.Views(0), DevExpress.XtraGrid.Views.Grid.GridView))

    End Sub

    Private Sub CellWidthChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.ColumnEventArgs)
        DoChangeCellWidth(CType(e.Column.View, DevExpress.XtraGrid.Views.Grid.GridView))
    End Sub

    ''' <summary>
    ''' Rewrites the single row of the width table with each column's width scaled to the popup
    ''' width. Widths of 100 and 300 with a popup width of 200 total 400, and the row stores 50 and
    ''' 150. A total of zero is treated as 1 so the division is defined. Each column's FieldName
    ''' must be a column of that table.
    ''' </summary>
    Private Sub DoChangeCellWidth(ByVal pGridView As DevExpress.XtraGrid.Views.Grid.GridView)
        Dim lTable As DataTable = CType(cColumnsWidth.DataSource, DataTable)
        Dim lTotal As Integer = 0
        Dim lColumn As DevExpress.XtraGrid.Columns.GridColumn
        For Each lColumn In pGridView.Columns
            lTotal += lColumn.Width
        Next
        If lTotal = 0 Then lTotal = 1

        For Each lColumn In pGridView.Columns
            ' An empty caption falls back to the field name. GetColumnOrdered compares captions
            ' with field names to detect aliases.
            If lColumn.Caption.ToString.Length = 0 Then
                lColumn.Caption = lColumn.FieldName
            End If
            lTable.Rows(0).Item(lColumn.FieldName) = Math.Round(lColumn.Width * (cPopupWidth.EditValue / lTotal), 0)
        Next
    End Sub

    ''' <summary>
    ''' Returns a new list in the grid's visible order. The n-th input entry gives way to the grid
    ''' column at visible index n, which is matched by caption to a current record source field by
    ''' name or alias, or else becomes a new column named after the input entry. If any step throws,
    ''' the input list is returned unchanged.
    ''' </summary>
    Private Function GetColumnOrdered(ByVal vExistingCollection As afSelectColumnCollection)
        ' From existing collection will order according to specific order
        Dim vOrderedCollection As New afSelectColumnCollection

        Dim vLatestRecordSourceFromLookup As Braletix.Common.Data.afRecordSource = afRecordSourceControl.GetRecordSourceWithValues
        Dim vColumn As DevExpress.XtraGrid.Columns.GridColumn
        Try

            Dim TotalCellWidth As Integer = 0
            For Each vColumn In AfGridView1.Columns
                TotalCellWidth += vColumn.Width
            Next
            If TotalCellWidth = 0 Then TotalCellWidth = 1

            Dim vIndex As Integer = 0
            For Each vItem As afSelectColumn In vExistingCollection

                For Each vColumn In AfGridView1.Columns
                    If vIndex = vColumn.VisibleIndex Then

                        Dim vFieldFound As afSelectColumn = Nothing
                        For Each vField As afSelectColumn In vLatestRecordSourceFromLookup.SelectColumns
                            If StrComp(vField.Name, vColumn.Caption) = 0 _
                             Or StrComp(vField.FieldAlias, vColumn.Caption) = 0 Then
                                vFieldFound = vField
                                Exit For
                            End If
                        Next
                        If vFieldFound Is Nothing Then
                            vFieldFound = New afSelectColumn(vItem.Name)
                        End If

                        ' A caption that differs from the field name becomes the alias.
                        If StrComp(vColumn.FieldName, vColumn.Caption) <> 0 Then
                            vFieldFound.FieldAlias = vColumn.Caption
                        End If

                        ' The width is scaled the same way as in DoChangeCellWidth: 100 of a 400
                        ' total with a popup width of 200 stores 50.
                        vFieldFound.DisplayWidth = Math.Round(vColumn.Width * (cPopupWidth.EditValue / TotalCellWidth), 0)
                        vFieldFound.DisplayFormatString = vColumn.DisplayFormat.FormatString
                        vFieldFound.DisplayFormatType = vColumn.DisplayFormat.FormatType
                        vFieldFound.DisplayAlignment = vColumn.AppearanceCell.TextOptions.HAlignment
                        ' A Tag of Nothing, as on columns created by rebinding, converts to False.
                        vFieldFound.Hidden = CType(vColumn.Tag, Boolean)

                        vOrderedCollection.Add(vFieldFound)
                    End If
                Next
                vIndex += 1
            Next

        Catch vException As Exception
            CR3.HandleException(vException)
            vOrderedCollection = vExistingCollection
        End Try
        Return vOrderedCollection
    End Function


    ''' <summary>
    ''' Adding appends a column built from the row's Name and Alias. Removing drops the first entry
    ''' whose name matches and stops there, so only one entry goes.
    ''' </summary>
    Private Sub AddRemoveItem(ByVal pDataRow As DataRow, ByVal pAdd As Boolean)
        If pAdd = True Then
            gTempCollection.Add(New afSelectColumn(pDataRow.Item("Name").ToString, pDataRow.Item("Alias").ToString))
        Else
            Dim i As afSelectColumn
            For Each i In gTempCollection
                If i.Name = pDataRow.Item("Name").ToString Then
                    gTempCollection.Remove(i)
                    Exit Sub
                End If
            Next
        End If
    End Sub

    Private Sub SplitContainerControl1_SplitterMoved(ByVal sender As Object, ByVal e As System.EventArgs) Handles SplitContainerControl1.SplitterMoved
        ' Reverses the Load sizing: the panel width plus 4 becomes the popup width, so a 396-pixel
        ' panel gives 400. DoChangeCellWidth and GetColumnOrdered read that value when they scale
        ' widths.
        Dim vPopupWidth As Integer = SplitContainerControl1.Panel1.Width + 4
        cPopupWidth.EditValue = vPopupWidth
    End Sub

    Private Sub RadioGroup1_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioGroup1.EditValueChanged
        Dim lRadioGroup As DevExpress.XtraEditors.RadioGroup = CType(sender, DevExpress.XtraEditors.RadioGroup)
        Dim lColumn As DevExpress.XtraGrid.Columns.GridColumn = AfGridView1.FocusedColumn
        If Not lColumn Is Nothing Then
            ' The radio value is cast directly to HorzAlignment and applied to the focused column.
            lColumn.AppearanceCell.TextOptions.HAlignment = CType(lRadioGroup.EditValue, DevExpress.Utils.HorzAlignment)
        End If
    End Sub

    Private Sub cFormatType_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cFormatType.EditValueChanged
        Dim lColumn As DevExpress.XtraGrid.Columns.GridColumn = AfGridView1.FocusedColumn
        If Not lColumn Is Nothing Then
            ' "Numeric" and "Date" map to the matching format types; any other value, including
            ' empty, clears formatting. SetLookupProperties performs the reverse mapping.
            Select Case cFormatType.EditValue
                Case "Numeric"
                    lColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
                Case "Date"
                    lColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
                Case Else
                    lColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.None
            End Select
        End If
    End Sub

    Private Sub cFormatString_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cFormatString.SelectedIndexChanged
        Dim lColumn As DevExpress.XtraGrid.Columns.GridColumn = AfGridView1.FocusedColumn
        If Not lColumn Is Nothing Then
            ' Only changing the selection writes the format string; text typed into the editor
            ' without a selection change is not applied.
            lColumn.DisplayFormat.FormatString = cFormatString.EditValue
        End If
    End Sub

    Private Sub AfGridView1_FocusedColumnChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.FocusedColumnChangedEventArgs) Handles AfGridView1.FocusedColumnChanged
        If Not e.FocusedColumn Is Nothing Then
            ' Shows the focused column's format, alignment and hidden flag in the side editors.
            ' Setting those editors raises their change handlers, which write the same values back
            ' to this column.
            SetLookupProperties(e.FocusedColumn.DisplayFormat.FormatType, e.FocusedColumn.DisplayFormat.FormatString, e.FocusedColumn.AppearanceCell.TextOptions.HAlignment, CType(e.FocusedColumn.Tag, Boolean))
        End If
    End Sub

    ''' <summary>
    ''' The numeric alignment is used as the radio item index, so the radio items must follow
    ''' HorzAlignment's order. Format types other than Numeric, DateTime or None leave cFormatType
    ''' unchanged.
    ''' </summary>
    Private Sub SetLookupProperties(ByVal pFormatType As Integer, ByVal pFormatString As String, ByVal pAlignment As Integer, ByVal pHidden As Boolean)

        Select Case pFormatType
            Case DevExpress.Utils.FormatType.Numeric
                cFormatType.EditValue = "Numeric"
            Case DevExpress.Utils.FormatType.DateTime
                cFormatType.EditValue = "Date"
            Case DevExpress.Utils.FormatType.None
                cFormatType.EditValue = Nothing
        End Select

        cFormatString.EditValue = pFormatString
        RadioGroup1.SelectedIndex = pAlignment
        cHidden.Checked = pHidden

    End Sub

    Private Sub cVisible_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cHidden.CheckedChanged
        Dim lColumn As DevExpress.XtraGrid.Columns.GridColumn = AfGridView1.FocusedColumn
        If Not lColumn Is Nothing Then
            ' The hidden flag stays in the column's Tag until GetColumnOrdered copies it into the
            ' select column.
            lColumn.Tag = cHidden.Checked
        End If
    End Sub

End Class
End Namespace
