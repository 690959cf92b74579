' Adds a record navigator to a form. It combines a DevExpress DataNavigator bound to an
' afDataObject with a free-text search box, a dropdown of saved filters, a label showing the
' active filter, and custom buttons for the record limit, filter editing, sort order, reload, the
' default filter and record info. Every source of a filter (search text, saved filter, edit-filter
' dialog, stored default) ends up in RecordSource.FilterString and, for most paths, in a
' RefreshDataSource call with IsDataNavigatorFilter raised just around it. The record source's
' FilterChanged event keeps the label and the cached gFilterString current. Field names and their
' aliases are translated both ways through a lazily loaded alias table.
Imports DevExpress.XtraEditors

Namespace Controls
<System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.BindingNavigator))> _
Public Class afDataNavigatorControl
    Inherits System.Windows.Forms.UserControl

    Private gParseEditValueFirstRun As Boolean = True
    Private gFilterSet As Boolean
    ''' <summary>
    ''' Project and form keys for the per-user default filter. LoadInitialFilter derives them from
    ''' the parent form's type name, and SetDefaultFilter reuses them as the stored key.
    ''' </summary>
    Private gProjectName As String
    Private gForm As String


    ''' <summary>
    ''' Last filter applied through this control. The FilterChanged handler, the search box and
    ''' LoadInitialFilter all write it, and afReloadData applies it again.
    ''' </summary>
    Private gFilterString As String = String.Empty

    ''' <summary>
    ''' Alias rows (FieldName to FieldAlias) for the bound view. They are loaded on the first
    ''' translation and then kept, so they always describe the view that was bound at that moment.
    ''' </summary>
    Private gFieldAliases As DataTable

    Private gEnableSearch As Boolean = True
    Private gEnableRecordCounter As Boolean = True
    Private gFields As afFilterTreeFieldsCollection
    ''' <summary>
    ''' Values and position of the current row, captured just before a Next, Prev, PrevPage or
    ''' NextPage move. The NavigatorException handler writes them back when the user keeps the
    ''' failed edit; before the first such move the array is Nothing.
    ''' </summary>
    Private gRow() As Object = Nothing
    Private gRowPos As Integer
    Private gDataSource As Braletix.Win.Data.afDataObject
#Region " Properties "
    <System.ComponentModel.Category("Braletix")> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public Property NavTreeFilters() As afFilterTreeFieldsCollection
        Get
            ' Created on demand so the designer's content serialization always has a collection to
            ' read and fill.
            If gFields Is Nothing Then
                gFields = New afFilterTreeFieldsCollection
            End If
            Return gFields
        End Get
        Set(ByVal value As afFilterTreeFieldsCollection)
            gFields = value
        End Set
    End Property
    <System.ComponentModel.Category("Braletix")> _
    Public Property DataSource() As Braletix.Win.Data.afDataObject
        Get
            Return gDataSource
        End Get
        Set(ByVal Value As Braletix.Win.Data.afDataObject)
            ' Detaches from the previous record source first so it stops calling into this
            ' control. At design time no handler was ever attached, so none is removed.
            If Not Me.DesignMode AndAlso Not gDataSource Is Nothing Then
                RemoveHandler gDataSource.RecordSource.FilterChanged, AddressOf RecordSourceFilterChanged
            End If

            gDataSource = Value

            ' The inner navigator is bound to the same object, so its buttons move the same
            ' current position.
            cDataNavigator.DataSource = Value

            ' At runtime only: subscribes to the new source, rebuilds the counter format and
            ' redraws the filter label. Assigning Nothing leaves the label empty and hides the
            ' remove-filter button.
            If Not Me.DesignMode Then
                If Not gDataSource Is Nothing Then
                    AddHandler gDataSource.RecordSource.FilterChanged, AddressOf RecordSourceFilterChanged
                End If
                SetRecordCounter()
                RefreshSqlLabel()

            End If
        End Set
    End Property

    <System.ComponentModel.Category("Braletix")> _
    <System.ComponentModel.DefaultValueAttribute(True)> _
    Public Property EnableSearch() As Boolean
        Get
            Return gEnableSearch
        End Get
        Set(ByVal Value As Boolean)
            gEnableSearch = Value
        End Set
    End Property

    <System.ComponentModel.Category("Braletix")> _
    Public Property FilterString() As String
        Get
            ' TypeOf on a Nothing data source is False, so the getter returns Nothing and the
            ' setter does nothing when no source is bound.
            If TypeOf DataSource Is Braletix.Win.Data.afDataObject Then
                Return DataSource.RecordSource.FilterString
            Else : Return Nothing
            End If
        End Get
        Set(ByVal Value As String)
            If TypeOf DataSource Is Braletix.Win.Data.afDataObject Then
                DataSource.RecordSource.FilterString = Value
            End If
        End Set
    End Property

    <System.ComponentModel.DefaultValueAttribute(True)> _
    <System.ComponentModel.Category("Braletix")> _
    Public Property EnableTotalRecordCounter() As Boolean
        Get
            Return gEnableRecordCounter
        End Get
        Set(ByVal Value As Boolean)
            gEnableRecordCounter = Value
        End Set
    End Property
#End Region


#Region " Search "

    ''' <summary>
    ''' Keeps the label and gFilterString in step with every filter change on the record source,
    ''' whatever caused it. A later Reload therefore reapplies the latest filter. For grid filters
    ''' the search box gets its prompt text back.
    ''' </summary>
    Private Sub RecordSourceFilterChanged(ByVal sender As Object, ByVal e As Braletix.Common.Data.afRecordSourceFilterEventArgs)

        If gDataSource.IsGridFilter Then
            cSearch.Properties.NullValuePrompt = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afDataNavigator_SearchText)
        End If

        RefreshSqlLabel()
        gFilterString = e.Filter
    End Sub

 
    ''' <summary>
    ''' Shows the active filter with field names replaced by their aliases. The remove-filter button
    ''' is visible only while that text is not empty.
    ''' </summary>
    Public Sub RefreshSqlLabel()
        If Not gDataSource Is Nothing Then
            cFilterSQL.Text = GetLocalizedFilter(gDataSource.RecordSource.FilterString)
        Else : cFilterSQL.Text = Nothing
        End If

        If String.IsNullOrEmpty(cFilterSQL.Text) Then
            cRemoveFilter.Visible = False
        Else : cRemoveFilter.Visible = True
        End If


    End Sub

    ''' <summary>
    ''' Swaps each bracketed [FieldName] for [FieldAlias]. For example, a row with CustName/Customer
    ''' turns "[CustName] LIKE 'A%'" into "[Customer] LIKE 'A%'", while a bare CustName is left as
    ''' it is. Rows are applied in FieldName order, and once a bracketed name has been replaced,
    ''' later rows for the same field find nothing to match. The filter comes back unchanged when it
    ''' is Nothing, no source is bound or the view name is empty.
    ''' </summary>
    Private Function GetLocalizedFilter(ByVal Filter As String) As String
        If Not Filter Is Nothing AndAlso TypeOf DataSource Is Braletix.Win.Data.afDataObject Then
            Dim tableName As String = DataSource.RecordSource.ViewName
            If Not String.IsNullOrEmpty(tableName) Then

                If gFieldAliases Is Nothing Then
                    ' The view name is embedded in the where clause with its single quotes
                    ' doubled.
                    gFieldAliases = New Braletix.Win.Data.afCurrentDB().GetData("sviw_Database_MY_FieldsWithAlias", "FieldAlias, UICulture, DBObjectID, FieldName, DataType, ValueListRecordSource", "DBObjectID = '" & Replace(tableName, "'", "''") & "'", "FieldName")
                End If

                Dim workString As String = Filter


                For Each aliasRow As DataRow In gFieldAliases.Rows
                    workString = workString.Replace("[" + aliasRow("FieldName") + "]", "[" + aliasRow("FieldAlias") + "]")


                Next

                Return workString

            End If
        End If

        Return Filter
    End Function

    ''' <summary>
    ''' Reverse of GetLocalizedFilter, turning [FieldAlias] back into [FieldName]. Filters read from
    ''' storage (saved filters, the stored default) pass through it before they are applied to the
    ''' record source.
    ''' </summary>
    Private Function GetNonLocalizedFilter(ByVal Filter As String) As String
        If Not Filter Is Nothing AndAlso TypeOf DataSource Is Braletix.Win.Data.afDataObject Then
            Dim tableName As String = DataSource.RecordSource.ViewName
            If Not String.IsNullOrEmpty(tableName) Then

                If gFieldAliases Is Nothing Then
                    gFieldAliases = New Braletix.Win.Data.afCurrentDB().GetData("sviw_Database_MY_FieldsWithAlias", "FieldAlias, UICulture, DBObjectID, FieldName, DataType, ValueListRecordSource", "DBObjectID = '" & Replace(tableName, "'", "''") & "'", "FieldName")
                End If

                Dim workString As String = Filter


                For Each aliasRow As DataRow In gFieldAliases.Rows
                    workString = workString.Replace("[" + aliasRow("FieldAlias") + "]", "[" + aliasRow("FieldName") + "]")


                Next

                Return workString

            End If
        End If

        Return Filter
    End Function


    ''' <summary>
    ''' Dispatches custom buttons by Tag and built-in ones by ButtonType. Most actions first commit
    ''' pending edits through ValidateDirtyMode, then raise NavigatorButtonClick, run the built-in
    ''' behaviour only if no subscriber set Handled, and finally raise NavigatorButtonClicked. Any
    ''' exception is caught and passed to CR3.HandleException.
    ''' </summary>
    Private Sub NavigationButton_Click(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.NavigatorButtonClickEventArgs) Handles cDataNavigator.ButtonClick
        Try
            Dim myView As Braletix.Win.Data.afDataObject = DataSource
            Dim currentRow As DataRowView
            currentRow = myView.Current
            Dim lNavigatorEventArgs As New Utils.afDataNavigator.DataNavigatorEventArgs()
            If e.Button.Tag = "SetMaxRecords" Then
                ValidateDirtyMode()
                lNavigatorEventArgs.ButtonType = Utils.afDataNavigator.ButtonType.SetMaxRecords
                RaiseEvent NavigatorButtonClick(Me, lNavigatorEventArgs)
                If Not lNavigatorEventArgs.Handled Then
                    Dim lMaxRecords As Integer
                    Dim dlg = New Utils.afDataNavigator.SetMaxRecords()
                    ' A MaxRecords of 0 on the record source means it has no limit of its own, so
                    ' the dialog opens with the access layer's global value. For example, 0
                    ' locally and 500 globally shows 500. On OK the dialog's number is stored on
                    ' the record source and the data is reloaded.
                    If myView.RecordSource.MaxRecords = 0 Then
                        lMaxRecords = Braletix.Common.Data.afAccessLayer.MaxRecords

                    Else : lMaxRecords = myView.RecordSource.MaxRecords
                    End If
                    dlg.MaxRecords = lMaxRecords
                    dlg.ShowDialog()

                    If dlg.DialogResult = DialogResult.OK Then
                        myView.RecordSource.MaxRecords = dlg.MaxRecords
                        ' The flag is True only during the refresh, which lets the data object
                        ' tell that this reload came from the navigator.
                        DataSource.IsDataNavigatorFilter = True
                        myView.RefreshDataSource()
                        DataSource.IsDataNavigatorFilter = False
                    End If
                End If
                RaiseEvent NavigatorButtonClicked(Me, lNavigatorEventArgs)
            ElseIf e.Button.Tag = "EditFilter" Then
                ValidateDirtyMode()
                lNavigatorEventArgs.ButtonType = Utils.afDataNavigator.ButtonType.EditFilter
                RaiseEvent NavigatorButtonClick(Me, lNavigatorEventArgs)
                If Not lNavigatorEventArgs.Handled Then
                    afEditFilter()
                End If
                RaiseEvent NavigatorButtonClicked(Me, lNavigatorEventArgs)
            ElseIf e.Button.Tag = "SetSortOrder" Then
                ValidateDirtyMode()
                lNavigatorEventArgs.ButtonType = Utils.afDataNavigator.ButtonType.SetSortOrder
                RaiseEvent NavigatorButtonClick(Me, lNavigatorEventArgs)
                If Not lNavigatorEventArgs.Handled Then
                    Dim dlg = New Utils.afDataNavigator.SetSortOrder(DataSource)
                    dlg.ShowDialog()
                    If dlg.DialogResult = DialogResult.OK Then
                        DataSource.RecordSource.OrderByColumns = dlg.gOrderByColumns
                        ' On forms with a navigation grid, grid-side sorting is cleared so the
                        ' rows appear in the order set by the new OrderByColumns after the reload.
                        If Not Me.ParentForm Is Nothing AndAlso TypeOf Me.ParentForm Is Forms.afDataFormWithNavGrid Then
                            Dim control As Utils.afGrid.afGridView = CType(ParentForm, Forms.afDataFormWithNavGrid).NavGridView
                            control.ClearSorting()

                        End If

                        DataSource.IsDataNavigatorFilter = True
                        DataSource.RefreshDataSource()
                        DataSource.IsDataNavigatorFilter = False
                    End If

                End If
                RaiseEvent NavigatorButtonClicked(Me, lNavigatorEventArgs)
            ElseIf e.Button.Tag = "Reload" Then
                ValidateDirtyMode()
                lNavigatorEventArgs.ButtonType = Utils.afDataNavigator.ButtonType.Reload
                RaiseEvent NavigatorButtonClick(Me, lNavigatorEventArgs)
                If Not lNavigatorEventArgs.Handled AndAlso Not gDataSource Is Nothing Then
                    afReloadData()
                End If
                ' The counter is rebuilt even when a subscriber handled the reload itself.
                SetRecordCounter()
                RaiseEvent NavigatorButtonClicked(Me, lNavigatorEventArgs)

            ElseIf e.Button.Tag = "SetDefaultFilter" Then
                ' These two actions skip ValidateDirtyMode and raise neither navigator event.
                SetDefaultFilter()
            ElseIf e.Button.Tag = "Info" Then
                ShowRecordInfo()
            ElseIf e.Button.ButtonType = NavigatorButtonType.Remove Then
                lNavigatorEventArgs.ButtonType = Utils.afDataNavigator.ButtonType.Remove
                RaiseEvent NavigatorButtonClick(Me, lNavigatorEventArgs)
                ' Marking the click handled stops DevExpress from deleting. It is reset to False
                ' only when no subscriber handled the event, AllowDelete is True, and either the
                ' user answers Yes or ShowDialog is False. When AllowDelete is False, a message is
                ' shown and nothing is deleted.
                e.Handled = True
                If Not lNavigatorEventArgs.Handled Then
                    If DataSource.AllowDelete Then
                        If (lNavigatorEventArgs.ShowDialog = True) Then
                            If DevExpress.XtraEditors.XtraMessageBox.Show(Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.af_ConfirmDelete), Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.af_Confirm), MessageBoxButtons.YesNo) = DialogResult.Yes Then
                                e.Handled = False
                            End If
                        Else : e.Handled = False
                        End If
                    Else : DevExpress.XtraEditors.XtraMessageBox.Show(Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afDataNavigator_DisabledDelete), Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afDataNavigator_DisabledDeleteTitle), MessageBoxButtons.OK)
                    End If
                End If
                RaiseEvent NavigatorButtonClicked(Me, lNavigatorEventArgs)
            ElseIf e.Button.ButtonType = NavigatorButtonType.Append Then
                SetRecordCounter()
                lNavigatorEventArgs.ButtonType = Utils.afDataNavigator.ButtonType.Append
                RaiseEvent NavigatorButtonClick(Me, lNavigatorEventArgs)
                ' Copying the subscriber's Handled lets it cancel the navigator's own append.
                e.Handled = lNavigatorEventArgs.Handled
                RaiseEvent NavigatorButtonClicked(Me, lNavigatorEventArgs)
            ElseIf e.Button.ButtonType = NavigatorButtonType.EndEdit Then
                lNavigatorEventArgs.ButtonType = Utils.afDataNavigator.ButtonType.EndEdit
                RaiseEvent NavigatorButtonClick(Me, lNavigatorEventArgs)
                ' The navigator's built-in end-edit is always suppressed. An afDataForm parent
                ' saves through SaveCurrentRecord, an afForm parent only ends the current edit,
                ' and other parents get neither.
                e.Handled = True
                If Not lNavigatorEventArgs.Handled Then
                    If TypeOf Me.ParentForm Is Forms.afDataForm Then
                        CType(Me.ParentForm, Forms.afDataForm).SaveCurrentRecord()
                    ElseIf TypeOf Me.ParentForm Is Forms.afForm Then
                        DataSource.CurrencyManager.EndCurrentEdit()
                    End If

                End If
                SetRecordCounter()
                RaiseEvent NavigatorButtonClicked(Me, lNavigatorEventArgs)
            ElseIf e.Button.ButtonType = NavigatorButtonType.Next Then
                ' Snapshot taken before the move so NavigatorException can restore this row if the
                ' move fails while leaving it.
                gRow = DataSource.CurrentRow.ItemArray
                gRowPos = DataSource.Position
            ElseIf e.Button.ButtonType = NavigatorButtonType.Prev Then
                gRow = DataSource.CurrentRow.ItemArray
                gRowPos = DataSource.Position
            ElseIf e.Button.ButtonType = NavigatorButtonType.PrevPage Then
                gRow = DataSource.CurrentRow.ItemArray
                gRowPos = DataSource.Position
            ElseIf e.Button.ButtonType = NavigatorButtonType.NextPage Then
                gRow = DataSource.CurrentRow.ItemArray
                gRowPos = DataSource.Position
            End If
        Catch ex As Exception
            CR3.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the record-info dialog only when there is a current row and the record source names a
    ''' UniqueTable. The activation URL and project name are passed only for a network-deployed
    ''' application with an activation URI hosted on an afForm; otherwise both are Nothing.
    ''' </summary>
    Private Sub ShowRecordInfo()
        Dim View As Braletix.Win.Data.afDataObject = DataSource
        If (Not View Is Nothing AndAlso Not View.CurrentRow() Is Nothing AndAlso Not String.IsNullOrEmpty(View.RecordSource.UniqueTable)) Then
            Dim dlg1 As Data.Utils.SystemInfoDlg
            If System.Deployment.Application.ApplicationDeployment.IsNetworkDeployed AndAlso Not System.Deployment.Application.ApplicationDeployment.CurrentDeployment.ActivationUri Is Nothing Then
                If Not Me.ParentForm Is Nothing AndAlso TypeOf Me.ParentForm Is Forms.afForm Then
                    Dim url As String = System.Deployment.Application.ApplicationDeployment.CurrentDeployment.ActivationUri.AbsoluteUri
                    dlg1 = New Data.Utils.SystemInfoDlg(View, url, CType(Me.ParentForm, Forms.afForm).CR3ProjectName)
                Else
                    dlg1 = New Data.Utils.SystemInfoDlg(View, Nothing, Nothing)

                End If
            Else
                dlg1 = New Data.Utils.SystemInfoDlg(View, Nothing, Nothing)
            End If
            dlg1.ShowDialog()
        End If
    End Sub
    ''' <summary>
    ''' Walks up the parent chain until it reaches a GridControl. It returns that control, or
    ''' Nothing once a control without a parent is reached, which includes a GridControl that has no
    ''' parent itself.
    ''' </summary>
    Private Function GetGridControl(ByVal pControl As Control) As Object
        If Not pControl.Parent Is Nothing AndAlso Not TypeOf pControl Is DevExpress.XtraGrid.GridControl Then
            Return GetGridControl(pControl.Parent)
        End If
        If pControl.Parent Is Nothing Then
            Return Nothing
        Else : Return pControl
        End If

    End Function

    ''' <summary>
    ''' On an afDataForm the record is saved only while its dirty indicator is visible. On an afForm
    ''' the current edit is always ended, and other parents get nothing. afDataForm is tested first
    ''' so that it takes its own save path.
    ''' </summary>
    Private Sub ValidateDirtyMode()
        If Not TypeOf Me.ParentForm Is Forms.afDataForm OrElse CType(Me.ParentForm, Forms.afDataForm).DirtyIndicatorVisible Then
            If TypeOf Me.ParentForm Is Forms.afDataForm Then
                CType(Me.ParentForm, Forms.afDataForm).SaveCurrentRecord()
            ElseIf TypeOf Me.ParentForm Is Forms.afForm Then
                DataSource.CurrencyManager.EndCurrentEdit()
            End If


        End If
    End Sub

    ''' <summary>
    ''' Reapplies the cached filter with no saved-filter name. That clears the dropdown selection,
    ''' and IsDataNavigatorFilter stays False during the refresh.
    ''' </summary>
    Public Sub afReloadData()
        SetNewFilter(gFilterString, Nothing, True, False)

    End Sub

    Public Sub afEditFilter()
        If Not Me.DataSource.RecordSource Is Nothing Then

            ' An empty dropdown value is passed as Nothing rather than an empty name.
            Dim dlg = New Utils.afDataNavigator.EditFilter(Me.DataSource.RecordSource.ViewName, Me.FilterString, IIf(Me.cMySavedFilters.EditValue = "", Nothing, Me.cMySavedFilters.EditValue))
            dlg.ShowDialog()
            If dlg.DialogResult = System.Windows.Forms.DialogResult.OK Then
                ' The saved-filter list is reloaded before the dialog's filter is applied, so the
                ' dropdown can show the returned filter name.
                LoadMyFilterList()
                SetNewFilter(dlg.FilterString, dlg.FilterName, True, True)
            End If
        Else : MsgBox("Record source not set", MsgBoxStyle.Critical)
        End If
    End Sub

    ''' <summary>
    ''' Raised before the built-in action, and subscribers set Handled to replace it.
    ''' NavigatorButtonClicked follows afterwards. Navigation moves, Info and SetDefaultFilter raise
    ''' neither event, and RemoveFilter raises this one but ignores Handled.
    ''' </summary>
    <System.ComponentModel.Category("Braletix")> _
    Public Event NavigatorButtonClick As EventHandler(Of Utils.afDataNavigator.DataNavigatorEventArgs)
    <System.ComponentModel.Category("Braletix")> _
    Public Event NavigatorButtonClicked As EventHandler

    ''' <summary>
    ''' Fills the saved-filter dropdown with the filter names stored for the bound view, sorted by
    ''' name and without the primary key column. Load failures are passed to CR3.HandleException and
    ''' leave the previous list in place.
    ''' </summary>
    Private Sub LoadMyFilterList()
        Try

            Dim filterRecordSource As New Braletix.Common.Data.afRecordSource()


            filterRecordSource.ViewName = "sviw_Database_MyFilters"
            filterRecordSource.SelectColumns.Add("FilterName")
            filterRecordSource.SelectColumns.ExcludePrimKey = True
            filterRecordSource.WhereClause = "DBObjectID='" & Replace(Me.DataSource.RecordSource.ViewName, "'", "''") & "'"
            filterRecordSource.OrderByColumns.Add("FilterName")
            Dim filterTable As DataTable = Braletix.Common.Data.afAccessLayer.GetData(filterRecordSource)
            Me.cMySavedFilters.Properties.DataSource = filterTable
        Catch ex As Exception
            CR3.HandleException(ex)
        End Try
    End Sub

    Private Sub LoadInitialFilter()
        Dim parentRecordSource As Braletix.Common.Data.afRecordSource
        ' Form.ToString gives the type's full name followed by ", Text: ...". For
        ' "MyApp.Orders.OrderForm, Text: Orders", the part before the comma is split on dots, so
        ' gProjectName becomes "MyApp.Orders" and gForm becomes "OrderForm".
        Dim name As String = Me.ParentForm.ToString
        Dim tempProject() As String = name.Split(New Char() {CType(",", Char)})
        Dim projectFormVar() As String = tempProject(0).Split(New Char() {CType(".", Char)})

        For x As Integer = 0 To projectFormVar.Length - 2
            If x = 0 Then
                gProjectName = projectFormVar(0)
            Else : gProjectName = gProjectName & "." & projectFormVar(x)
            End If
        Next
        gForm = projectFormVar(projectFormVar.Length - 1)


        parentRecordSource = New Braletix.Common.Data.afRecordSource("sviw_WinClient_UserSettings")

        parentRecordSource.SelectColumns.Add("DefaultFilter")
        ' SUSER_SNAME() restricts the lookup to the current SQL Server login, so each user has
        ' their own default per project and form.
        parentRecordSource.WhereClause = "Login=SUSER_SNAME() AND Project='" & Replace(gProjectName, "'", "''") & "' AND Form='" & Replace(gForm, "'", "''") & "'"


        Dim currentRecord As DataTable = Nothing
        Try
            currentRecord = Braletix.Common.Data.afAccessLayer.GetData(parentRecordSource)
        Catch ex As Exception
            CR3.HandleException(ex)
        End Try

        ' The stored default is used only when the record source has no filter yet. It is stored
        ' in alias form, so it is converted to field names for the record source while the label
        ' shows the stored text as it is. No data reload happens here.
        If Not Me.DataSource Is Nothing AndAlso Not Me.DataSource.RecordSource Is Nothing AndAlso DataSource.RecordSource.FilterString = "" AndAlso currentRecord IsNot Nothing AndAlso currentRecord.Rows.Count > 0 Then


            DataSource.RecordSource.FilterString = GetNonLocalizedFilter(currentRecord.Rows(0)("DefaultFilter").ToString)
            gFilterString = DataSource.RecordSource.FilterString
            cFilterSQL.Text = currentRecord.Rows(0)("DefaultFilter").ToString

        End If
    End Sub

    Private Sub afDataNavigator_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If Not DataSource Is Nothing Then
                SetRecordCounter()
                ' Removing before adding keeps a single subscription even though the DataSource
                ' setter may already have attached one.
                RemoveHandler gDataSource.RecordSource.FilterChanged, AddressOf RecordSourceFilterChanged
                AddHandler gDataSource.RecordSource.FilterChanged, AddressOf RecordSourceFilterChanged
                cDataNavigator.DataSource = DataSource
            End If

            RefreshSqlLabel()
            ' Runs after RefreshSqlLabel so the label ends up showing the stored default rather
            ' than being overwritten.
            LoadInitialFilter()
            DisableInfoButton()

            cSearch.Properties.NullValuePrompt = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afDataNavigator_SearchText)
            ' Custom buttons 0 to 3 are the max-records, edit-filter, sort-order and reload
            ' buttons, in that order. Index 4 is the Info button that DisableInfoButton may switch
            ' off.
            cDataNavigator.Buttons.CustomButtons(0).Hint = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afDataNavigator_ButtonMaximumRecord)
            cDataNavigator.Buttons.CustomButtons(1).Hint = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afDataNavigator_ButtonEditFilter)
            cDataNavigator.Buttons.CustomButtons(2).Hint = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afDataNavigator_ButtonSortOrder)
            cDataNavigator.Buttons.CustomButtons(3).Hint = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afDataNavigator_ButtonReloadData)

            cMySavedFilters.Properties.NullText = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afDataNavigator_FiltersText)

            If Not DataSource Is Nothing AndAlso Not DataSource.RecordSource Is Nothing Then
                LoadMyFilterList()
            End If

            cSearch.Enabled = EnableSearch
        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Builds the navigator's text format, whose {0} and {1} the navigator fills with the position
    ''' and count. With a total of 1234 the format becomes "Record {0} of {1} (Total: 1234)". A
    ''' failed count shows "Total: 0". The total is queried only when this method runs, not on every
    ''' move, and nothing changes when the record source has no select columns.
    ''' </summary>
    Friend Sub SetRecordCounter()
        If Not DataSource Is Nothing AndAlso Not DataSource.RecordSource Is Nothing AndAlso Not DataSource.RecordSource.SelectColumns Is Nothing AndAlso DataSource.RecordSource.SelectColumns.Count > 0 Then


            Try

                If EnableTotalRecordCounter Then
                    Try
                        Dim RecordCount As Integer = Braletix.Common.Data.afAccessLayer.GetRecordCount(DataSource.RecordSource.ViewName)
                        cDataNavigator.TextStringFormat = "Record {0} of {1} (Total: " & RecordCount & ")"
                    Catch ex As Exception
                        cDataNavigator.TextStringFormat = "Record {0} of {1} (Total: 0)"
                    End Try
                Else : cDataNavigator.TextStringFormat = "Record {0} of {1}"
                End If
            Catch ex As Exception
                CR3.HandleException(ex)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Probe call for the system-info procedure on the bound UniqueTable; its result is not read.
    ''' Any exception, including one caused by a missing data source, disables the Info button.
    ''' </summary>
    Private Sub DisableInfoButton()

        Try
            Dim lSystemInfoCall As New Braletix.Common.Data.afProcedureCall("sstp_System_GetSystemInfo")

            Dim myGuid As Guid

            lSystemInfoCall.Parameters.Add("UniqueTable", cDataNavigator.DataSource.RecordSource.UniqueTable)
            lSystemInfoCall.Parameters.Add("PrimKey", myGuid.ToString)


            ' Set the Timeout
            lSystemInfoCall.Timeout = 1200

            lSystemInfoCall.UseTransaction = False
            Dim dt As DataTable
            dt = Braletix.Common.Data.afAccessLayer.ExecProcedure(lSystemInfoCall).Tables(0)

        Catch ex As Exception
            cDataNavigator.Buttons.CustomButtons(4).Enabled = False

        End Try
    End Sub

    Dim IsRefreshingData As Boolean

    ''' <summary>
    ''' Central way to apply a filter. It writes the filter through FilterString, which is ignored
    ''' when no source is bound, and selects the given saved-filter name or Nothing. It then
    ''' refreshes with IsDataNavigatorFilter set to the caller's value and resets the flag. On forms
    ''' with a navigation grid it also clears the grid's gAfIsFiltering while IsFilterChanging is
    ''' raised.
    ''' </summary>
    Private Sub SetNewFilter(ByVal pFilterString As String, ByVal pFilterName As String, ByVal pReloadData As Boolean, ByVal IsDataNavigatorFilter As Boolean)
        'The cleanest method would be to change the form here to a abstract(MustInherit) virtual class. This would solve all casting problems
        Me.FilterString = pFilterString
        IsRefreshingData = True
        Me.cMySavedFilters.EditValue = IIf(String.IsNullOrEmpty(pFilterName), Nothing, pFilterName)
        If Not gDataSource Is Nothing Then
            gDataSource.IsDataNavigatorFilter = IsDataNavigatorFilter

            gDataSource.RecordSource.FilterString = Me.FilterString

            gDataSource.RefreshDataSource()
            gDataSource.IsDataNavigatorFilter = False
        End If

        Dim control As New Utils.afGrid.afGridView
        If Not Me.ParentForm Is Nothing AndAlso TypeOf Me.ParentForm Is Forms.afDataFormWithNavGrid Then
            control = CType(ParentForm, Forms.afDataFormWithNavGrid).NavGridView
            DataSource.RecordSource.IsFilterChanging = True
            control.gAfIsFiltering = False
            DataSource.RecordSource.IsFilterChanging = False

        End If
        IsRefreshingData = False
    End Sub
    Private Sub cSearch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cSearch.KeyDown

        Try
            Dim filterString As String = ""

            ' Edits are committed on every key press, but only Enter runs a search.
            DataSource.EndEdit()
            If cSearch.Text = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afDataNavigator_SearchText) Then
            End If

            If e.KeyCode = System.Windows.Forms.Keys.Enter Then
                ' A typed search replaces any saved filter, so the dropdown selection is cleared.
                cMySavedFilters.EditValue = Nothing

                ' Empty search text removes the filter and reloads at once, skipping the parsing
                ' below.
                If String.IsNullOrEmpty(cSearch.Text) Then
                    'remove filters and reload
                    cSearch.Properties.NullValuePrompt = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afDataNavigator_SearchText)
                    DataSource.RecordSource.FilterString = ""
                    cFilterSQL.Text = ""
                    cRemoveFilter.Visible = False
                    DataSource.IsDataNavigatorFilter = True
                    DataSource.RefreshDataSource()
                    DataSource.IsDataNavigatorFilter = False

                    Return
                Else : cRemoveFilter.Visible = True
                End If


                ' Splits the text on spaces or plus signs that are outside double quotes, then
                ' drops the quotes. Each non-empty term becomes a LIKE on SearchColumn, and the
                ' terms are joined with AND. For example, red "big box"+tape gives the terms red,
                ' big box and tape. Two separators in a row produce an empty term, which is
                ' skipped.
                If InStr(cSearch.Text, " ") > 0 Or InStr(cSearch.Text, "+") > 0 Then
                    Dim searchTerms As New System.Collections.Specialized.StringCollection
                    Dim isInsideQuotes As Boolean = False
                    Dim i As Integer = 1
                    Dim k As Integer = 1
                    Dim dx As Boolean = True
                    Dim ch As Char
                    For Each ch In cSearch.Text
                        If ch = """" Then
                            isInsideQuotes = Not isInsideQuotes
                        End If
                        If isInsideQuotes = False And (ch = " " Or ch = "+") Then
                            ' i is the 1-based position of the separator, so Mid takes positions k
                            ' to i-1, and the next term starts after the separator.
                            searchTerms.Add(Trim(Mid(cSearch.Text, k, i - k)))
                            dx = True
                            k = i + 1
                        End If
                        i += 1
                    Next
                    ' After the loop i equals the length plus one, so this picks up the text after
                    ' the last separator.
                    searchTerms.Add(Trim(Mid(cSearch.Text, k, i - k)))


                    Dim term As String
                    For Each term In searchTerms

                        term = Replace(term, """", "")
                        If Not String.IsNullOrEmpty(term) Then
                            If filterString <> "" Then
                                filterString = filterString & " AND SearchColumn LIKE '%" & term.Replace("'", "''") & "%'"
                            Else : filterString = "SearchColumn LIKE '%" & term.Replace("'", "''") & "%'"
                            End If
                        End If

                    Next

                Else : filterString = "SearchColumn LIKE '%" & Replace(cSearch.Text, "'", "''") & "%'"
                End If

                ' Applied directly rather than through SetNewFilter so the same string can also be
                ' pushed into a navigation grid's ActiveFilterString.
                gFilterString = filterString
                DataSource.RecordSource.FilterString = filterString
                Dim control As New Utils.afGrid.afGridView
                If Not Me.ParentForm Is Nothing AndAlso TypeOf Me.ParentForm Is Forms.afDataFormWithNavGrid Then
                    control = CType(ParentForm, Forms.afDataFormWithNavGrid).NavGridView
                    DataSource.RecordSource.IsFilterChanging = True
                    control.ActiveFilterString = filterString
                    control.gAfIsFiltering = False
                    DataSource.RecordSource.IsFilterChanging = False

                End If
                IsRefreshingData = True
                DataSource.IsDataNavigatorFilter = True
                DataSource.RefreshDataSource()
                DataSource.IsDataNavigatorFilter = False
                IsRefreshingData = False
            End If
        Catch ex As Exception
            CR3.HandleException(ex)
        End Try
    End Sub

    Private Sub cMySavedFilters_Closed(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.ClosedEventArgs) Handles cMySavedFilters.Closed
        DataSource.EndEdit()
        ' The placeholder text means nothing was chosen, so no filter is applied.
        If cMySavedFilters.Text <> Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afDataNavigator_FiltersText) Then
            FilterData()
        End If
    End Sub

    Private Sub cMySavedFilters_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMySavedFilters.DoubleClick
        Me.Cursor = Cursors.WaitCursor
        DataSource.EndEdit()

        FilterData()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub cRemoveFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cRemoveFilter.Click
        ' Raises NavigatorButtonClick but continues whatever a subscriber sets in Handled.
        DataSource.EndEdit()
        Dim lNavigatorEventArgs As New Utils.afDataNavigator.DataNavigatorEventArgs()
        lNavigatorEventArgs.ButtonType = Utils.afDataNavigator.ButtonType.RemoveFilter
        RaiseEvent NavigatorButtonClick(Me, lNavigatorEventArgs)

        cSearch.EditValue = DBNull.Value
        SetNewFilter(Nothing, Nothing, True, True)
        cDataNavigator.Focus()
        RaiseEvent NavigatorButtonClicked(Me, lNavigatorEventArgs)

    End Sub

    ''' <summary>
    ''' Looks up the criteria stored under the selected name for the bound view, converts aliases
    ''' back to field names and applies the result under that name. An unselected dropdown (Nothing)
    ''' equals "" in Visual Basic string comparison, so it takes the Else branch, which clears the
    ''' filter.
    ''' </summary>
    Private Sub FilterData()
        Try
            Dim filterString As String = ""
            If cMySavedFilters.EditValue <> "" And cMySavedFilters.EditValue <> Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afDataNavigator_FiltersText) Then


                Dim filterRecordSource As New Braletix.Common.Data.afRecordSource("sviw_Database_MyFilters")
                filterRecordSource.SelectColumns.Add("FilterCriteria")
                filterRecordSource.WhereClause = "FilterName='" & Replace(CStr(cMySavedFilters.EditValue), "'", "''") & "' AND DBObjectID='" & Replace(DataSource.RecordSource.ViewName, "'", "''") & "'"


                filterString = CType(Braletix.Common.Data.afAccessLayer.GetDataScalar(filterRecordSource), String)
                filterString = GetNonLocalizedFilter(filterString)

                SetNewFilter(filterString, cMySavedFilters.EditValue, True, True)

            Else
                SetNewFilter("", "", True, False)

            End If

        Catch ex As Exception
            CR3.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' After confirmation, stores the label text, which is in alias form, as this user's default
    ''' for gProjectName and gForm. LoadInitialFilter reads it back and converts it to field names
    ''' the next time the form loads.
    ''' </summary>
    Private Sub SetDefaultFilter()
        If DevExpress.XtraEditors.XtraMessageBox.Show(Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afDataNavigator_SetDefaultFilterConfirm1) & "'" & cFilterSQL.Text & "'" & Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afDataNavigator_SetDefaultFilterConfirm2), Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afDataNavigator_SetDefaultFilterTitle), MessageBoxButtons.YesNo) = DialogResult.Yes Then

            Try


                Dim filterProcedureCall As New Braletix.Common.Data.afProcedureCall("sstp_WinClient_UserSetting_SetDefaultFilter")


                filterProcedureCall.Parameters.Add("Filter", cFilterSQL.Text)
                filterProcedureCall.Parameters.Add("Project", gProjectName)
                filterProcedureCall.Parameters.Add("Form", gForm)

                ' Set the Timeout
                filterProcedureCall.Timeout = 1200

                filterProcedureCall.UseTransaction = False

                Dim ds As DataSet
                ds = Braletix.Common.Data.afAccessLayer.ExecProcedure(filterProcedureCall)
            Catch ex As Exception
                CR3.HandleException(ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Replaces DevExpress's own error handling with a question to the user. Yes cancels the
    ''' pending edit. No writes the snapshot taken before the last navigation back into the
    ''' underlying DataTable row at that position, with AllowUpdate switched off while writing. A
    ''' position at or beyond the current row count is skipped.
    ''' </summary>
    Private Sub cDataNavigator_NavigatorException(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.NavigatorExceptionEventArgs) Handles cDataNavigator.NavigatorException
        e.ExceptionMode = DevExpress.XtraEditors.Controls.ExceptionMode.NoAction


        If DevExpress.XtraEditors.XtraMessageBox.Show(String.Format(Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afForm_SaveCurrentRecord), e.ErrorText) _
                , Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afForm_SaveCurrentRecordTitle), MessageBoxButtons.YesNo) = DialogResult.Yes Then
            DataSource.CancelEdit()
        Else
            If Not gRow Is Nothing Then
                DataSource.CurrentRow.BeginEdit()
                Dim x As Integer
                DataSource.AllowUpdate = False
                For x = 0 To gRow.Length - 1
                    If gRowPos < CType(DataSource.DataSource, DataTable).Rows.Count Then
                        CType(DataSource.DataSource, DataTable).Rows(gRowPos).Item(x) = gRow(x)
                    End If
                Next
                DataSource.AllowUpdate = True

            End If

        End If

    End Sub

#End Region
End Class
End Namespace
