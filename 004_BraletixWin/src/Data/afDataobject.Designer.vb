Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Resources
Imports System.Reflection
Imports DevExpress.Data
Imports Braletix.Common.Utils
Imports Braletix.Common.Data
Imports Braletix.Common.Data.Columns
Imports Braletix.Common.Data.Utils
Imports Braletix.Win.Data.Utils
Imports Braletix.Common.Exceptions
Imports Braletix.Win.Data.Statement

Namespace Data

    <System.Drawing.ToolboxBitmap(GetType(System.Windows.Forms.BindingSource)), _
    Designer(GetType(afDataObjectDesigner)), _
    InitializationEvent("AssignDataSource")> _
    Partial Public Class afDataObject
        Inherits System.Windows.Forms.BindingSource
        Implements DevExpress.Data.IListServer
        Implements System.ComponentModel.ISupportInitialize
        Implements Braletix.Win.Data.Utils.IafDataobjectParentFormContainer

        Private gParentForm As System.Windows.Forms.Form

#Region " Fields "

        Private gFilterString As String
        Private Property FilterString() As String
            Get
                Return gFilterString
            End Get
            Set(ByVal value As String)
                gFilterString = value
            End Set
        End Property

        Private gOrderByColumns As afOrderByColumnCollection
        Private Property OrderByColumns() As afOrderByColumnCollection
            Get
                If gOrderByColumns Is Nothing Then _
                    gOrderByColumns = New afOrderByColumnCollection()
                Return gOrderByColumns
            End Get
            Set(ByVal value As afOrderByColumnCollection)
                gOrderByColumns = value
            End Set
        End Property

#End Region

#Region " Velrevan Properties "
        Private gDisableAutoLoad As Boolean

        <Category("Braletix"), _
        DefaultValue(GetType(Boolean), "false")> _
        Public Property DisableAutoLoad() As Boolean
            Get
                Return gDisableAutoLoad
            End Get
            Set(ByVal value As Boolean)
                gDisableAutoLoad = value
            End Set
        End Property

        <Category("Braletix")> _
        Public Property TabPage() As DevExpress.XtraTab.XtraTabPage
            Get
                Return gTabPage
            End Get
            Set(ByVal value As DevExpress.XtraTab.XtraTabPage)
                gTabPage = value
            End Set
        End Property

#Region " RecordSource "
        Private gRecordSourceXML As String

        <Browsable(False)> _
        Public Property RecordSourceXML() As String
            Get
                Return gRecordSourceXML
            End Get
            Set(ByVal value As String)
                gRecordSourceXML = value

                If gRecordSourceXML IsNot Nothing Then
                    Dim vRecordSource As afRecordSource = DirectCast(Global.Braletix.Common.Serialization.DeSerializeObject(gRecordSourceXML, GetType(afRecordSource)), afRecordSource)
                    Me.RecordSource = vRecordSource
                Else
                    MessageBox.Show("Please convert " & _
                        Me.RecordSource.ViewName & _
                        " by using the smart tag on one of the dataobjects.")
                End If
            End Set
        End Property

        <Category("Braletix"), _
        DesignerSerializationVisibility(DesignerSerializationVisibility.Content), _
        Editor("Braletix.Win.Data.Utils.afRecordSourceEditor, Braletix.Win", GetType(Drawing.Design.UITypeEditor))> _
        Public Property RecordSource() As afRecordSource
            Get
                If gRecordSource Is Nothing Then _
                    gRecordSource = New afRecordSource()
                Return gRecordSource
            End Get
            Set(ByVal value As afRecordSource)
                gRecordSource = value
            End Set
        End Property
#End Region

#Region " Master "
        Private gMasterBindingSource As afDataObject
        Private gLinkFields As MasterChild()

        <Category("Braletix")> _
        Public Property MasterDataSource() As afDataObject
            Get
                Return gMasterBindingSource
            End Get
            Set(ByVal value As afDataObject)
                If gMasterBindingSource IsNot Nothing Then
                    RemoveHandler gMasterBindingSource.CurrentChanged, AddressOf afDataObject_MasterBindingSourceChanged
                    RemoveHandler gMasterBindingSource.NoRecords, AddressOf afDataObject_MasterHasNoRecords
                    RemoveHandler gMasterBindingSource.OnNewRowFocusChanged, AddressOf MasterNewRowFocusChanged
                End If

                gMasterBindingSource = value

                If Not Me.DesignMode AndAlso value IsNot Nothing Then
                    AddHandler gMasterBindingSource.CurrentChanged, AddressOf afDataObject_MasterBindingSourceChanged
                    AddHandler gMasterBindingSource.NoRecords, AddressOf afDataObject_MasterHasNoRecords
                    AddHandler gMasterBindingSource.OnNewRowFocusChanged, AddressOf MasterNewRowFocusChanged
                End If
            End Set
        End Property

        <Category("Braletix")> _
        Public Property LinkFields() As MasterChild()
            Get
                Return gLinkFields
            End Get
            Set(ByVal value As MasterChild())
                gLinkFields = value
            End Set
        End Property
