Imports DevExpress.XtraEditors.Filtering
Imports DevExpress.XtraEditors.Filtering.Templates
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Filtering.Design
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports System.Reflection
Imports DevExpress.XtraEditors
Imports DevExpress.Data.Filtering.Helpers
Imports DevExpress.Data.Filtering
Imports DevExpress.Data
Imports System.Collections.Generic
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports Braletix.Common.Data
Imports Braletix.Common.Data.Columns
Imports Braletix.Common.Data.Parameters

Imports System.Linq
Imports System.Windows.Forms
Imports Braletix.Win.Localization
Namespace Controls
''' <summary>
''' This user control edits filter criteria for one database view, keeps the named filters saved for
''' that view, and can collect report parameters with optional header and comment text.
''' </summary>
Public Class afFilterBuilder

    Private gViewName As String
    Private gFilterString As String
    Private gFilterName As String
    Private gDefaultFilter As String
    Private gForm As String
    Private gProjectName As String
    Private gLoadingCompleted = False
    Private gIsFilterSaved = False
    Private gFieldAliases As DataTable

    Private gShowNoFilter As Boolean = False 'Will determine wether the NoFilter option is shown
    Private gShowCommentsPanel As Boolean = False 'Will determine wether the comment panel is shown
    Private gShowHeaderPanel As Boolean = False 'Will determine wether the header panel is shown
    Private gOptionalHeaderText As String = "" 'Will be shown on top of the report
    Private gOptionalComment As String = "" 'Will be shown at the last page of the report
    Private gParametersControlCollection As New Collection
    Private gReportId As String

    ''' <summary>
    ''' Report Id
    ''' </summary>
    ''' <value>Long value</value>
    ''' <returns>Currently setted report id </returns>
    ''' <remarks>Report Id is used to decide from which view, parameters will be loaded </remarks>
    Public Property ReportId() As String
        Get
            Return gReportId
        End Get
        Set(ByVal value As String)
            gReportId = value
        End Set
    End Property

    ''' <summary>
    ''' View name for which filters are to be loaded
    ''' </summary>
    ''' <value>for Customers, sviw_Database_Customers</value>
    ''' <returns>Currently set view name</returns>
    ''' <remarks>Clears all FieldAliases so they are loaded again when needed, when viewname is set.</remarks>
    Public Property ViewName() As String
        Get
            Return gViewName
        End Get
        Set(ByVal Value As String)
            gViewName = Value
            ' Dropping the cached aliases makes the next GetFilterColumns call reload them for the
            ' new view. Without this, the old view's aliases and columns would be used.
            gFieldAliases = Nothing
        End Set
    End Property

    Public Property DefaultFilter() As String
        Get
            Return gDefaultFilter
        End Get
        Set(ByVal value As String)
            gDefaultFilter = value
        End Set
    End Property

    ''' <summary>
    ''' Filter string with field names
    ''' </summary>
    ''' <value>(Phone= '999' And Fax='888')</value>
    ''' <returns>Filter string with [fieldnames]</returns>
    ''' <remarks>LocalizedFilterString doesn't exist in FilterBuilder, but FilterString</remarks>
    Public ReadOnly Property LocalizedFilterString() As String
        Get
            Return gFilterString
        End Get
    End Property
    ''' <summary>
    ''' Filter string with field names
    ''' </summary>
    ''' <value>(Phone= '999' And Fax='888')</value>
    ''' <returns>Filter string with [fieldnames]</returns>
    ''' <remarks>When setting, if control has got Field alias for that property, Alias will be used in filterstring ([Telephone] = 55)</remarks>
    Public Property FilterString() As String
        Get
            Dim lFilterString As String = cFilterControl.FilterString
            If Not gFieldAliases Is Nothing Then
                For Each vRow As DataRow In gFieldAliases.Rows
                    ' The editor works in aliases, so each bracketed alias is turned back into its
                    ' field name. With alias Telephone for field Phone, "[Telephone] = 55" becomes
                    ' "[Phone] = 55". A name outside brackets is left as it is.
                    lFilterString = lFilterString.Replace("[" + vRow("FieldAlias") + "]", "[" + vRow("FieldName") + "]")
                Next
            End If
            Return lFilterString
        End Get
        Set(ByVal value As String)
            ' Nothing is ignored and the current filter stays. An empty string still clears it.
            If value Is Nothing Then Return
            ' Aliases must be loaded before the mapping below. Otherwise a string set before
            ' LoadFiltersAndFields would reach the editor still holding raw field names.
            GetFilterColumns()
            If Not gFieldAliases Is Nothing Then
                For Each vRow As DataRow In gFieldAliases.Rows
                    ' This is the reverse of the getter's mapping: "[Phone] = 55" is shown as
                    ' "[Telephone] = 55".
                    value = value.Replace("[" + vRow("FieldName") + "]", "[" + vRow("FieldAlias") + "]")
                Next
            End If
            gFilterString=value
            cFilterControl.FilterString = value
        End Set
    End Property
    ''' <summary>
    ''' Filter Name
    ''' </summary>
    ''' <value>e.g Customers in Sweden</value>
    ''' <returns>currently setted filterName</returns>
    ''' <remarks>Most of the case no Need to set Filtername, it can be done with LoadFiltersAndFields method. After user selects filter from listbox, FilterName is automatically set</remarks>
    Public Property FilterName() As String
        Get
            ' The getter returns the list's current text. The setter only stores the name that
            ' LoadFiltersAndFields reselects.
            Return cSavedFilters.Text
        End Get
        Set(ByVal Value As String)
            gFilterName = Value
        End Set
    End Property
    ''' <summary>
    ''' Check if the filter has been saved
    ''' </summary>
    ''' <returns>if filter is saved return true, or return false</returns>
    Friend Property IsFilterSaved() As Boolean
        Get
            Return gIsFilterSaved
        End Get
        Set(ByVal value As Boolean)
            gIsFilterSaved = value
        End Set
    End Property
    ''' <summary>
    ''' Empty Filter can be set from Property ShowNoFilter
    ''' </summary>
    ''' <value>Set boolean value true: shown, false: not shows </value>
    ''' <returns>Currently setted value</returns>
    ''' <remarks>Currently can't be set at design time</remarks>
    Public Property ShowNoFilter() As Boolean
        Get
            Return gShowNoFilter
        End Get
        Set(ByVal Value As Boolean)
            gShowNoFilter = Value
        End Set
    End Property
    ''' <summary>
    ''' Show or Hide Comments Panel in Filter builder
    ''' </summary>
    ''' <value>Boolean value True or False</value>
    ''' <returns>Currently setted value</returns>
    ''' <remarks>Currently can't be set in design time</remarks>
    Public Property ShowCommentsPanel() As Boolean
        Get
            Return gShowCommentsPanel
        End Get
        Set(ByVal Value As Boolean)
            gShowCommentsPanel = Value
        End Set
    End Property
    ''' <summary>
    ''' Show or Hide Header Panel 
    ''' </summary>
    ''' <value>Boolean value True or False</value>
    ''' <returns>Currently setted value</returns>
    ''' <remarks>Currently can't be set in design time</remarks>
    Public Property ShowHeaderPanel() As Boolean
        Get
            Return gShowHeaderPanel
        End Get
        Set(ByVal Value As Boolean)
            gShowHeaderPanel = Value
        End Set
    End Property
    ''' <summary>
    ''' Get or Set OptionalHeaderText
    ''' </summary>
    ''' <value>value as a textedit 500 character maximum </value>
    ''' <returns>Currently setted value</returns>
    Public Property OptionalHeaderText() As String
        Get
            Return gOptionalHeaderText
        End Get
        Set(ByVal Value As String)
            gOptionalHeaderText = Value
        End Set
    End Property
    ''' <summary>
    ''' Get or Set OptionalComment
    ''' </summary>
    ''' <value>maximum 500 character</value>
    ''' <returns>Currently setted value</returns>
    Public Property OptionalComment() As String
        Get
            Return gOptionalComment
        End Get
        Set(ByVal Value As String)
            gOptionalComment = Value
        End Set
    End Property

    Public Property HideFilterString() As Boolean
        Get
            Return cHideFilterString.Checked
        End Get
        Set(ByVal Value As Boolean)
            cHideFilterString.Checked = Value
        End Set
    End Property

    ''' <summary>
    ''' Return all controls which were added to parameters panel in this form
    ''' </summary>
    ''' <returns>return all controls in parameter panel</returns>
    Public Property ParametersControlCollection() As Collection
        Get
            ' A Nothing assigned to this collection is replaced with an empty one on the next
            ' read.
            If gParametersControlCollection Is Nothing Then
                gParametersControlCollection = New Collection
            End If
            Return gParametersControlCollection
        End Get
        Set(ByVal pVal As Collection)
            gParametersControlCollection = pVal
        End Set
    End Property

    Private Sub cTabControl_SelectedPageChanged(ByVal sender As System.Object, ByVal e As DevExpress.XtraTab.TabPageChangedEventArgs) Handles cTabControl.SelectedPageChanged
        Try
            If cTabControl.SelectedTabPageIndex = 0 Then 'FilterBuilderTab
                If Not cFilterString.Text = cFilterControl.FilterString Then
                    ' Going back to the builder tab makes the Advanced text the source, so edits
                    ' typed there are not lost.
                    cFilterControl.FilterString = cFilterString.Text
                End If
            ElseIf cTabControl.SelectedTabPageIndex = 1 Then
                'Update the filterstring in Advanced tab
                If Not cFilterString.Text = cFilterControl.FilterString Then
                    cFilterString.Text = cFilterControl.FilterString
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Select the selected filter in the list of filters
    ''' </summary>
    ''' <param name="pFilterName">Name of selected filter</param>
    ''' <remarks>setted filter will be selected in cSavedFilters listBoxControl</remarks>
    Public Sub SetSelectedFilter(ByVal pFilterName As String)
        Try
            sviw_Database_MyFilters.RecordSource.UniqueTable = "sviw_Database_Myfilters"
            If pFilterName Is Nothing Then
                ' Passing Nothing clears the selection and leaves IsFilterSaved as it was.
                cSavedFilters.SelectedIndex = -1
                Exit Sub
            Else
                Dim index As Integer = 0
                Dim dataRow As DataRow
                ' The list index is assumed to follow the order of the rows in the bound table,
                ' because position i in the list is paired with row i here.
                For Each dataRow In CType(CType(cSavedFilters.DataSource, Braletix.Win.Data.afDataObject).DataSource, DataTable).Rows
                    If dataRow("FilterName").ToString() = pFilterName Then
                        ' The designer sets SelectionMode to None, and it must be changed before
                        ' an item can be highlighted. A second row with the same name moves the
                        ' single selection to that later row.
                        cSavedFilters.SelectionMode = SelectionMode.One
                        cSavedFilters.SetSelected(index, True)
                        Me.IsFilterSaved = True
                    Else
                        cSavedFilters.SetSelected(index, False)
                    End If
                    index = index + 1

                Next
            End If
        Catch ex As Exception
            CR3.HandleException(ex)
        End Try


    End Sub

    ''' <summary>
    ''' Info opens only for a selected filter that has a current row and a unique table to describe.
    ''' </summary>
    Private Sub FilterInfo()
        Dim vSelectedItem As String = cSavedFilters.Text
        If String.IsNullOrEmpty(vSelectedItem) Then Exit Sub
        Dim aDb = sviw_Database_MyFilters
        If Not aDb Is Nothing AndAlso Not aDb.CurrentRow Is Nothing AndAlso Not String.IsNullOrEmpty(aDb.RecordSource.UniqueTable) Then
            Dim vSystemInfoDlg As New Braletix.Win.Data.Utils.SystemInfoDlg(aDb, Nothing, Nothing)
            vSystemInfoDlg.TopMost = True
            vSystemInfoDlg.ShowDialog()
        End If
    End Sub

    Private Sub DeleteFilter()
        Dim vResult As MsgBoxResult = MsgBox( VelrevanLocalizer.Active.GetLocalizedString( VelrevanString.afFilterBuilder_ConfirmDeleteFilter), _
                                        MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo, VelrevanLocalizer.Active.GetLocalizedString( VelrevanString.afFilterBuilder_ConfirmDeleteTitle))
        If vResult = MsgBoxResult.Yes Then
            Dim vProcedureCall As New afProcedureCall("sstp_Database_Filters_Delete")
            ' The record is deleted by PrimKey. After the refresh the selection is cleared,
            ' because the deleted row is gone.
            vProcedureCall.Parameters.Add("PrimKey", Me.cSavedFilters.SelectedItem("PrimKey"))
            afAccessLayer.ExecProcedure(vProcedureCall)
            sviw_Database_MyFilters.RefreshDataSource()
            Me.cSavedFilters.Refresh()
            SetSelectedFilter(Nothing)
        End If

    End Sub

    Private Sub RenameFilter()
        ' Get the selected filter name
        Dim vSelectedItem As String
        Dim vName As String = ""
        Dim vNewName As String = ""
        vName = cSavedFilters.Text
        If String.IsNullOrEmpty(vName) Then Exit Sub
        vSelectedItem = cSavedFilters.Text
        RenameFilter:
        Dim vIRenameDlg As New RenameBox
        vNewName = ""

        vIRenameDlg.Title = VelrevanLocalizer.Active.GetLocalizedString( VelrevanString.afFilterBuilder_SaveDialogTitle)
        vIRenameDlg.InfoText = VelrevanLocalizer.Active.GetLocalizedString( VelrevanString.afFilterBuilder_SaveDialogEnterFilterName)
        vIRenameDlg.Value = vSelectedItem
        If vIRenameDlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            vNewName = vIRenameDlg.Value
        End If

        ' A cancelled dialog or an empty name ends the rename without calling the procedure.
        If vNewName = "" Then Exit Sub
        ' Check if the filters with same name exist
        Try
            ' Set the filter name value
            Dim vProcedureCall As New afProcedureCall("sstp_Database_Filters_Rename")
            vProcedureCall.Parameters.Add("PrimKey", cSavedFilters.SelectedItem("PrimKey"))
            vProcedureCall.Parameters.Add("FilterNewName", vNewName)
          
            afAccessLayer.ExecProcedure(vProcedureCall)
            sviw_Database_MyFilters.RefreshDataSource()
            Me.cSavedFilters.Refresh()
            SetSelectedFilter(vNewName)

        Catch vEXc As Exception
            ' The procedure reports a duplicate name through the exception message, which starts
            ' with "FilterAlreadyExists" (Mono repeats a single error's text on a second line). The
            ' dialog then reopens with the rejected name filled in, and this repeats until the
            ' rename succeeds or is cancelled.
            If vEXc.Message.StartsWith("FilterAlreadyExists") Then
                MsgBox(String.Format(VelrevanLocalizer.Active.GetLocalizedString( VelrevanString.afFilterBuilder_FilterRenameFailed), vName), _
                          MsgBoxStyle.Exclamation, VelrevanLocalizer.Active.GetLocalizedString( VelrevanString.afFilterBuilder_FilterRenameFailed))
                vSelectedItem = vNewName
                GoTo RenameFilter
            Else
                MsgBox(vEXc.Message, MsgBoxStyle.Exclamation, "Filter Rename Failed")
            End If
        End Try

    End Sub

    Private Sub cSavedFilters_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cSavedFilters.SelectedValueChanged
        Try
            If gLoadingCompleted = True Then
                ' SelectedValue is the FilterCriteria column, because it is the list's
                ' ValueMember.
                If cSavedFilters.SelectedValue Is Nothing Then
                    Exit Sub
                Else
                    cFilterControl.FilterString = cSavedFilters.SelectedValue.ToString
                    cFilterString.Text = cSavedFilters.SelectedValue.ToString
                    'get comment
                    cOptionalHeaderText.Text = Me.sviw_Database_MyFilters.CurrentRow("OptionalHeaderText").ToString()
                    cOptionalComment.Text = Me.sviw_Database_MyFilters.CurrentRow("OptionalComment").ToString()
                    OptionalComment = cOptionalComment.Text.ToString()
                    OptionalHeaderText = cOptionalHeaderText.Text.ToString()
                    ' The context menu is built once and reused. Its Delete, Rename and Info
                    ' actions always apply to the filter now selected.
                    If Me.cSavedFilters.ContextMenuStrip Is Nothing Then
                        Dim ContextMenuStrip1 As New ContextMenuStrip
                        ContextMenuStrip1.Items.Add(VelrevanLocalizer.Active.GetLocalizedString( VelrevanString.af_Delete), Nothing, AddressOf DeleteFilter)
                        ContextMenuStrip1.Items.Add(VelrevanLocalizer.Active.GetLocalizedString( VelrevanString.af_Rename), Nothing, AddressOf RenameFilter)
                        ContextMenuStrip1.Items.Add(VelrevanLocalizer.Active.GetLocalizedString( VelrevanString.afFilterBuilder_FilterInfo), Nothing, AddressOf FilterInfo)

                        Me.cSavedFilters.ContextMenuStrip = ContextMenuStrip1
                    End If
                End If
            End If
        Catch ex As Exception
            CR3.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Save the current filter as a new filter
    ''' </summary>
    ''' <remarks>User can give name for new filter</remarks>
    Private Sub SaveFilterAs(ByVal pNew As Integer)
        Dim vDb As New Braletix.Win.Data.afCurrentDB
        Dim vSelectedItem As String
        Dim vNewName As String = ""
        Dim vCross As Boolean
        SaveFilterAs:
        Dim vIFilterDlg As New SaveFilterDlg
        ' pNew is 1 to create a new filter and 0 to edit the selected one. When editing, the
        ' dialog opens filled with the current name and cross-domain flag.
        If (pNew = 0) Then
            vIFilterDlg.gFilterName = cSavedFilters.SelectedItem("FilterName").ToString()
            vIFilterDlg.gCrossDomain = CBool(sviw_Database_MyFilters.CurrentRow("CrossDomain").ToString())
        End If
        vIFilterDlg.ShowDialog()
        vSelectedItem = vIFilterDlg.gFilterName
        vCross = vIFilterDlg.gCrossDomain
        vIFilterDlg.Dispose()
        ' An empty name, from cancelling or leaving the box blank, saves nothing.
        If vSelectedItem = "" Then Exit Sub
        Try
            ' Save the filter name value
            Dim vProcedureCall As New afProcedureCall("sstp_Database_Filters_Save")
            vProcedureCall.Parameters.Add("DBObjectID", ViewName)
            If pNew = 1 Then
                vProcedureCall.Parameters.Add("FilterName", vSelectedItem)
            Else
                ' When editing, FilterName identifies the stored filter and NewFilterName carries
                ' the possibly changed name.
                vProcedureCall.Parameters.Add("FilterName", cSavedFilters.SelectedItem("FilterName").ToString())
            End If
            vProcedureCall.Parameters.Add("NewFilterName", vSelectedItem)
            ' An empty filter leaves FilterCriteria as Nothing. The null-reference exception this
            ' raises is reported as blank criteria by the handler below.
            vProcedureCall.Parameters.Add("FilterCriteria", cFilterControl.FilterCriteria.ToString)
            vProcedureCall.Parameters.Add("CreateNew", pNew)
            vProcedureCall.Parameters.Add("CrossDomain", vCross)

            ' The comment and header text are passed only when their panels are shown. With a
            ' panel hidden, that parameter is not sent at all.
            If ShowCommentsPanel = True Then
                vProcedureCall.Parameters.Add("OptionalComment", cOptionalComment.Text.ToString)
            End If

            If ShowHeaderPanel = True Then
                vProcedureCall.Parameters.Add("OptionalHeaderText", cOptionalHeaderText.Text.ToString)
            End If

            afAccessLayer.ExecProcedure(vProcedureCall)
            sviw_Database_MyFilters.RefreshDataSource()
            Me.cSavedFilters.Refresh()
            Me.IsFilterSaved = True
            SetSelectedFilter(vSelectedItem)
        Catch vEXc As Exception
            ' On a duplicate name the save dialog is shown again, just as rename does.
            If vEXc.Message.StartsWith("FilterAlreadyExists") Then
                MsgBox(String.Format(VelrevanLocalizer.Active.GetLocalizedString( VelrevanString.afFilterBuilder_SaveDialogAlreadyExistsText), vSelectedItem), _
                          MsgBoxStyle.Exclamation, VelrevanLocalizer.Active.GetLocalizedString( VelrevanString.afFilterBuilder_FilterRenameFailed))
                vNewName = vSelectedItem
                GoTo SaveFilterAs
            ElseIf TypeOf vEXc Is NullReferenceException Then
                MsgBox(VelrevanLocalizer.Active.GetLocalizedString( VelrevanString.afFilterBuilder_BlankFilterCriteria), _
                                     MsgBoxStyle.Exclamation, VelrevanLocalizer.Active.GetLocalizedString( VelrevanString.afFilterBuilder_SaveDialogTitle) & " " & VelrevanLocalizer.Active.GetLocalizedString( VelrevanString.af_Failed))
            Else
                MsgBox(vEXc.Message, _
                       MsgBoxStyle.Exclamation, VelrevanLocalizer.Active.GetLocalizedString( VelrevanString.afFilterBuilder_SaveDialogTitle) & VelrevanLocalizer.Active.GetLocalizedString( VelrevanString.af_Failed))
            End If
        End Try
    End Sub

    Private Sub Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cSave.Click
        Try
            ' Save the current user selection
            Dim vDb As New Braletix.Win.Data.afCurrentDB
            Dim vSelectedItem As String
            'Check if a filter is already selected
            If Not cSavedFilters.SelectedValue Is Nothing AndAlso Not cSavedFilters.SelectedValue.ToString = "" Then
                'Get the selected filter name 
                vSelectedItem = cSavedFilters.Text

                ' Compares with nothing to avoid crash if no filter is selected in listbox control.
                ' Set the filter name value
                Dim vProcedureCall As New afProcedureCall("sstp_Database_Filters_Save")
                vProcedureCall.Parameters.Add("DBObjectID", ViewName)
                vProcedureCall.Parameters.Add("FilterName", vSelectedItem)
                ' PrimKey comes from the current row of the data object. It is expected to be the
                ' same record as the selected list item.
                vProcedureCall.Parameters.Add("PrimKey", sviw_Database_MyFilters.CurrentRow("PrimKey"))
                vProcedureCall.Parameters.Add("FilterCriteria", cFilterControl.FilterCriteria.ToString)
                vProcedureCall.Parameters.Add("CreateNew", 0)

                If ShowCommentsPanel = True Then
                    vProcedureCall.Parameters.Add("OptionalComment", cOptionalComment.Text.ToString)
                End If

                If ShowHeaderPanel = True Then
                    vProcedureCall.Parameters.Add("OptionalHeaderText", cOptionalHeaderText.Text.ToString)
                End If

                ' Ask user if he really wants to replace the filter
                Dim vResult As MsgBoxResult
                vResult = MsgBox(String.Format(VelrevanLocalizer.Active.GetLocalizedString( VelrevanString.afFilterBuilder_SaveDialogReplaceFilterText), vSelectedItem), _
                              MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, VelrevanLocalizer.Active.GetLocalizedString( VelrevanString.afFilterBuilder_SaveDialogTitle))
                ' Answering No does not cancel. It opens Save As so the filter can be stored under
                ' a new name.
                If vResult = MsgBoxResult.Yes Then
                    ' Execute the procedure, to save
                    afAccessLayer.ExecProcedure(vProcedureCall)
                    IsFilterSaved = True
                Else
                    ' User decides to show saveas dialog to specify unique name
                    SaveFilterAs(1)
                    Exit Sub
                End If

            Else
                SaveFilterAs(1)
                Exit Sub
            End If
            ' And update the datasource of the List to refresh
            sviw_Database_MyFilters.RefreshDataSource()
            Me.cSavedFilters.Refresh()
            ' Reselecting by name marks the filter as saved again after the list has been
            ' refreshed.
            SetSelectedFilter(vSelectedItem)

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub SaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cSaveAs.Click
        'Call SaveFilterAs with parameter 1
        ' if parameter =1 create new filter, if 0 rename the filter
        SaveFilterAs(1)
    End Sub

    ''' <summary>
    ''' Load all column names and aliases for current view
    ''' </summary>
    ''' <remarks>Load column names and aliases to DataTable gFieldAliases. If ViewName is empty or columns have been loaded already nothing is done</remarks>
    Private Sub GetFilterColumns()
        ' The aliases are loaded once per view. An empty ViewName loads nothing, which leaves the
        ' filter control with no columns.
        If Not String.IsNullOrEmpty(gViewName) AndAlso gFieldAliases Is Nothing Then
            ' Single quotes in the view name are doubled for the SQL literal, so O'Brien becomes
            ' O''Brien.
            gFieldAliases = New Braletix.Win.Data.afCurrentDB().GetData("sviw_Database_MY_FieldsWithAlias", "FieldAlias, UICulture, DBObjectID, FieldName, DataType, ValueListRecordSource, ValueListValueMember", "DBObjectID = '" & Replace(ViewName, "'", "''") & "'", "FieldName")
        End If
    End Sub

    ''' <summary>
    ''' Load filters and fields to Filter control with specific method
    ''' </summary>
    ''' <remarks>Initiate the control by loading the filters and the fields for a view. AddField must be called separately for each field</remarks>
    Public Sub LoadFiltersAndFields()

        Try
            ' These are captured before RefreshDataSource rebinds the list. FilterName reads the
            ' list's text, and the rebinding can change it.
            Dim vCurrentFilterName As String = FilterName
            Dim vCurrentFilterString As String = FilterString
            Dim vCurrentFilterChanged As Boolean = False
            ' This is true when the editor's filter no longer equals the last value assigned
            ' through FilterString. In that case the saved filter is not reselected, so the user's
            ' unsaved edit is kept.
            If Not If(gFilterString, "").Equals(FilterString) Then
                vCurrentFilterChanged = True
            End If
            ' Load saved filters for this view
            sviw_Database_MyFilters.RecordSource.SelectColumns.Clear()
            sviw_Database_MyFilters.RecordSource.ViewName = "sviw_Database_MyFilters"
            sviw_Database_MyFilters.RecordSource.UniqueTable = "stbl_Database_Filters"
            sviw_Database_MyFilters.RecordSource.SelectColumns.Add("DBObjectID")
            sviw_Database_MyFilters.RecordSource.SelectColumns.Add("FilterName")
            sviw_Database_MyFilters.RecordSource.SelectColumns.Add("FilterCriteria")
            sviw_Database_MyFilters.RecordSource.SelectColumns.Add("Domain")
            sviw_Database_MyFilters.RecordSource.SelectColumns.Add("CrossDomain")
            sviw_Database_MyFilters.RecordSource.SelectColumns.Add("OptionalHeaderText")
            sviw_Database_MyFilters.RecordSource.SelectColumns.Add("OptionalComment")
            If gShowNoFilter Then
                ' Rows with DBObjectID '*' belong to every view. They are listed only when
                ' ShowNoFilter is set.
                sviw_Database_MyFilters.RecordSource.WhereClause = "DBObjectID='" & Replace(ViewName, "'", "''") & "' OR DBObjectID='*'"
            Else
                sviw_Database_MyFilters.RecordSource.WhereClause = "DBObjectID='" & Replace(ViewName, "'", "''") & "'"
            End If
            sviw_Database_MyFilters.RefreshDataSource()

            If Not String.IsNullOrEmpty(vCurrentFilterName) Then
                Me.FilterName = vCurrentFilterName
                ' Seems that we need this at least
                ' fill the filters list here and supress the extra warnings.
                Me.cSavedFilters.Text = vCurrentFilterName
            End If

            ' This restores the last filter assigned through FilterString, which already uses
            ' aliases.
            Me.cFilterControl.FilterString = Me.gFilterString
            Me.cOptionalHeaderText.Text = Me.gOptionalHeaderText
            Me.cOptionalComment.Text = Me.gOptionalComment

            ClearColumnMenu()
            'Add fields and aliases

            GetFilterColumns()
            If Not gFieldAliases Is Nothing Then
                Dim lFieldName As String
                Dim lValueType As System.Type
                Me.cFilterControl.FilterColumns.Clear()
                For Each lRow As DataRow In gFieldAliases.Rows

                    lFieldName = lRow("FieldAlias").ToString()

                    Dim thisRowDataType As String = lRow("DataType").ToString()
                    ' Anything not listed here, including unknown SQL types, is filtered as a
                    ' String.
                    If thisRowDataType = "nvarchar" Then
                        lValueType = GetType(System.String)
                    ElseIf thisRowDataType = "varchar" Then
                        lValueType = GetType(System.String)
                    ElseIf thisRowDataType = "datetime" Then
                        lValueType = GetType(System.DateTime)
                    ElseIf thisRowDataType = "smalldatetime" Then
                        lValueType = GetType(System.DateTime)
                    ElseIf thisRowDataType = "date" Then
                        lValueType = GetType(System.DateTime)
                    ElseIf thisRowDataType = "decimal" OrElse thisRowDataType = "numeric" OrElse thisRowDataType = "float" Then
                        lValueType = GetType(System.Double)
                    ElseIf thisRowDataType = "int" OrElse thisRowDataType = "bit" Then
                        lValueType = GetType(System.Int32)
                    Else
                        lValueType = GetType(System.String)
                    End If

                    ' varchar, nvarchar, smalldatetime, datetime, date, int, bit

                    If Not IsDBNull(lRow("ValueListRecordSource")) Then
                        Dim lRecordSource As String = CStr(lRow("ValueListRecordSource"))
                        If Not String.IsNullOrEmpty(lRecordSource) Then
                            Try

                                Dim bOption As New Braletix.Win.Controls.Utils.afGridLookup.afGridLookupRepositoryItem

                                ' A non-null but empty ValueListRecordSource adds no filter column
                                ' at all for that field. If deserialisation fails, the field is
                                ' skipped, the error is reported and the loop moves on.
                                bOption.RecordSource = Global.Braletix.Common.Serialization.DeSerializeObject(lRecordSource, GetType(Global.Braletix.Common.Data.afRecordSource))
                                bOption.RecordSource.SelectColumns.ExcludePrimKey = True
                                bOption.RecordSource.MaxRecords = -1 ' Reset MaxRecors back to default


                                Dim thisFieldName As String
                                For Each lColum As Global.Braletix.Common.Data.Columns.afSelectColumn In bOption.RecordSource.SelectColumns
                                    thisFieldName = CStr(IIf(String.IsNullOrEmpty(lColum.FieldAlias), lColum.Name, lColum.FieldAlias))
                                    If thisFieldName.Equals(lFieldName, StringComparison.InvariantCultureIgnoreCase) Then
                                        ' The lookup returns the column whose alias, or whose name
                                        ' when it has no alias, matches the filter field, ignoring
                                        ' case. With no match, ValueMember stays unset.
                                        bOption.ValueMember = lFieldName
                                    End If
                                    lColum.DisplayWidth = 45
                                Next
                                bOption.ForceReloadPopup = True

                                ' Setup the width of poupup
                                bOption.PopUpWidth = 45 * bOption.RecordSource.SelectColumns.Count

                                ' Filter columns are keyed by the alias, not the field name.
                                ' FilterString maps between the two, so a saved criteria string
                                ' always holds real field names while the editor shows aliases.
                                Me.cFilterControl.FilterColumns.Add(New DevExpress.XtraEditors.Filtering.UnboundFilterColumn(lFieldName, lFieldName, lValueType, bOption, DevExpress.Data.Filtering.Helpers.FilterColumnClauseClass.[String]))
                            Catch ex As Exception
                                CR3.HandleException(ex)
                            End Try
                        End If
                    Else
                        If lValueType Is GetType(System.DateTime) Then
                            Me.cFilterControl.FilterColumns.Add(New DevExpress.XtraEditors.Filtering.UnboundFilterColumn(lFieldName, lFieldName, lValueType, New RepositoryItemDateEdit, DevExpress.Data.Filtering.Helpers.FilterColumnClauseClass.Generic))
                        Else
                            ' A bit field is typed Int32 above but edited with a check box. The
                            ' grayed null style lets "not set" be told apart from 0.
                            If lRow("DataType").ToString() = "bit" Then
                                Dim vCheckEdits = New RepositoryItemCheckEdit()
                                vCheckEdits.NullStyle = StyleIndeterminate.Grayed
                                Me.cFilterControl.FilterColumns.Add(New DevExpress.XtraEditors.Filtering.UnboundFilterColumn(lFieldName, lFieldName, lValueType, vCheckEdits, DevExpress.Data.Filtering.Helpers.FilterColumnClauseClass.Generic))
                            Else
                                Me.cFilterControl.FilterColumns.Add(New DevExpress.XtraEditors.Filtering.UnboundFilterColumn(lFieldName, lFieldName, lValueType, New RepositoryItemTextEdit, DevExpress.Data.Filtering.Helpers.FilterColumnClauseClass.[String]))
                            End If
                        End If
                    End If

                Next
            End If

            'call this method after loading filters and fields
            gLoadingCompleted = True

            ' Set the currently selected filter again
            If (Not String.IsNullOrEmpty(gFilterName)) And (vCurrentFilterChanged = False) Then

                If Not String.IsNullOrEmpty(vCurrentFilterString) Then
                    SetSelectedFilter(gFilterName)
                Else 
                    ' An empty filter string selects the row whose name is "No Filter" rather than
                    ' the remembered name.
                    SetSelectedFilter("No Filter")
                End If

                ' Sharing to be enabled only if a Filter is selected
                Me.cSharing.Enabled = True
            Else
                Me.cSavedFilters.SelectedIndex = -1
                Me.cSharing.Enabled = False
                If Not String.IsNullOrEmpty(Me.OptionalHeaderText) Then
                    Me.cOptionalHeaderText.Text = Me.OptionalHeaderText
                Else
                    Me.cOptionalHeaderText.Text = ""
                End If
                ' Set the current filter string if nothing was loaded.
                FilterString = vCurrentFilterString
            End If

        Catch ex As Exception
            CR3.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Redirect the tab order of filter builder
    ''' </summary>
    ''' <remarks>Resolve the problem of tab order</remarks>
    Public Sub ClearColumnMenu()
        ' ClearColumnMenu is non-public in DevExpress, so it is reached by reflection. If no such
        ' method exists in the loaded DevExpress assembly, GetMethod returns Nothing and Invoke
        ' throws.
        Dim vMethod As MethodInfo = GetType(FilterControlViewInfo).GetMethod("ClearColumnMenu", BindingFlags.NonPublic Or BindingFlags.Instance)
        vMethod.Invoke(Me.cFilterControl.FilterViewInfo, Nothing)
    End Sub

    Private Sub afFilterBuilder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        LoadFiltersAndFields()


        CheckForDefaultFilter()

        ShowCommentsPane()

        ShowHeaderPane()

        Me.cLblSavedFilters.Text =  VelrevanLocalizer.Active.GetLocalizedString( VelrevanString.afFilterBuilder_SavedFilters)
        Me.cSave.Text =  VelrevanLocalizer.Active.GetLocalizedString( VelrevanString.af_Save)
        Me.cSaveAs.Text =  VelrevanLocalizer.Active.GetLocalizedString( VelrevanString.af_SaveAs)
        Me.cSharing.Text =  VelrevanLocalizer.Active.GetLocalizedString( VelrevanString.afFilterBuilder_Sharing)
        Me.cTabPageFilterBuilder.Text =  VelrevanLocalizer.Active.GetLocalizedString( VelrevanString.afFilterBuilder_FilterBuilderTab)
        Me.cTabPageAdvanced.Text =  VelrevanLocalizer.Active.GetLocalizedString( VelrevanString.af_Advanced)
        Me.cOptionalCommentLabel.Text =  VelrevanLocalizer.Active.GetLocalizedString( VelrevanString.afFilterBuilder_OptionalComment)
        Me.cOptionalHeaderTextLabel.Text =  VelrevanLocalizer.Active.GetLocalizedString( VelrevanString.afFilterBuilder_OptionalHeaderText)

    End Sub

    Private Sub ShowCommentsPane()
        If ShowCommentsPanel = False Then
            'Hide the comments control
            Me.cCommentsPanel.Visible = False
        End If
    End Sub

    Private Sub ShowHeaderPane()
        If ShowHeaderPanel = False Then
            'Hide the Header panel
            Me.cHeaderPanel.Visible = False
        End If
    End Sub

    Private Sub CheckForDefaultFilter()
        For Each rowObject As Object In Me.sviw_Database_MyFilters.DataSource.Rows
            If rowObject("FilterCriteria") = gDefaultFilter Then

            End If
        Next
    End Sub

    Private Sub QueryCheckStateByValue(ByVal sender As Object, ByVal e As QueryCheckStateByValueEventArgs)
        Dim value As String = e.Value.ToString
        Select Case value
            ' Text forms of true and false are mapped, and any other value shows as indeterminate.
            ' Setting Handled keeps the editor from applying its own conversion.
            Case "True", "Yes", "1"
                e.CheckState = CheckState.Checked
            Case "False", "No", "0"
                e.CheckState = CheckState.Unchecked
            Case Else
                e.CheckState = CheckState.Indeterminate
        End Select
        e.Handled = True
    End Sub

    Private Sub cSharing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cSharing.Click
        Try
            'The filter can be shared to other users
            Dim vSharingForm As Form

            If Not cSavedFilters.SelectedItem Is Nothing Then
                vSharingForm = New Sharing(cSavedFilters.SelectedItem("PrimKey").ToString)
                ' If user is manager of the Shared filter then onlyhe can change the flags of Sharing filter 
                'which is being shared by him.
                'Other users who are shared filter from him cannot change the sharing flags.

                vSharingForm.ShowDialog()
            End If
        Catch ex As Exception
            CR3.HandleException(ex)
        End Try
    End Sub


    Private Sub cSavedFilters_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cSavedFilters.SelectedIndexChanged
        Me.IsFilterSaved = True
        EnableOrDisableSharingButton()
        If Me.sviw_Database_MyFilters.CurrentRow IsNot Nothing Then
            ' The check box is disabled in the designer, so it only reflects the stored
            ' CrossDomain flag.
            cCheck.Checked = (sviw_Database_MyFilters.CurrentRow("CrossDomain") = True)
        End If
    End Sub

    Private Sub EnableOrDisableSharingButton()
        Try
            'Check is the logged in user is the owner of the currently selected filter. only the owner of the filter can share it.
            If cSavedFilters.SelectedItem Is Nothing Then
                cSharing.Enabled = False
            Else
                Dim vDb As New Braletix.Win.Data.afCurrentDB
                Dim vTable As New DataTable
                ' Sharing is enabled only when the current user has Manager access to a filter
                ' with this name. Single quotes in the name are doubled for the SQL literal.
                vTable = vDb.GetData("sviw_Database_MyFilters", "FilterName", "FilterName='" & cSavedFilters.SelectedItem("FilterName").replace("'","''") & "' AND AccessLevel='Manager'", Nothing)
                If vTable.Rows.Count = 0 Then
                    cSharing.Enabled = False
                Else
                    cSharing.Enabled = True
                End If
            End If
        Catch ex As Exception
            CR3.HandleException(ex)
        End Try
    End Sub

    Private Sub cFilterString_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cFilterString.LostFocus
        ' A failing statement is skipped here, not raised. Text that cannot be parsed as criteria
        ' still marks the filter unsaved.
        On Error Resume Next
        If Not Me.cFilterString.Text = cFilterControl.FilterString Then
            Me.cFilterControl.FilterString = Me.cFilterString.Text
            IsFilterSaved = False
        End If
    End Sub

    Private Sub cFilterControl_FilterChanged(ByVal sender As Object, ByVal e As FilterChangedEventArgs) Handles cFilterControl.FilterChanged
        IsFilterSaved = False
        If (e.Action = FilterChangedAction.ValueChanged OrElse e.Action = FilterChangedAction.AddNode) AndAlso TypeOf e.CurrentNode Is ClauseNode Then
            Dim ColumnName As String = (CType(e.CurrentNode, ClauseNode)).FirstOperand.PropertyName
            ' The editor type is compared exactly, not with TypeOf. Editors derived from
            ' RepositoryItemTextEdit, such as the date editor, therefore keep whatever operator
            ' the user picked.
            If Me.cFilterControl.FilterColumns.Item(ColumnName).ColumnEditor.[GetType]().Equals(GetType(Braletix.Win.Controls.Utils.afGridLookup.afGridLookupRepositoryItem)) Then
                ' A lookup column can only match a value from its list, so its operator is forced
                ' to Equals whenever a value is set or a node is added.
                CType(e.CurrentNode, ClauseNode).Operation = DevExpress.Data.Filtering.Helpers.ClauseType.Equals
                ' The labels are rebuilt so that the node's displayed text shows the operator that
                ' was forced onto it.
                e.CurrentNode.LabelInfo.CreateLabelInfoTexts(e.CurrentNode)
            ElseIf Me.cFilterControl.FilterColumns.Item(ColumnName).ColumnEditor.[GetType]().Equals(GetType(DevExpress.XtraEditors.Repository.RepositoryItemTextEdit)) Then
                ' Text columns are forced to BeginsWith on each value change. A different operator
                ' chosen for a text column is replaced when its value is next edited.
                CType(e.CurrentNode, ClauseNode).Operation = DevExpress.Data.Filtering.Helpers.ClauseType.BeginsWith
                e.CurrentNode.LabelInfo.CreateLabelInfoTexts(e.CurrentNode)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Clear the filter
    ''' </summary>
    Public Sub Clear()
        Me.cSavedFilters.Items.Clear()
        Me.cFilterControl.FilterColumns.Clear()
        ' An empty ViewName means the reload below lists only filters stored with an empty
        ' DBObjectID, plus any '*' rows, and adds no filter columns.
        Me.ViewName = ""
        Me.cFilterControl.FilterString = ""
        Me.cFilterString.Text = ""
        ' The comment and header boxes are only cleared while their panels are visible. Hidden
        ' panels keep their text.
        If ShowCommentsPanel = True Then
            Me.cOptionalComment.Text = ""
        End If
        If ShowHeaderPanel = True Then
            Me.cOptionalHeaderText.Text = ""
        End If
        Me.LoadFiltersAndFields()
    End Sub

    Private Sub cSavedFilters_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles cSavedFilters.Enter
        ' The list starts with SelectionMode None and becomes selectable once it gets focus.
        Me.cSavedFilters.SelectionMode = SelectionMode.One
    End Sub

    Private Sub cTabControl_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cTabControl.Leave
        ' Focus goes to the label when leaving the tabs, so the tab order does not move into the
        ' filter editor again.
        Me.cLblSavedFilters.Focus()
    End Sub

    Private Sub cEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cEdit.Click
        ' Edit needs a selected filter, because it rewrites that filter through SaveFilterAs(0).
        If Me.cSavedFilters.SelectedIndex > -1 Then
            Me.SaveFilterAs(0)
        Else
            MsgBox("Please select filter to edit", MsgBoxStyle.Exclamation, "Filter Edit Failed")
        End If
    End Sub

    Private Sub cOptionalHeaderText_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cOptionalHeaderText.EditValueChanged
        ' The property is kept equal to the editor text so callers read what the user typed.
        Me.OptionalHeaderText = Me.cOptionalHeaderText.Text.ToString
    End Sub

    Private Sub cOptionalComment_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cOptionalComment.EditValueChanged
        Me.OptionalComment = Me.cOptionalComment.Text.ToString
    End Sub

    Private Sub cSavedFilters_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cSavedFilters.KeyDown
        If e.KeyCode = Keys.Delete Then
            ' Delete asks for confirmation before anything is removed.
            DeleteFilter()
        End If
    End Sub
    ''' <summary>
    ''' Load the parameters for the filter
    ''' </summary>
    ''' <remarks>sviw_WinClient_ReportsParameters will be used to load the parameters</remarks>
    Public Sub LoadReportParameters()
        Dim vReportsParametersRecordSource As New Braletix.Common.Data.afRecordSource("sviw_WinClient_ReportsParameters")
        vReportsParametersRecordSource.SelectColumns.Add("Name")
        vReportsParametersRecordSource.SelectColumns.Add("DataType")
        vReportsParametersRecordSource.SelectColumns.Add("Description")
        vReportsParametersRecordSource.SelectColumns.Add("RecordSource")
        vReportsParametersRecordSource.SelectColumns.Add("Items")
        vReportsParametersRecordSource.SelectColumns.Add("ValueMember")
        vReportsParametersRecordSource.SelectColumns.Add("Label")
        vReportsParametersRecordSource.SelectColumns.Add("DefaultValue")
        vReportsParametersRecordSource.WhereClause = "ReportId = '" + Replace(ReportId, "'", "''") + "'"
        vReportsParametersRecordSource.OrderByColumns.Add("SortOrder")

        Dim vReportParameterDataTable As DataTable = Nothing
        Try
            'Read data from datable in vReportParameterDataTable and add control according data into panel
            vReportParameterDataTable = afAccessLayer.GetData(vReportsParametersRecordSource)
            Dim vRowNumber As Integer = 1
            Me.cTableLayoutPanel.RowCount = vReportParameterDataTable.Rows.Count
            ' Row 0 holds the hidden designer label, so parameter controls start at row 1.
            Me.cTableLayoutPanel.RowStyles.Item(0).Height = 20


            If vReportParameterDataTable.Rows.Count > 0 Then
                Me.cPanelParameter.Visible = True
                Me.cTableLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
                ' One extra row of space is kept for that first row. For example, 3 parameters
                ' give a height of (3 + 1) * 35 = 140.
                Me.cPanelParameter.Height = (vReportParameterDataTable.Rows.Count + 1) * 35
                For Each vRow As DataRow In vReportParameterDataTable.Rows
                    'Add label to cTableLayoutControl
                    AddLabelToLayoutControl(vRowNumber, 0, vRow("Label").ToString())
                    'Check if value of items is dbnull and recordsource and value member are not dbnull
                    If Not IsDBNull(vRow("RecordSource")) And Not IsDBNull(vRow("ValueMember")) Then
                        'read data into datable, and add control to cTableLayout 
                        Dim vParameterDataTable As DataTable
                        vParameterDataTable = CType(LoadDataFromRecordSource(CStr(vRow("RecordSource"))), DataTable)
                        Dim vAf_Cols As New Collection

                        Dim vDefaultValue As String = Nothing
                        Dim vCount As Integer = 0
                        For Each vSubRow As DataRow In vParameterDataTable.Rows
                            If vCount = 0 Then
                                If IsDBNull(vRow("DefaultValue")) Then
                                    ' Without a configured default, the first value of the lookup
                                    ' becomes the default.
                                    vDefaultValue = vSubRow.Item(vRow("ValueMember"))
                                Else
                                    vDefaultValue = vRow("DefaultValue").ToString()
                                End If
                            End If
                            vAf_Cols.Add(vSubRow(vRow("ValueMember").ToString()), Nothing, Nothing, Nothing)
                            vCount = vCount + 1
                        Next
                        'Add parameters to layout control
                        AddDDCtrlToTableLayoutControl(vRow("Name").ToString(), vRow("DataType").ToString(), vAf_Cols, vRowNumber, 1, vDefaultValue, vRow("Description").ToString())
                    ElseIf Not IsDBNull(vRow("Items")) Then
                        'there is only item values but no record source, so parameter will be a list values
                        Dim vItems() As String = vRow("Items").ToString().Split(vbCrLf)

                        AddDDCtrlToTableLayoutControl(CStr(vRow("Name")), CStr(vRow("DataType")), vItems, vRowNumber, 1, vRow("DefaultValue").ToString(), vRow("Description").ToString())
                    Else
                        AddCtrlToTableLayoutControl(CStr(vRow("Name")), CStr(vRow("DataType")), vRowNumber, 1, vRow("DefaultValue").ToString(), vRow("Description").ToString())
                    End If
                    vRowNumber = vRowNumber + 1
                Next
            Else
                ' With no parameters, the panel is hidden and the builder tab is brought to the
                ' front.
                Me.cPanelParameter.Visible = False
                Me.cTabControl.SelectedTabPage = Me.cTabPageFilterBuilder
            End If
        Catch ex As Exception
            CR3.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Add label to tablelayoutControl
    ''' </summary>
    ''' <param name="pRow">Row number</param>
    ''' <param name="pColumn">Column number</param>
    ''' <param name="pLabel">Text</param>
    Private Sub AddLabelToLayoutControl(ByVal pRow As Integer, ByVal pColumn As Integer, ByVal pLabel As String)
        Dim newLabel As New DevExpress.XtraEditors.LabelControl
        newLabel.Text = pLabel
        newLabel.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.cTableLayoutPanel.Controls.Add(newLabel, pColumn, pRow)
    End Sub

    ''' <summary>
    ''' Add Control which will take the values for Report parameters in cTableLayoutPanel
    ''' </summary>
    ''' <param name="pName">Name</param>
    ''' <param name="pDataType">DataType as in vb variable like int, string, date</param>
    ''' <param name="pRow">Row Number of ControlCollection</param>
    ''' <param name="pColumn">Column Number of ControlCollStio</param>
    ''' <param name="pDefaultValue">The default value which will be shown in the parameters control when control is loaded, it can be a string or nothing</param>
    ''' <param name="pDescription">Description of Field as a string</param>
    ''' <remarks>Add Controls to Panel and sets its name, Tag, Default values, height etc.</remarks>
    Private Sub AddCtrlToTableLayoutControl(ByVal pName As String, ByVal pDataType As String, ByVal pRow As Integer, ByVal pColumn As Integer, ByVal pDefaultValue As Object, ByVal pDescription As String)
        ' This stays a bare BaseEdit for any data type not named below.
        Dim lNewBaseEdit As New DevExpress.XtraEditors.BaseEdit()
        Select Case pDataType
            Case "String"
                lNewBaseEdit = New DevExpress.XtraEditors.TextEdit()
                Me.cTableLayoutPanel.Controls.Add(lNewBaseEdit, pColumn, pRow)
            Case "Integer"
                lNewBaseEdit = New DevExpress.XtraEditors.TextEdit()
                lNewBaseEdit.Properties.EditFormat.FormatType = FormatType.Numeric
                ' n0 shows whole numbers with group separators, for example 1234 as 1,234 under an
                ' English culture.
                lNewBaseEdit.Properties.EditFormat.FormatString = "n0"
                Me.cTableLayoutPanel.Controls.Add(lNewBaseEdit, pColumn, pRow)
            Case "Date"
                lNewBaseEdit = New DevExpress.XtraEditors.DateEdit()
                Me.cTableLayoutPanel.Controls.Add(lNewBaseEdit, pColumn, pRow)
            Case "Double"
                lNewBaseEdit = New DevExpress.XtraEditors.TextEdit()
                lNewBaseEdit.Properties.EditFormat.FormatType = FormatType.Numeric
                ' n2 keeps two decimals, for example 1234.5 as 1,234.50 under an English culture.
                lNewBaseEdit.Properties.EditFormat.FormatString = "n2"
            Case "Boolean"
                lNewBaseEdit = New DevExpress.XtraEditors.CheckEdit()
            Case Else

        End Select
        lNewBaseEdit.EditValue = pDefaultValue
        lNewBaseEdit.ToolTip = pDescription
        If Not pDataType.Equals("Boolean", StringComparison.InvariantCultureIgnoreCase) Then
            ' Check boxes keep their natural width, and every other editor is 200 wide.
            lNewBaseEdit.Width = 200
        End If
        ' Callers find each value through ParametersControlCollection, using Name as the parameter
        ' name and Tag as its declared data type.
        lNewBaseEdit.Name = pName
        lNewBaseEdit.Tag = pDataType
        ParametersControlCollection.Add(lNewBaseEdit)
        Me.cTableLayoutPanel.Controls.Add(lNewBaseEdit, pColumn, pRow)
    End Sub

    ''' <summary>
    ''' Add dropdown Control which will take the values for report parameters ccTableLayoutPanel
    ''' </summary>
    ''' <param name="pName"> Name of parameter and control also</param>
    ''' <param name="pDataType">DataType as in VB variables like int, String, dater</param>
    ''' <param name="pItems">Values for dropdown control</param>
    ''' <param name="pRow">Row number in control collection</param>
    ''' <param name="pColumn">Column number in ControlCollection</param>
    ''' <param name="pDefaultValue">The default value which will be shown in the parameters control when control is loaded, it can be a string or nothing</param>
    ''' <param name="pDescription">Description of Field as a string</param>
    ''' <remarks>Parameters values will be shown as a dropdown list. If any of the Value is dateTime value list will show only Short Date Strings</remarks>
    Private Sub AddDDCtrlToTableLayoutControl(ByVal pName As String, ByVal pDataType As String, ByVal pItems As Object, ByVal pRow As Integer, ByVal pColumn As Integer, ByVal pDefaultValue As Object, ByVal pDescription As String)
        'Add items to dropdown sctrl and then add to ControlCollection
        Dim lNewDDCtrl As New DevExpress.XtraEditors.ComboBoxEdit
        ' Typing is disabled, so only listed values can be chosen.
        lNewDDCtrl.Properties.TextEditStyle = TextEditStyles.DisableTextEditor
        Dim vCount As Integer = 0
        For Each lItem In pItems
            ' DBNull and empty items are skipped, so the list can hold fewer entries than the
            ' source.
            If Not IsDBNull(lItem) AndAlso Not String.IsNullOrEmpty(CStr(lItem)) Then

                Try
                    If Not TypeOf lItem Is DateTime Then
                        lNewDDCtrl.Properties.Items.Add(lItem.ToString.Trim())
                        lNewDDCtrl.Properties.DisplayFormat.FormatType = FormatType.None
                    Else
                        ' Dates are listed as short date strings in the current culture, with no
                        ' time part.
                        lNewDDCtrl.Properties.Items.Add(DirectCast(lItem, DateTime).ToShortDateString())
                        lNewDDCtrl.Properties.DisplayFormat.FormatType = FormatType.DateTime
                        lNewDDCtrl.Properties.DisplayFormat.FormatString = "d"
                    End If
                Catch ex As Exception
                    'hide exception
                    CR3.HandleException(ex)
                End Try

            End If
            vCount = vCount + 1
        Next
        lNewDDCtrl.EditValue = pDefaultValue
        lNewDDCtrl.Width = 200
        lNewDDCtrl.Name = pName
        lNewDDCtrl.Tag = pDataType
        lNewDDCtrl.ToolTip = pDescription

        ' Without a default, the first listed item is preselected. If the list is empty, there is
        ' no item to select.
        If pDefaultValue Is Nothing Then
            lNewDDCtrl.SelectedIndex = 0
        End If
        ParametersControlCollection.Add(lNewDDCtrl)
        cTableLayoutPanel.Controls.Add(lNewDDCtrl, pColumn, pRow)
    End Sub

    ''' <summary>
    ''' Load Datatable with recordsource
    ''' </summary>
    ''' <param name="pRecordSource"> record source as parameters </param>
    ''' <returns>return the filled up datatable </returns>
    ''' <remarks>Fills datatables and return</remarks>
    Private Function LoadDataFromRecordSource(ByVal pRecordSource As String) As Object
        ' Deserialisation happens outside the Try, so a bad record source string throws to the
        ' caller instead of returning Nothing.
        Dim vRecorSouce As Braletix.Common.Data.afRecordSource = CType((Braletix.Common.Serialization.DeSerializeObject(pRecordSource, GetType(Braletix.Common.Data.afRecordSource))), Braletix.Common.Data.afRecordSource)
        Try
            LoadDataFromRecordSource = Global.Braletix.Common.Data.afAccessLayer.GetData(vRecorSouce)
        Catch ex As Exception
            CR3.HandleException(ex)
            Return Nothing
        End Try
        Return LoadDataFromRecordSource
    End Function

    Private Sub cSavedFilters_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cSavedFilters.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim vLocationOfClick As Point = e.Location
            For i As Int32 = 0 To Me.cSavedFilters.ItemCount - 1
                ' A right click first selects the item under the pointer, so the menu acts on that
                ' item and not on an earlier selection.
                If Me.cSavedFilters.GetItemRectangle(i).Contains(vLocationOfClick) Then
                    Me.cSavedFilters.Focus()
                    Me.cSavedFilters.SetSelected(i, True)
                End If
            Next

            ' The menu appears only when an item is selected. It is created here if no selection
            ' has built one yet.
            If Me.cSavedFilters.SelectedIndex >= 0 Then
                If Not Me.cSavedFilters.ContextMenuStrip Is Nothing Then
                    Me.cSavedFilters.ContextMenuStrip.Show(Me.cSavedFilters, vLocationOfClick)
                Else
                    CreateContextMenuStrip()
                    Me.cSavedFilters.ContextMenuStrip.Show(Me.cSavedFilters, vLocationOfClick)
                End If
            End If


        End If
    End Sub

    Private Sub CreateContextMenuStrip()
        Dim ContextMenuStrip1 As New ContextMenuStrip
        ContextMenuStrip1.Items.Add(VelrevanLocalizer.Active.GetLocalizedString( VelrevanString.af_Delete), Nothing, AddressOf DeleteFilter)
        ContextMenuStrip1.Items.Add(VelrevanLocalizer.Active.GetLocalizedString( VelrevanString.af_Rename), Nothing, AddressOf RenameFilter)
        ContextMenuStrip1.Items.Add(VelrevanLocalizer.Active.GetLocalizedString( VelrevanString.afFilterBuilder_FilterInfo), Nothing, AddressOf FilterInfo)
        Me.cSavedFilters.ContextMenuStrip = ContextMenuStrip1
    End Sub
End Class
End Namespace
