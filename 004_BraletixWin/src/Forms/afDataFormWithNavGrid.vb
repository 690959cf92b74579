' Adds a navigation tree beside a data form's record grid. Each configured tree filter becomes a
' top-level node whose levels are distinct values of a list of fields. A level is loaded from the
' database when its node expands, and focusing a node filters the grid. RefreshFilterByTree stores
' the field lists in each root's Tag, and NavTreeList_BeforeExpand and
' NavTreeList_FocusedNodeChanged read them back through RootNode. Splitter positions, the edit
' panel width and the expanded top nodes are kept under a per-project key in the current user's
' registry: they are read on Load and Shown and written on FormClosing and on splitter moves.
Imports DevExpress.XtraBars
Imports DevExpress.XtraReports.UI
Imports System.Windows.Forms
Imports Braletix.Win.Controls.Utils
Imports Braletix.Win.Data
Imports DevExpress.XtraEditors
Imports Braletix.Common.Data
Imports System.Text
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList
Imports Microsoft.Win32
Imports DevExpress.XtraGrid.Views.Grid
Imports System.Collections
Imports Braletix.Win.Reporting

Namespace Forms
Public Class afDataFormWithNavGrid
    Inherits afDataForm

    ''' <summary>
    ''' Marker string that is always the last item of a root node's Tag list. Once a non-root node's
    ''' children are loaded it also becomes that node's whole Tag, so the node is not queried again.
    ''' </summary>
    Private Shared LOADED As String = "$Loaded"
    Private Sub afDataFormWithNavGrid_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Expanded modules and the nav panel width are saved only when the form has tree filters,
        ' and any error while writing them is ignored so closing goes on.
        If Me.DataNavigator.NavTreeFilters.Count > 0 Then
            Try
                Dim regKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\BribeTra\VelrevanR3\ObjectProperties\" & Me.CR3ProjectName & "\")
                regKey.SetValue("ExpandedModules", GetExpandedModules)
                regKey.Close()

                Dim lActiveModuleKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\BribeTra\VelrevanR3\ObjectProperties\" & Me.CR3ProjectName & "\")
                lActiveModuleKey.SetValue("NavGridSplitterLocation", NavSplitContainer.Panel2.Width)
                lActiveModuleKey.Close()
            Catch ex As Exception

            End Try
        End If

        ' The edit panel width is clamped to at least 100 and stored with 4 added: a panel 60 wide
        ' stores 104, one 300 wide stores 304. afDataFormWithNavGrid_Shown reads it back as
        ' NavGridWidth.
        Dim newWidth As Integer = SplitContainer.Panel2.Width
        Dim parentKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\BribeTra\VelrevanR3\ObjectProperties\" & Me.CR3ProjectName)
        If newWidth < 100 Then
            newWidth = 100
        End If
        parentKey.SetValue("NavGridWidth", newWidth + 4)
        parentKey.Close()
    End Sub

    ''' <summary>
    ''' Builds a pipe-delimited list of the first-column text of expanded top-level nodes, such as
    ''' "|Customers|Regions|", or just "|" when none is expanded. The pipes on both sides let Load
    ''' match whole names with Contains.
    ''' </summary>
    Private Function GetExpandedModules() As String
        Dim result As New StringBuilder("|")
        For Each lNode As TreeListNode In NavTreeList.Nodes
            If lNode.Expanded Then
                result.Append(lNode.GetValue(TreeListColumn1) + "|")
            End If
        Next
        Return result.ToString
    End Function

    Private Sub afDataFormWithNavGrid_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.NavGrid.IsNavGrid = True

        ' gLoading stays True while the tree is built, so splitter moves caused by showing panels
        ' are not saved. Without tree filters only Panel1 is shown.
        gLoading = True
        If DataNavigator.NavTreeFilters.Count > 0 Then
            RefreshFilterByTree()
        Else
            NavSplitContainer.PanelVisibility = SplitPanelVisibility.Panel1
        End If

        gLoading = False

        Dim parentKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\BribeTra\VelrevanR3\ObjectProperties\" & Me.CR3ProjectName)
        ' Falls back to the current splitter position when nothing has been stored yet.
        Dim lValue As Integer = CInt(parentKey.GetValue("NavSplitContainerSplitterPosition", NavSplitContainer.SplitterPosition))
        parentKey.Close()
        NavSplitContainer.SplitterPosition = lValue

        Dim lActiveModuleKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\BribeTra\VelrevanR3\ObjectProperties\" & Me.CR3ProjectName & "\")
        ' The empty default matches no node on first use. A node is re-expanded only if its name
        ' sits between two pipes, so "Region" does not match a stored "|Regions|".
        Dim lValuesToExpand As String = CStr(lActiveModuleKey.GetValue("ExpandedModules", String.Empty))
        For Each lNode As TreeListNode In NavTreeList.Nodes
            If lValuesToExpand.Contains("|" + lNode.GetValue(TreeListColumn1) + "|") Then
                lNode.Expanded = True
            End If
        Next
        lActiveModuleKey.Close()
    End Sub

    Private Sub WhereClauseChanged()

    End Sub

    ''' <summary>
    ''' Each filter with DisplayFields gets a root named by Name. Its Tag is an ArrayList of the
    ''' display field array, then the value field array if ValueFields is set, then LOADED.
    ''' DisplayFields "Country,City" without ValueFields gives a Count of 2, which the tree handlers
    ''' take to mean the display fields also serve as value fields.
    ''' </summary>
    Protected Sub RefreshFilterByTree()
        NavTreeList.ClearNodes()
        NavSplitContainer.PanelVisibility = SplitPanelVisibility.Both

        Dim lFilterTreeField As afFilterTreeField
        Dim lParentNode As TreeListNode
        Dim addHierarchy As ArrayList

        For Each lFilterTreeField In DataNavigator.NavTreeFilters
            If Not lFilterTreeField.DisplayFields Is Nothing Then
                lParentNode = NavTreeList.AppendNode(New Object() {lFilterTreeField.Name}, -1, -1, -1, -1)
                addHierarchy = New ArrayList
                addHierarchy.Add(lFilterTreeField.DisplayFields.Split(","c))
                If Not lFilterTreeField.ValueFields Is Nothing Then
                    addHierarchy.Add(lFilterTreeField.ValueFields.Split(","c))
                End If
                addHierarchy.Add(LOADED)
                lParentNode.Tag = addHierarchy
                ' The placeholder child gives the root an expand button so BeforeExpand runs;
                ' BeforeExpand deletes it before adding real values.
                lParentNode = NavTreeList.AppendNode(New Object() {"dummyNode"}, lParentNode)
            End If
        Next

    End Sub

    Private gLoading As Boolean = False 'Brukes for å unngå at feltene oppdateres under innlastning av formen
    ''' <summary>
    ''' A node at level L holds a value of field L-1. Expanding it queries distinct values of field
    ''' L, filtered on the values of the node and its ancestors, against the grid's view and where
    ''' clause.
    ''' </summary>
    Private Sub NavTreeList_BeforeExpand(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.BeforeExpandEventArgs) Handles NavTreeList.BeforeExpand
        Try
            If e.Node.Level = 0 AndAlso CType(e.Node.Tag, ArrayList).Item(CType(e.Node.Tag, ArrayList).Count - 1)(0).ToString.Equals(LOADED) Then
                Exit Sub
            End If

            ' Non-root nodes that already loaded their children are skipped.
            If Not e.Node.Tag Is Nothing AndAlso e.Node.Tag.ToString.Equals(LOADED, StringComparison.InvariantCultureIgnoreCase) Then
                Exit Sub
            End If

            Dim index As Integer
            ' Deleting from last to first keeps the indices valid while the collection shrinks.
            For index = e.Node.Nodes.Count - 1 To 0 Step -1
                NavTreeList.DeleteNode(e.Node.Nodes(index))
            Next

            Dim lRS As New afRecordSource(CType(NavGrid.DataSource, afDataObject).RecordSource.ViewName)
            lRS.MaxRecords = -1

            ' The display field at this level is added first, so it becomes column 0 of the
            ' result, the node text.
            lRS.SelectColumns.Add(e.Node.RootNode.Tag(0)(e.Node.Level).ToString.Trim)
            lRS.WhereClause = CType(NavGrid.DataSource, afDataObject).RecordSource.WhereClause

            Dim loop1 As Integer = 0
            Dim lFilterString As String = ""
            Dim lNode As TreeListNode = e.Node
            Dim lValueTables As Array
            ' With a Count of 2 there are no value fields, so the display field is added again and
            ' also drives the filter and the order. Otherwise the value field at this level
            ' becomes column 1.
            If e.Node.RootNode.Tag.Count = 2 Then
                lRS.SelectColumns.Add(e.Node.RootNode.Tag(0)(e.Node.Level).ToString.Trim)
                lValueTables = e.Node.RootNode.Tag(0)
            Else
                lRS.SelectColumns.Add(e.Node.RootNode.Tag(1)(e.Node.Level).ToString.Trim)
                lValueTables = e.Node.RootNode.Tag(1)
            End If

            ' Walks up from the node and stops below the root, whose name is not a field.
            ' Expanding "Oslo" (level 2) under "Norway" with fields Country,City,Street gives
            ' "City = 'Oslo' AND Country = 'Norway'" and loads Street. "(Blank)" becomes IS NULL,
            ' and single quotes are doubled so O'Brien stays one literal.
            While Not lNode.ParentNode Is Nothing
                If loop1 = 0 Then
                    If lNode("ValueMember").ToString.Equals("(Blank)", StringComparison.InvariantCultureIgnoreCase) Then
                        lFilterString = lValueTables(lNode.Level - 1) & " IS NULL"
                    Else
                        lFilterString = lValueTables(lNode.Level - 1) & " = '" & lNode("ValueMember").ToString.Replace("'", "''") & "'"
                    End If
                Else
                    If lNode("ValueMember").ToString.Equals("(Blank)", StringComparison.InvariantCultureIgnoreCase) Then
                        lFilterString &= " AND " & lValueTables(lNode.Level - 1) & " IS NULL"
                    Else
                        lFilterString &= " AND " & lValueTables(lNode.Level - 1) & " = '" & lNode("ValueMember").ToString.Replace("'", "''") & "'"
                    End If
                End If
                loop1 += 1
                lNode = lNode.ParentNode
            End While
            lRS.FilterString = lFilterString

            lRS.OrderByColumns.Add(lValueTables(e.Node.Level).ToString.Trim)
            lRS.DistinctRows = True

            CR3.SetStatus("Loading", True, False)
            Dim result As DataTable = afAccessLayer.GetData(lRS)

            ' Roots keep their Tag because every descendant reads the field lists from
            ' RootNode.Tag.
            If e.Node.Level > 0 Then
                e.Node.Tag = LOADED
            End If

            Dim resultNode As Object
            For Each resultRow As DataRow In result.Rows
                ' With two columns, column 0 is the text and column 1 the ValueMember; with one
                ' column both come from column 0. Null becomes "(Blank)", which the filters turn
                ' back into IS NULL.
                If resultRow.Table.Columns.Count > 1 Then
                    If TypeOf resultRow(0) Is DBNull Then
                        resultNode = NavTreeList.AppendNode(New Object() {"(Blank)", "(Blank)"}, e.Node)
                    Else
                        resultNode = NavTreeList.AppendNode(New Object() {resultRow(0).ToString, resultRow(1).ToString}, e.Node)
                    End If
                Else
                    If TypeOf resultRow(0) Is DBNull Then
                        resultNode = NavTreeList.AppendNode(New Object() {"(Blank)", "(Blank)"}, e.Node)
                    Else
                        resultNode = NavTreeList.AppendNode(New Object() {resultRow(0).ToString, resultRow(0).ToString}, e.Node)
                    End If
                End If

                ' With three fields, children added while expanding levels 0 and 1 get a
                ' placeholder, so they can expand. Children of level 2 nodes are leaves.
                If lValueTables.Length - 1 > e.Node.Level Then
                    NavTreeList.AppendNode(New Object() {"DummyNode"}, resultNode)
                End If
            Next
        Catch ex As Exception
            ' Errors go to CR3.HandleException, and ClearStatus runs after both success and a
            ' handled error.
            CR3.HandleException(ex)
        End Try
        CR3.ClearStatus()
    End Sub

    ''' <summary>
    ''' Builds the grid filter with the same upward walk as BeforeExpand. Focusing "Oslo" filters
    ''' the grid to City = 'Oslo' AND Country = 'Norway'. Entries equal to LOADED are skipped.
    ''' Focusing a root leaves the string Nothing, so the grid filter stays as it was.
    ''' </summary>
    Private Sub NavTreeList_FocusedNodeChanged(ByVal sender As Object, ByVal e As DevExpress.XtraTreeList.FocusedNodeChangedEventArgs) Handles NavTreeList.FocusedNodeChanged
        If Not e.Node Is Nothing AndAlso Not e.Node.RootNode.Tag Is Nothing Then
            Dim loop1 As Integer = 0
            Dim lFilterString As String = Nothing
            Dim lFields As Array
            Dim lNode As TreeListNode = e.Node
            If e.Node.RootNode.Tag.Count = 2 Then
                lFields = e.Node.RootNode.Tag(0)
            Else
                lFields = e.Node.RootNode.Tag(1)
            End If

            While Not lNode.ParentNode Is Nothing
                If Not lFields(lNode.Level - 1).ToString.Equals(LOADED, StringComparison.InvariantCultureIgnoreCase) Then
                    If loop1 = 0 Then
                        If lNode("ValueMember").ToString.Equals("(Blank)", StringComparison.InvariantCultureIgnoreCase) Then
                            lFilterString = lFields(lNode.Level - 1) & " IS NULL"
                        Else
                            lFilterString = lFields(lNode.Level - 1) & " = '" & lNode("ValueMember").ToString.Replace("'", "''") & "'"
                        End If
                    Else
                        If lNode("ValueMember").ToString.Equals("(Blank)", StringComparison.InvariantCultureIgnoreCase) Then
                            lFilterString &= " AND " & lFields(lNode.Level - 1) & " IS NULL"
                        Else
                            lFilterString &= " AND " & lFields(lNode.Level - 1) & " = '" & lNode("ValueMember").ToString.Replace("'", "''") & "'"
                        End If
                    End If
                    loop1 += 1
                End If
                lNode = lNode.ParentNode
            End While

            If Not lFilterString Is Nothing Then
                CType(NavGrid.DataSource, afDataObject).RecordSource.FilterString = lFilterString
                CType(NavGrid.DataSource, afDataObject).RefreshDataSource()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Escape restores the old value of a modified editor; otherwise it clears the editor and
    ''' cancels the binding's current edit. Shift+Enter saves and Ctrl+N adds a record through the
    ''' navigator. Exceptions are ignored, including when no editor has focus.
    ''' </summary>
    Private Sub afDataFormWithNavGrid_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then
                Dim lCtrl As BaseEdit = GetActiveControlInSplitContainer()
                If Not lCtrl Is Nothing AndAlso lCtrl.IsModified Then
                    lCtrl.EditValue = lCtrl.OldEditValue
                    lCtrl.IsModified = False
                ElseIf Not lCtrl Is Nothing Then
                    lCtrl.EditValue = Nothing
                    lCtrl.BindingManager.CancelCurrentEdit()
                End If
            ElseIf e.Shift And e.KeyCode = Keys.Enter Then
                SaveCurrentRecord()
            ElseIf e.Control And e.KeyCode = Keys.N Then
                DataNavigator.DataSource.AddNew()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Expects pControl to have a parent. Returns the data source of the parent's first binding, or
    ''' Nothing when the parent has none.
    ''' </summary>
    Private Function GetBinding(ByVal pControl As Control)
        If pControl.Parent.DataBindings.Count > 0 Then
            Return (pControl.Parent.DataBindings(0).DataSource)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Climbs parents until it reaches a GridControl that has a parent. Reaching a control without
    ''' a parent, even a grid, returns Nothing.
    ''' </summary>
    Private Function GetGridControl(ByVal pControl As Control) As Object
        If Not pControl.Parent Is Nothing AndAlso Not TypeOf (pControl) Is DevExpress.XtraGrid.GridControl Then
            Return GetGridControl(pControl.Parent)
        ElseIf pControl.Parent Is Nothing Then
            Return Nothing
        Else
            Return pControl
        End If
    End Function
    ''' <summary>
    ''' Climbs from SplitContainer's focused control to the nearest BaseEdit, so focus inside an
    ''' editor's child control still yields the editor. Returns Nothing when there is no such
    ''' ancestor.
    ''' </summary>
    Private Function GetActiveControlInSplitContainer() As BaseEdit
        Dim retval As Control = SplitContainer.ActiveControl
        While Not TypeOf retval Is BaseEdit And Not retval.Parent Is Nothing
            retval = retval.Parent
        End While
        Return TryCast(retval, BaseEdit)
    End Function

    Private Sub DataNavigator_NavigatorButtonClicked(ByVal sender As Object, ByVal e As Controls.Utils.afDataNavigator.DataNavigatorEventArgs) Handles DataNavigator.NavigatorButtonClicked
        ' Removing the navigator filter also clears the grid view's column filters.
        If e.ButtonType = Braletix.Win.Controls.Utils.afDataNavigator.ButtonType.RemoveFilter Then
            NavGridView.ClearColumnsFilter()
        End If
    End Sub

    Private Sub NavSplitContainer_SplitterPositionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavSplitContainer.SplitterPositionChanged
        ' Every splitter move by the user is saved; moves during load are skipped.
        If Not gLoading Then
            Dim parentKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\BribeTra\VelrevanR3\ObjectProperties\" & Me.CR3ProjectName)
            parentKey.SetValue("NavSplitContainerSplitterPosition", NavSplitContainer.SplitterPosition)
            parentKey.Close()
        End If
    End Sub

    ''' <summary>
    ''' SplitterDistance works out to SplitContainer.Width minus the stored width, and is set only
    ''' for MDI children. A container 1000 wide with 304 stored gives 696, leaving Panel2 about 304
    ''' less the splitter.
    ''' </summary>
    Private Sub afDataFormWithNavGrid_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim parentKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\BribeTra\VelrevanR3\ObjectProperties\" & Me.CR3ProjectName)
        Dim lWidth As Integer = CInt(parentKey.GetValue("NavGridWidth", SplitContainer.Panel2.Width))
        parentKey.Close()
        If Not Me.Parent Is Nothing AndAlso TypeOf Me.Parent Is MdiClient Then
            SplitContainer.SplitterDistance = Me.Parent.Width - (lWidth + (Me.Parent.Width - SplitContainer.Width))
        End If
    End Sub

    Private Sub NavGridView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NavGridView.KeyDown
        ' Enter on the grid's auto-filter row clears the navigator's saved-filter choice and its
        ' search text.
        If e.KeyValue = Keys.Enter Then
            If NavGridView.FocusedRowHandle = DevExpress.XtraGrid.GridControl.AutoFilterRowHandle Then
                DataNavigator.cMySavedFilters.EditValue = Nothing
                DataNavigator.cSearch.EditValue = Nothing
            End If
        End If
    End Sub
End Class
End Namespace