#End Region

        Private gIsGridFilter As Boolean
        <Browsable(False)> _
        Public Property IsGridFilter() As Boolean
            Get
                Return gIsGridFilter
            End Get
            Set(ByVal value As Boolean)
                gIsGridFilter = value
            End Set
        End Property

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                If TypeOf Me.DataSource Is DataTable AndAlso Not DirectCast(Me.DataSource, DataTable).DefaultView.AllowEdit Then Return True

                Return MyBase.IsReadOnly
            End Get
        End Property

        Private gDomainChanged As Boolean = False
        <Browsable(False)> _
        Public Property DomainChanged() As Boolean
            Get
                Return gDomainChanged
            End Get
            Set(ByVal value As Boolean)
                gDomainChanged = value
            End Set
        End Property

        Private gRecordSource As afRecordSource
        Private gIsDataNavigatorFilter As Boolean
        <Browsable(False)> _
        Public Property IsDataNavigatorFilter() As Boolean
            Get
                Return gIsDataNavigatorFilter
            End Get
            Set(ByVal value As Boolean)
                gIsDataNavigatorFilter = value
            End Set
        End Property

        Private gIgnoreChanges As Boolean
        <System.ComponentModel.DefaultValue(GetType(Boolean), "false"), _
        Category("Braletix")> _
        Public Property IgnoreChanges() As Boolean
            Get
                Return gIgnoreChanges
            End Get
            Set(value As Boolean)
                gIgnoreChanges = value
            End Set
        End Property

        Private gIsLoadingData As Boolean
        <Browsable(False)> _
        Private Property IsLoadingData() As Boolean
            Get
                Return gIsLoadingData
            End Get
            Set(ByVal value As Boolean)
                gIsLoadingData = value
            End Set
        End Property

        Public Property Parent() As System.Windows.Forms.Form Implements Utils.IafDataobjectParentFormContainer.Parent
            Get
                Return gParentForm
            End Get
            Set(ByVal value As System.Windows.Forms.Form)
                gParentForm = value
            End Set
        End Property

        Private gAllowDelete As Boolean = True
        <Category("Behavior"), DefaultValue(GetType(Boolean), "true")>
        Public Property AllowDelete() As Boolean
            Get
                Return gAllowDelete
            End Get
            Set(ByVal value As Boolean)
                gAllowDelete = value
                If Not Me.DataSource Is Nothing Then
                    DirectCast(Me.DataSource, DataTable).DefaultView.AllowDelete = value
                End If
            End Set
        End Property

        Private gAllowUpdate As Boolean = True
        <Category("Behavior"), DefaultValue(GetType(Boolean), "true")>
        Public Property AllowUpdate() As Boolean
            Get
                Return gAllowUpdate
            End Get
            Set(ByVal value As Boolean)
                gAllowUpdate = value
                If Not Me.DataSource Is Nothing Then
                    DirectCast(Me.DataSource, DataTable).DefaultView.AllowEdit = value
                End If
            End Set
        End Property

#End Region

#Region " Events "
        Public Event NoRecords(ByVal sender As Object, ByVal e As System.EventArgs)

#Region " NoRecordsEvent "
        Private Sub afDataObject_MasterHasNoRecords(ByVal sender As Object, ByVal e As System.EventArgs)
            If Not gInitMode And Not gDisableAutoLoad Then
                AssignDataSource(True)
                RaiseEvent NoRecords(sender, e)
            End If
        End Sub
#End Region

#Region " OnCurrent "
        Public Event OnCurrent(ByVal sender As Object, ByVal e As System.EventArgs)
#End Region

#Region " OnNewRowFocusChanged "

        Public Event OnNewRowFocusChanged(ByVal focused As Boolean)

#End Region

#End Region

#Region " AssignDataSource "
        Private Sub afDataObject_MasterBindingSourceChanged(ByVal sender As Object, ByVal e As System.EventArgs)

            Dim vMaster As afDataObject = Me.MasterDataSource
            If vMaster.IsBindingSuspended Then Exit Sub

            If Not gInitMode And Not gDisableAutoLoad AndAlso Not vMaster.IsApplyingGridFilter Then
                AssignDataSource(True)
            End If
        End Sub

        Private gTabPage As DevExpress.XtraTab.XtraTabPage = Nothing
        Private gTabPageHandlerRegistered As Boolean = False

        Private Sub ClearDataSourceTable()
            If Me.DataSource IsNot Nothing AndAlso TypeOf Me.DataSource Is DataTable Then
                DirectCast(Me.DataSource, DataTable).Rows.Clear()
            End If
        End Sub

        Private Sub ActiveTabPage_SelectedPageChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            AssignDataSource(False)
        End Sub

        Private Function CompareCriterias(ByVal Collection1 As List(Of KeyValuePair(Of String, Object)), ByVal Collection2 As List(Of KeyValuePair(Of String, Object))) As Boolean
            If Collection1.Count <> Collection2.Count Then
                Return False
            End If

            For vIndex As Integer = 0 To Collection1.Count - 1
                If Not Collection1.Item(vIndex).Value.Equals(Collection2(vIndex).Value) Then
                    Return False
                End If
            Next

            Return True
        End Function

        Private Sub DoChangeDomain(ByVal pDomain As String, ByVal vCloseFormsBehaviour As Global.Braletix.Common.Utils.VelrevanUser.CloseFormsBehaviour)
            If vCloseFormsBehaviour = VelrevanUser.CloseFormsBehaviour.KeepFormsOpenAndReloadDataForNewDomain AndAlso Not Me.DisableAutoLoad Then
                RefreshDataSource()
            End If
        End Sub

        Private gLastParentRecord As New List(Of KeyValuePair(Of String, Object))
        Private DomainChangedEventHandler As New Global.Braletix.Common.Utils.VelrevanUser.DomainChangedEventHandler(AddressOf DoChangeDomain)
        Private gIndex As Integer = 0
        Public Event BeforeSave As EventHandler(Of BeforeSaveEventArgs)
        Public Event AfterSave()
        Public ReadOnly Property BeforeSaveRowValues As Object
            Get
                Return gRow
            End Get
        End Property
        Public ReadOnly Property BeforeSaveRowIndex As Integer
            Get
                Return gRowPos
            End Get
        End Property

        Private Sub AssignDataSource(ByVal pForceReload As Boolean)
            If Me.IsLoadingData Or Not Me.HasValidRecordSource Then Exit Sub

            Try
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

                CR3.SetInternalStatus(Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afDataObject_LoadingData), True, False)

                'Geef de accesslayer door dat het design mode is, zodat een localized layer
                'gebruikt kan worden.
                Global.Braletix.Common.Data.afAccessLayer.IsDesignMode = (Me.DesignMode)

                Dim vNewRecordSource As afRecordSource = Me.RecordSource.Clone()
                vNewRecordSource.InitMode = gInitMode

                'Master/Child relatie verzamelen
                vNewRecordSource.MasterChildCriteria.Clear()
                If Not Me.LinkFields Is Nothing Then
                    For Each vLinkField As MasterChild In LinkFields
                        Dim vLinkValue As Object = DBNull.Value
                        Try
                            If Me.MasterDataSource.Position <> -1 AndAlso _
                                Me.MasterDataSource.Current IsNot Nothing Then _
                                vLinkValue = CType(Me.MasterDataSource.Current, DataRowView).Row(vLinkField.Master)

                            vNewRecordSource.MasterChildCriteria.Add _
                                (New KeyValuePair(Of String, Object) _
                                (vLinkField.Child, vLinkValue))
                        Catch ex As Exception
                            Throw New Exception("The master dataobject for '" & gRecordSource.ViewName & "' is missing.")
                        End Try
                    Next
                End If

                Dim vNewTable As DataTable

                'If there are any master child criterias, but no values are assigned
                'We clear the datasource table from existing records
                If Me.MasterDataSource IsNot Nothing AndAlso vNewRecordSource.MasterChildCriteria.Count = 0 Then
                    ClearDataSourceTable()
                    Cursor.Current = Cursors.Default
                    CR3.ClearInternalStatus()
                    Exit Sub
                End If

                'Add Handler to parent
                If gTabPage IsNot Nothing AndAlso Not gTabPageHandlerRegistered Then

                    If Not Me.DesignMode Then
                        AddHandler gTabPage.TabControl.SelectedPageChanged, AddressOf ActiveTabPage_SelectedPageChanged
                    End If


                    gTabPageHandlerRegistered = True
                End If

                'Determine if the given record sources are equal to the current data.
                'If so, no action is required.
                If gInitMode Then
                    vNewTable = vNewRecordSource.GenerateEmptyDataTableFromSelectColumns

                    If gTabPage IsNot Nothing AndAlso Me.TabPage.TabControl IsNot Nothing AndAlso Me.TabPage.TabControl.SelectedTabPage.Equals(Me.TabPage) AndAlso Not gDisableAutoLoad Then
                        Me.FilterString = Me.RecordSource.FilterString

                        Me.OrderByColumns.Clear()
                        For Each vOrderBy As afOrderByColumn In Me.RecordSource.OrderByColumns
                            Me.OrderByColumns.Add(vOrderBy.Name, vOrderBy.Direction)
                        Next

                        vNewTable = afAccessLayer.GetData(vNewRecordSource)
                    End If
                ElseIf Me.TabPage IsNot Nothing AndAlso Me.TabPage.TabControl IsNot Nothing AndAlso Not Me.TabPage.TabControl.SelectedTabPage.Equals(Me.TabPage) AndAlso _
                        Me.FilterString = Me.RecordSource.FilterString AndAlso Not Me.CheckOrderByColumns(Me.RecordSource.OrderByColumns) Then
                    If Me.DataSource Is Nothing Then
                        vNewTable = vNewRecordSource.GenerateEmptyDataTableFromSelectColumns
                    Else
                        vNewTable = Nothing
                    End If
                Else
                    'Retain properties.
                    Me.FilterString = Me.RecordSource.FilterString

                    Me.OrderByColumns.Clear()
                    For Each vOrderBy As afOrderByColumn In Me.RecordSource.OrderByColumns
                        Me.OrderByColumns.Add(vOrderBy.Name, vOrderBy.Direction)
                    Next

                    'Wanneer de page actief wordt, voer dan een een refresh uit van de controls.
                    If Me.MasterDataSource IsNot Nothing AndAlso Me.MasterDataSource.CurrentRow Is Nothing Then
                        vNewTable = vNewRecordSource.GenerateEmptyDataTableFromSelectColumns
                        gLastParentRecord.Clear()
                    ElseIf Me.TabPage Is Nothing Then  'No Tab Page
                        vNewTable = afAccessLayer.GetData(vNewRecordSource)
                    Else
                        If pForceReload OrElse RefreshRequired() Then
                            vNewTable = afAccessLayer.GetData(vNewRecordSource)
                            gLastParentRecord.Clear()
                            If HasMaster Then
                                For Each vLinkField As MasterChild In LinkFields
                                    gLastParentRecord.Add(New KeyValuePair(Of String, Object)(vLinkField.Master, MasterDataSource.CurrentRow(vLinkField.Master)))
                                Next
                            End If
                        End If
                    End If
                End If

                Dim vDataTable As DataTable = DirectCast(Me.DataSource, DataTable)

                If vDataTable Is Nothing Then
                    'Tabelvorm aanmaken.
                    vDataTable = vNewTable

                    If gIgnoreChanges = True Then
                        vDataTable.DefaultView.AllowDelete = False
                        vDataTable.DefaultView.AllowNew = False
                        vDataTable.DefaultView.AllowEdit = False
                    Else
                        vDataTable.DefaultView.AllowDelete = Me.AllowDelete
                        vDataTable.DefaultView.AllowEdit = Me.AllowUpdate
                        vDataTable.DefaultView.AllowNew = Me.AllowNew
                    End If


                    AddHandler vDataTable.RowChanging, AddressOf dt_RowChanging
                    AddHandler vDataTable.RowChanged, AddressOf dt_RowChanged
                    AddHandler vDataTable.TableNewRow, AddressOf dt_TableNewRow
                    AddHandler vDataTable.RowDeleted, AddressOf dt_RowDeleted

                    Me.DataSource = vDataTable
                Else
                    If vNewTable IsNot Nothing Then
                        Me.IsLoadingData = True
                        SuspendBinding()
                        CurrencyManager.SuspendBinding()

                        Try
                            vDataTable.Rows.Clear()

                            If Me.DesignMode Then
                                vDataTable.Columns.Clear()
                            End If

                            vDataTable.Merge(vNewTable)
                            vDataTable.AcceptChanges()
                        Finally
                            Me.IsLoadingData = False

                            CurrencyManager.ResumeBinding()
                            ResumeBinding()
                        End Try
                        ' Mono's ResumeBinding does not push the reloaded current row into bound
                        ' editors as .NET's does; a reset of the bindings does.
                        ResetBindings(False)
                    End If
                End If

                If vDataTable.Rows.Count = 0 Then
                    RaiseEvent NoRecords(Nothing, Nothing)
                End If

            Catch ex As Exception
                CR3.HandleException(ex)
            End Try

            Cursor.Current = Cursors.Default

            CR3.ClearInternalStatus()
        End Sub

        Private Function RefreshRequired() As Boolean
            For Each vLinkField As KeyValuePair(Of String, Object) In gLastParentRecord
                If Me.MasterDataSource.CurrentRow IsNot Nothing AndAlso _
                    Not IsDBNull(vLinkField.Value) AndAlso _
                    Not IsDBNull(Me.MasterDataSource.CurrentRow(vLinkField.Key)) Then
                    If vLinkField.Value <> Me.MasterDataSource.CurrentRow(vLinkField.Key) Then
                        Return True
                    End If
                End If
            Next

            If Me.LinkFields IsNot Nothing AndAlso Me.LinkFields.Length <> 0 AndAlso gLastParentRecord.Count <> 0 Then Return False

            Return True
        End Function

        Private Function CheckOrderByColumns(ByVal pOrderByColumns As afOrderByColumnCollection) As Boolean

            Dim vOrderByIsNull As Boolean

            If pOrderByColumns Is Nothing OrElse pOrderByColumns.Count = 0 Then
                vOrderByIsNull = True
            End If
            If vOrderByIsNull And OrderByColumns Is Nothing Then
                Return False
            End If

            For Each vOrderByColumn As afOrderByColumn In pOrderByColumns
                If Not Me.OrderByColumns.Contains(vOrderByColumn.Name) OrElse Me.OrderByColumns.Item(vOrderByColumn.Name).Direction <> vOrderByColumn.Direction Then
                    CheckOrderByColumns = True
                End If
            Next

        End Function
#End Region

#Region " Change Row "

        Private Sub AddRow(ByRef e As System.Data.DataRowChangeEventArgs)
            Dim vRow As New List(Of KeyValuePair(Of String, Object))

            'Master
            If HasMaster Then
                If gMasterBindingSource.Current Is Nothing Then Throw New Exception("Master record missing.")

                If DirectCast(gMasterBindingSource.Current, DataRowView).Row.RowState = DataRowState.Detached Then DirectCast(gMasterBindingSource.Current, DataRowView).EndEdit()

                For Each vLinkField As MasterChild In LinkFields
                    vRow.Add(New KeyValuePair(Of String, Object)(vLinkField.Child, DirectCast(gMasterBindingSource.Current, DataRowView)(vLinkField.Master)))
                Next
            End If

            'Data
            For Each vColumn As DataColumn In e.Row.Table.Columns
                If e.Row.Item(vColumn, DataRowVersion.Proposed) IsNot DBNull.Value Then
                    vRow.Add(New KeyValuePair(Of String, Object)(vColumn.ColumnName, e.Row.Item(vColumn, DataRowVersion.Proposed)))
                End If
            Next


            Try
                gChangedDataTable = afAccessLayer.AddData(Me.RecordSource.ViewName, vRow, gRecordSource.SelectColumns, Me.RecordSource.UniqueTable)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Sub

        Private Sub ChangeRow(ByRef e As System.Data.DataRowChangeEventArgs)
            Dim vValuePairs As New List(Of KeyValuePair(Of String, Object))

            For Each vColumn As System.Data.DataColumn In e.Row.Table.Columns
                If Not e.Row.Item(vColumn, DataRowVersion.Original).Equals(e.Row.Item(vColumn, DataRowVersion.Proposed)) Then
                    vValuePairs.Add(New KeyValuePair(Of String, Object)(vColumn.ColumnName, e.Row.Item(vColumn, DataRowVersion.Proposed)))
                End If
            Next

            If vValuePairs.Count > 0 Then
                Try
                    gChangedDataTable = afAccessLayer.PutData(Me.RecordSource.ViewName, vValuePairs, e.Row.Item("PrimKey").ToString, Nothing, gRecordSource.SelectColumns, Me.RecordSource.UniqueTable)
                Catch ex As Exception
                    Throw New Exception(ex.Message)
                End Try
            End If
        End Sub
#End Region

#Region " Refresh(Current)DataSource "

        Public Sub RefreshDataSource()
            If Not gInitMode Then AssignDataSource(True)
        End Sub


#End Region

#Region " LoadRecordSourceFromXML "

        Public Function LoadRecordSourceFromXML() As afRecordSource
            If RecordSourceXML Is Nothing Then
                If Not RecordSource Is Nothing Then
                    Return RecordSource
                End If
                Return Nothing
            End If

            Return DirectCast(Global.Braletix.Common.Serialization.DeSerializeObject(RecordSourceXML, GetType(afRecordSource)), afRecordSource)

        End Function

#End Region

#Region " Row Focus Changed "
        Public Sub NewRowFocusChanged(ByVal focused As Boolean)
            RaiseEvent OnNewRowFocusChanged(focused)
        End Sub
        Private Sub MasterNewRowFocusChanged(ByVal pFocused As Boolean)
            If pFocused Then
                DataSource.DefaultView.RowFilter = "1=0"
            Else
                DataSource.DefaultView.RowFilter = ""

            End If
        End Sub
#End Region

#Region " DataTable Events "

        Private Sub dt_RowDeleted(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs)

            If Not IsLoadingData Then
                If IgnoreChanges Then Exit Sub
                Try

                    afAccessLayer.DelData(CType(IIf(String.IsNullOrEmpty(Me.RecordSource.UniqueTable), Me.RecordSource.ViewName, Me.RecordSource.UniqueTable), String), _
                        e.Row.Item("PrimKey", DataRowVersion.Original).ToString)

                Catch ex As Exception
                    CR3.HandleException(ex)
                    e.Row.RejectChanges()
                End Try


            End If
        End Sub

        Private Sub dt_TableNewRow(ByVal sender As Object, ByVal e As System.Data.DataTableNewRowEventArgs)
            If Not IsLoadingData Then
                If IgnoreChanges Then Exit Sub
                e.Row.Item("PrimKey") = Guid.NewGuid
            End If
        End Sub

        Private gRow As Object = Nothing
        Private gRowPos As Integer

        Private Sub dt_RowChanging(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs)
            If Not IsLoadingData Then
                If IgnoreChanges Then Exit Sub
                If e.Action = DataRowAction.Rollback Then Exit Sub

                Try
                    If CurrentRow() IsNot Nothing Then
                        gRow = CurrentRow().ItemArray
                        gRowPos = Position
                    End If

                    Dim vEventArgs As New BeforeSaveEventArgs
                    RaiseEvent BeforeSave(Me, vEventArgs)
                    If vEventArgs.Cancel Then
                        e.Row.RowError = "Cancel Update"
                        Exit Sub
                    End If

                    If e.Action = DataRowAction.Add Then
                        AddRow(e)
                    ElseIf e.Action = DataRowAction.Change Then
                        ChangeRow(e)
                    End If
                Catch ex As Exception
                    Throw ex
                End Try
            End If
        End Sub

        Private gChangedDataTable As DataTable

        Private Sub dt_RowChanged(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs)
            If Not IsLoadingData Then
                If IgnoreChanges Then Exit Sub
                If e.Action = DataRowAction.Rollback Then Exit Sub

                'Wanneer RowError Cancel Update bevat dan de transactie niet doorlopen.
                If StrComp(e.Row.RowError, "Cancel Update", CompareMethod.Binary) = 0 Then
                    e.Row.ClearErrors()
                    e.Row.RejectChanges()
                    Exit Sub
                End If

                Me.IsLoadingData = True

                Try
                    If e.Action = DataRowAction.Add OrElse _
                        e.Action = DataRowAction.Change Then
                        e.Row.BeginEdit()

                        If gChangedDataTable IsNot Nothing Then
                            For Each vCol As DataColumn In gChangedDataTable.Columns
                                If e.Row.Table.Columns.Item(vCol.ColumnName) IsNot Nothing AndAlso _
                                    gChangedDataTable.Rows.Count > 0 Then
                                    e.Row.Item(vCol.ColumnName) = gChangedDataTable.Rows(0).Item(vCol.ColumnName)
                                End If
                            Next
                            gChangedDataTable = Nothing
                        End If

                        e.Row.EndEdit()
                        e.Row.AcceptChanges()


                        RaiseEvent AfterSave()

                    End If
                Catch ex As Exception
                    e.Row.RejectChanges()
                    Me.MovePrevious()
                    CR3.HandleException(ex)
                End Try

                Me.IsLoadingData = False
            End If
        End Sub

#End Region

#Region " Refresh Current Row "
        Public Function CurrentRow() As DataRow
            Try
                Return CType(Me.Current, DataRowView).Row
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Public Sub RefreshCurrentRowWithFilter()
            RefreshCurrentRowData(True)
        End Sub

        Public Sub RefreshCurrentRow()
            RefreshCurrentRowData(False)
        End Sub
        Private Sub RefreshCurrentRowData(ByVal IncludeFilter As Boolean)
            RemoveHandler CurrentRow.Table.RowChanging, AddressOf dt_RowChanging
            RemoveHandler CurrentRow.Table.RowChanged, AddressOf dt_RowChanged

            Dim vDt As DataTable = CurrentRow.Table


            Try
                CurrentRow.BeginEdit()

                Dim vNewRs As New afRecordSource(Me.RecordSource.ViewName)
                vNewRs.SelectColumns = Me.RecordSource.SelectColumns

                If IncludeFilter Then
                    vNewRs.FilterString = Me.RecordSource.FilterString
                    vNewRs.WhereClause = Me.RecordSource.WhereClause
                End If

                vNewRs.MasterChildCriteria.Add(New KeyValuePair(Of String, Object)("PrimKey", CurrentRow.Item("PrimKey")))
                Dim vNewDt = afAccessLayer.GetData(vNewRs)

                For Each vColumn As DataColumn In vNewDt.Columns
                    If vDt.Columns(vColumn.ColumnName) IsNot Nothing Then
                        CurrentRow().Item(vColumn.ColumnName) = vNewDt.Rows(0).Item(vColumn.ColumnName)
                    End If
                Next

                CurrentRow.EndEdit()
                CurrentRow.AcceptChanges()

            Catch ex As Exception
                CurrentRow.RejectChanges()
                CR3.HandleException(ex)
            Finally
                AddHandler vDt.RowChanging, AddressOf dt_RowChanging
                AddHandler vDt.RowChanged, AddressOf dt_RowChanged
            End Try

        End Sub

#End Region

#Region " Implements System.Componentmodel.ISupportInitialize "
        Private gInitMode As Boolean

        <DebuggerStepThrough()> _
        Private Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit

            gInitMode = True
        End Sub
        <DebuggerStepThrough()> _
        Private Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit

            AssignDataSource(True)

            gInitMode = False
        End Sub

#End Region

#Region " Deprecations "

        <Obsolete("Use the RecordSource.WhereClause property to get or set the filter")> _
        <Browsable(False)> _
        Public Shadows Property Filter() As String
            Get
                Return MyBase.Filter
            End Get
            Set(ByVal value As String)
                MyBase.Filter = value
            End Set
        End Property

        <Browsable(False)> _
        Public Shadows Property DataSource() As Object
            Get
                Return MyBase.DataSource
            End Get
            Set(ByVal value As Object)
                MyBase.DataSource = value
            End Set
        End Property

        <Browsable(False)>
        Public Shadows Property Sort() As String
            Get
                Return MyBase.Sort
            End Get
            Set(ByVal value As String)
                MyBase.Sort = value
            End Set
        End Property

        <Browsable(False)>
        Public Shadows Property DataMember() As String
            Get
                Return MyBase.DataMember
            End Get
            Set(ByVal value As String)
                MyBase.DataMember = value
            End Set
        End Property


#End Region

#Region " IListServer Implementation "

        Private gIgnoreIListServerRequests As Boolean
        Public Property IgnoreIListServerRequests() As Boolean
            Get
                Return gIgnoreIListServerRequests
            End Get
            Set(ByVal value As Boolean)
                gIgnoreIListServerRequests = value
            End Set
        End Property

        ' Fields.
        Private gSummaryInfo As List(Of ListSourceSummaryItem)
        Private gTotalSummaryInfo As List(Of ListSourceSummaryItem)
        Private gGroupCount As Integer
        Private gGroupInfo As List(Of ListSourceGroupInfo)
        Private gSortInfo As ListSortDescriptionCollection

        Public Sub ApplySort(ByVal sortInfo As System.ComponentModel.ListSortDescriptionCollection, ByVal groupCount As Integer, ByVal summaryInfo As System.Collections.Generic.List(Of DevExpress.Data.ListSourceSummaryItem), ByVal totalSummaryInfo As System.Collections.Generic.List(Of DevExpress.Data.ListSourceSummaryItem)) Implements DevExpress.Data.IListServer.ApplySort
            gSummaryInfo = summaryInfo
            gTotalSummaryInfo = totalSummaryInfo
            gGroupCount = groupCount
            gGroupInfo = Nothing

            If ((gSortInfo Is Nothing) AndAlso (Not sortInfo Is Nothing)) OrElse _
                 ((Not gSortInfo Is Nothing) AndAlso (sortInfo Is Nothing)) OrElse _
                 ((Not gSortInfo Is Nothing) AndAlso (Not gSortInfo.Equals(sortInfo))) Then

                With Me.RecordSource.OrderByColumns
                    .Clear()

                    If Not sortInfo Is Nothing Then
                        For Each vSort As System.ComponentModel.ListSortDescription In sortInfo
                            Dim vOrderByColumn As New afOrderByColumn(vSort.PropertyDescriptor.Name, CType(IIf(vSort.SortDirection = System.ComponentModel.ListSortDirection.Ascending, eDescAsc.Asc, eDescAsc.Desc), eDescAsc))
                            RecordSource.OrderByColumns.Add(vOrderByColumn)
                        Next
                    End If
                End With
            End If
            gSortInfo = sortInfo

            If IgnoreIListServerRequests Then Exit Sub

            If Me.IsLoadingData Then Exit Sub

            RefreshDataSource()
        End Sub

        Public Property FilterCriteria() As DevExpress.Data.Filtering.CriteriaOperator Implements DevExpress.Data.IListServer.FilterCriteria
            Get

                Dim vFilterString As String = String.Empty

                If Not Me.RecordSource.FilterString Is Nothing Then
                    vFilterString = Me.RecordSource.FilterString
                    vFilterString = vFilterString.Replace("SUSER_SNAME()", String.Format("'{0}'", Replace(Global.Braletix.Common.UserSession.User.Username, "'", "''")))
                End If


                Return DevExpress.Data.Filtering.CriteriaOperator.Parse(vFilterString)

            End Get
            Set(ByVal value As DevExpress.Data.Filtering.CriteriaOperator)
                If IgnoreIListServerRequests Then Exit Property

                If Me.IsLoadingData Then Exit Property

                If Not gInitMode AndAlso Not Me.DesignMode Then
                    Dim vNewValue As String = Nothing
                    If value IsNot Nothing Then
                        vNewValue = value.ToString()
                    End If
                    Me.RecordSource.FilterString = vNewValue
                End If
            End Set
        End Property


        Public Function FindKeyByBeginWith(ByVal column As System.ComponentModel.PropertyDescriptor, ByVal value As String) As Object Implements DevExpress.Data.IListServer.FindKeyByBeginWith
            Return Nothing
        End Function

        Public Function FindKeyByValue(ByVal column As System.ComponentModel.PropertyDescriptor, ByVal value As Object) As Object Implements DevExpress.Data.IListServer.FindKeyByValue
            Return Nothing
        End Function

        Public Function GetGroupInfo(ByVal parentGroup As DevExpress.Data.ListSourceGroupInfo) As System.Collections.Generic.List(Of DevExpress.Data.ListSourceGroupInfo) Implements DevExpress.Data.IListServer.GetGroupInfo
            Dim vLgi As New List(Of ListSourceGroupInfo)

            If gSortInfo IsNot Nothing Then
                Dim vCurrentSortInfoIndex As Int32 = 0
                If parentGroup IsNot Nothing Then
                    vCurrentSortInfoIndex = parentGroup.Level + 1
                End If
                If vCurrentSortInfoIndex >= gSortInfo.Count Then
                    vCurrentSortInfoIndex = gSortInfo.Count - 1
                End If

                Dim vCurrentSortInfo As System.ComponentModel.ListSortDescription = gSortInfo(vCurrentSortInfoIndex)
                Dim vColumnName = vCurrentSortInfo.PropertyDescriptor.Name

                'GroupView van pParentGroup ophalen.
                Dim vDv As System.Data.DataView = GetGroupView(parentGroup)

                Dim vLastValue As String = Guid.Empty.ToString
                Dim vLastGroup As New ListSourceGroupInfo
                For Each vDvRow As System.Data.DataRowView In vDv
                    If String.Compare(GetFilterFormattedValue(vDvRow(vColumnName)), vLastValue, True) <> 0 Then
                        Dim vLsgi As New afListSourceGroupInfo(parentGroup)
                        vLsgi.ChildDataRowCount = 1
                        vLsgi.GroupValue = vDvRow(vColumnName)
                        vLsgi.Level = vCurrentSortInfoIndex
                        vLgi.Add(vLsgi)

                        vLastValue = GetFilterFormattedValue(vDvRow(vColumnName))
                        vLastGroup = vLsgi
                    Else
                        vLastGroup.ChildDataRowCount += 1
                    End If
                Next
            End If

            Return vLgi
        End Function

        Public Function GetRowIndexByKey(ByVal key As Object) As Integer Implements DevExpress.Data.IListServer.GetRowIndexByKey
            Dim vTable As DataTable = CType(Me.DataSource, DataTable)
            Dim vRow As DataRow = CType(key, DataRow)
            Return vTable.Rows.IndexOf(vRow)
        End Function

        Public Function GetRowKey(ByVal index As Integer) As Object Implements DevExpress.Data.IListServer.GetRowKey
            Dim vTable As DataTable = CType(Me.DataSource, DataTable)
            If index < vTable.Rows.Count Then
                Return vTable.Rows(index)
            Else
                Return Nothing
            End If

        End Function

        Public Function GetTotalSummary() As System.Collections.Generic.Dictionary(Of Object, Object) Implements DevExpress.Data.IListServer.GetTotalSummary
            Dim vTotalSummaries As New Dictionary(Of Object, Object)

            If Not gTotalSummaryInfo Is Nothing Then
                For vIndex As Integer = 0 To gTotalSummaryInfo.Count - 1
                    Dim vSummaryItem As ListSourceSummaryItem = gTotalSummaryInfo(vIndex)
                    vTotalSummaries.Add(vSummaryItem.Key, CalculateSummary(vSummaryItem))

                Next
            End If

            Return vTotalSummaries
        End Function

        Public Function GetUniqueColumnValues(ByVal descriptor As System.ComponentModel.PropertyDescriptor, ByVal maxCount As Integer, ByVal includeFilteredOut As Boolean, ByVal roundDataTime As Boolean) As Object() Implements DevExpress.Data.IListServer.GetUniqueColumnValues
            Dim vUniqueValuesRs As afRecordSource = Me.RecordSource.Clone
            vUniqueValuesRs.SelectColumns.Clear()
            vUniqueValuesRs.SelectColumns.Add(descriptor.Name)
            vUniqueValuesRs.OrderByColumns.Clear()
            vUniqueValuesRs.OrderByColumns.Add(descriptor.Name, eDescAsc.Asc)
            vUniqueValuesRs.DistinctRows = True
            vUniqueValuesRs.MaxRecords = CType(IIf(maxCount < 0, 0, maxCount), Integer)

            If includeFilteredOut Then vUniqueValuesRs.FilterString = Nothing

            Dim vUniqueValuesDt As DataTable = afAccessLayer.GetData(vUniqueValuesRs)

            Dim vUniqueValues As New List(Of Object)
            For Each vDr As DataRow In vUniqueValuesDt.Rows
                If String.IsNullOrEmpty(vDr.Item(0).ToString) = False _
                    Then vUniqueValues.Add(vDr.Item(0))
            Next

            Return vUniqueValues.ToArray
        End Function

        Public Function FindIncremental(ByVal column As System.ComponentModel.PropertyDescriptor, ByVal value As String, ByVal startIndex As Integer, ByVal searchUp As Boolean) As Integer Implements DevExpress.Data.IListServer.FindIncremental
            Return 0
        End Function

#End Region

#Region " Group Implementation "

#Region " Private Classes "
        Private Class afGridGroupSummaryItem
            Inherits DevExpress.XtraGrid.GridGroupSummaryItem

            Private gSummaryValue As Object

            Public Sub New(ByVal FieldName As String, ByVal Value As Object, ByVal ItemType As DevExpress.Data.SummaryItemType)
                MyBase.FieldName = FieldName
                MyBase.SummaryType = ItemType
                gSummaryValue = Value
            End Sub

            Public Overrides ReadOnly Property SummaryValue() As Object
                Get
                    Return gSummaryValue
                End Get
            End Property
        End Class
#End Region

        Public Function GetGroupView(ByVal pParentGroup As DevExpress.Data.ListSourceGroupInfo) As System.Data.DataView

            'Groep waar dienst in zit.
            Dim vPrevGroup As afListSourceGroupInfo = DirectCast(pParentGroup, afListSourceGroupInfo)

            'Kolom bepalen.

            Dim vFilterCriteria As New List(Of String)
            Do Until vPrevGroup Is Nothing
                Dim vColumnName As String = gSortInfo(vPrevGroup.Level).PropertyDescriptor.Name
                vFilterCriteria.Add(String.Format("{0} {1}", vColumnName, GetFilterFormattedValue(vPrevGroup.GroupValue)))

                vPrevGroup = DirectCast(vPrevGroup.ParentGroup, afListSourceGroupInfo)
            Loop


            'Filteren oudergroep
            Dim vDv As New DataView(DirectCast(Me.DataSource, DataTable))
            vDv.RowFilter = String.Join(" AND ", vFilterCriteria.ToArray)

            Return vDv
        End Function

        Private Function GetFilterFormattedValue(ByVal pValue As Object) As String
            If pValue Is Nothing OrElse TypeOf pValue Is DBNull Then
                Return "IS NULL"
            ElseIf TypeOf pValue Is Integer Then
                Return String.Format("= {0}", pValue)
            ElseIf TypeOf pValue Is Double Then
                Return String.Format(System.Globalization.CultureInfo.InvariantCulture, "= {0:R}", pValue)
            ElseIf TypeOf pValue Is DateTime Then
                Return String.Format(System.Globalization.CultureInfo.InvariantCulture, "= #{0:yyyy-MM-dd'T'HH:mm:ss.fffffff}#", pValue)
            Else
                Return String.Format("= '{0}'", pValue.ToString.Replace("'", "''"))
            End If
        End Function

        Private Function CalculateSummary(ByVal pSummaryItem As ListSourceSummaryItem) As Object
            Dim vDt As DataTable = DirectCast(Me.DataSource, DataTable)
            Select Case pSummaryItem.SummaryType
                Case SummaryItemType.Average
                    Return vDt.Compute(String.Concat("Avg(", pSummaryItem.Descriptor.Name, ")"), String.Empty)
                Case SummaryItemType.Count
                    Return vDt.Compute(String.Concat("Count(", pSummaryItem.Descriptor.Name, ")"), String.Empty)
                Case SummaryItemType.Max
                    Return vDt.Compute(String.Concat("Max(", pSummaryItem.Descriptor.Name, ")"), String.Empty)
                Case SummaryItemType.Min
                    Return vDt.Compute(String.Concat("Min(", pSummaryItem.Descriptor.Name, ")"), String.Empty)
                Case SummaryItemType.Sum
                    Return vDt.Compute(String.Concat("Sum(", pSummaryItem.Descriptor.Name, ")"), String.Empty)
                Case Else
                    Return Nothing
            End Select
        End Function

#End Region

#Region " Constructors "

        ''' <summary>
        ''' Creates an instance of the afDataObject.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            InitializeComponent()
            AddHandler Global.Braletix.Common.UserSession.User.DomainChanged, AddressOf Me.DoChangeDomain
        End Sub

        Private Sub afDataObject_CurrentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.CurrentChanged
            If gPosition <> Me.Position Then
                RaiseEvent OnCurrent(sender, e)
                gPosition = Position
            End If
        End Sub
        Private Sub afDataObject_CurrentItemChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.CurrentItemChanged
            If gPosition <> Me.Position Then
                RaiseEvent OnCurrent(sender, e)
                gPosition = Position
            End If
        End Sub

        Private Sub afDataObject_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
            RemoveHandler Global.Braletix.Common.UserSession.User.DomainChanged, AddressOf Me.DoChangeDomain
        End Sub
        Private gPosition As Integer = -1
        Private Sub afDataObject_PositionChanged(sender As Object, e As EventArgs) Handles Me.PositionChanged
            If gPosition <> Me.Position Then
                RaiseEvent OnCurrent(sender, e)
                gPosition = Position
            End If
        End Sub
#End Region

#Region " Composite component "
        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Sub New(ByVal container As IContainer)
            MyClass.New()

            If Not container Is Nothing Then container.Add(Me)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Overloads Sub Dispose(ByVal disposing As Boolean)
            Try
                If disposing AndAlso components IsNot Nothing Then
                    components.Dispose()
                End If
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
        End Sub

        Private components As IContainer

#End Region

        Private ReadOnly Property HasValidRecordSource() As Boolean
            Get
                If String.IsNullOrEmpty(RecordSource.ViewName) _
                    Or RecordSource.SelectColumns.Count = 0 Then
                    Return False
                Else
                    Return True
                End If
            End Get
        End Property

        Private ReadOnly Property HasMaster() As Boolean
            Get
                If LinkFields Is Nothing OrElse _
                    gMasterBindingSource Is Nothing Then
                    Return False
                Else
                    Return True
                End If
            End Get
        End Property


    End Class

End Namespace
