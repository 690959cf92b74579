' Turns the base data form into one with a navigation tree beside the grid, which lets the user
' filter grid rows by drilling into field values. RefreshFilterByTree builds one root node per
' tree filter of the DataNavigator, storing that filter's field lists in the root's Tag.
' BeforeExpand then loads each level from the grid's view with a distinct-values query, and
' FocusedNodeChanged turns the path of the focused node into the grid's FilterString. Expanded
' roots, splitter position and right panel width are kept in the current user's registry under a
' key named after CR3ProjectName: Load and Shown read them, and FormClosing and
' SplitterPositionChanged write them.
Imports Braletix.Win.Forms
Imports Braletix.Win.Data
Imports Braletix.Win.Controls

Imports Braletix.Common.Data
Imports Microsoft.Win32
Imports DevExpress.XtraEditors
Imports System.Text

Namespace Forms
Public Class afDataFormWithNavGridLocalizable
    Inherits Braletix.Win.Forms.afDataForm
    ''' <summary>
    ''' Marker string stored in node Tags: it is the last item of a root's Tag list, and it is the
    ''' whole Tag of a deeper node whose children have already been fetched.
    ''' </summary>
    Private Shared LOADED As String = "$Loaded"

    ''' <summary>
    ''' True while Load builds the tree, so SplitterPositionChanged does not write positions caused
    ''' by that setup to the registry.
    ''' </summary>
    Private gLoading As Boolean = False

    ''' <summary>
    ''' Writes the layout state that Load and Shown read back; the tree values are written only when
    ''' tree filters exist.
    ''' </summary>
    Private Sub afDataFormWithNavGrid_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Me.DataNavigator.NavTreeFilters.Count > 0 Then
            Try
                ' Registry errors in this block are swallowed so the form still closes, but the
                ' width write below is outside the Try.
                Dim lRegistry As Microsoft.Win32.RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ObjectProperties\" & CR3ProjectName & "\")

                lRegistry.SetValue("ExpandedModules", GetExpandedModules())
                lRegistry.Close()

                lRegistry = Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ObjectProperties\" & CR3ProjectName & "\")
                lRegistry.SetValue("NavGridSplitterLocation", Me.NavSplitContainer.Panel2.Width)
                lRegistry.Close()
            Catch ex As Exception

            End Try
        End If

        Dim lWidth As Integer = cRightPanel.Width
        Dim lRegistryKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ObjectProperties\" & CR3ProjectName)
        ' The width is clamped to at least 100 and stored plus 4, as afDataFormWithNavGrid stores
        ' it; Shown takes the 4 off again. A width of 60 is stored as 104, and 278 as 282.
        If lWidth < 100 Then lWidth = 100
        lRegistryKey.SetValue("NavGridWidth", lWidth + 4)
        lRegistryKey.Close()

    End Sub

    ''' <summary>
    ''' Joins the TreeListColumn1 values of expanded top-level nodes, each followed by a pipe, after
    ''' a leading pipe: expanded "Sales" and "Stock" give "|Sales|Stock|", and none expanded gives
    ''' "|".
    ''' </summary>
    Private Function GetExpandedModules() As String
        Dim SB As New StringBuilder("|")
        For Each lNode As DevExpress.XtraTreeList.Nodes.TreeListNode In Me.NavTreeList.Nodes
            If lNode.Expanded Then
                SB.Append(lNode.GetValue(Me.TreeListColumn1) + "|")
            End If
        Next
        Return SB.ToString
    End Function

    Private Sub afDataFormWithNavGrid_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.NavGrid.IsNavGrid = True
        ' The flag covers only the tree build; the splitter position set below comes after it is
        ' cleared.
        gLoading = True
        If Me.DataNavigator.NavTreeFilters.Count > 0 Then
            Me.RefreshFilterByTree()
        Else
            ' With no tree filters only Panel1 stays visible, which hides the tree panel.
            Me.NavSplitContainer.PanelVisibility = DevExpress.XtraEditors.SplitPanelVisibility.Panel1
        End If
        gLoading = False

        Dim lRegistry As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ObjectProperties\" & CR3ProjectName)
        ' The current splitter position is the default, so an empty registry leaves it unchanged.
        Dim lSplitterLocation As Integer = lRegistry.GetValue("NavSplitContainerSplitterPosition", Me.NavSplitContainer.SplitterPosition)
        lRegistry.Close()
        Me.NavSplitContainer.SplitterPosition = lSplitterLocation

        lRegistry = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ObjectProperties\" & CR3ProjectName & "\")
        Dim lnodes As String = lRegistry.GetValue("ExpandedModules", String.Empty)

        For Each lnode As DevExpress.XtraTreeList.Nodes.TreeListNode In Me.NavTreeList.Nodes
            ' Wrapping the name in pipes matches whole entries only, so "Sales" does not match
            ' "|SalesOrder|". Setting Expanded raises BeforeExpand, which loads that root's
            ' children.
            If lnodes.Contains("|" + lnode.GetValue(Me.TreeListColumn1) + "|") Then
                lnode.Expanded = True
            End If
        Next
        lRegistry.Close()


    End Sub


    Private Sub WhereClauseChanged()

    End Sub
    ''' <summary>
    ''' Rebuilds the root level of the tree; filters without DisplayFields get no node.
    ''' </summary>
    Protected Sub RefreshFilterByTree()
        Me.NavTreeList.ClearNodes()

        Me.NavSplitContainer.PanelVisibility = DevExpress.XtraEditors.SplitPanelVisibility.Both
        For Each lObj As afFilterTreeField In Me.DataNavigator.NavTreeFilters
            If Not lObj.DisplayFields Is Nothing Then
                Dim lNode As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.NavTreeList.AppendNode(New Object() {lObj.Name}, -1, -1, -1, -1)
                Dim lList As New System.Collections.ArrayList

                ' Root Tag layout: index 0 holds the display field names, index 1 the value field
                ' names when given, and the last item is LOADED. A Count of 2 therefore means no
                ' value fields.
                lList.Add(lObj.DisplayFields.Split(","))

                If Not lObj.ValueFields Is Nothing Then
                    lList.Add(lObj.ValueFields.Split(","))
                End If
                lList.Add(LOADED)
                lNode.Tag = lList

                ' The placeholder child gives the root an expand button; BeforeExpand removes it
                ' before loading real children.
                lNode = Me.NavTreeList.AppendNode(New Object() {"dummyNode"}, lNode)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Loads the children of a node on first expand, using the field for the node's level from its
    ''' root's lists.
    ''' </summary>
    Private Sub NavTreeList_BeforeExpand(ByVal sender As System.Object, ByVal e As DevExpress.XtraTreeList.BeforeExpandEventArgs) Handles NavTreeList.BeforeExpand
        Try
            If e.Node.Level = 0 Then
                If CType(e.Node.Tag, System.Collections.ArrayList)(e.Node.Tag.Count - 1)(0).ToString.Equals(LOADED) Then Return
            End If
            ' Deeper nodes get Tag = LOADED after their first load, so later expands keep the
            ' nodes already fetched.
            If Not e.Node.Tag Is Nothing AndAlso e.Node.Tag.ToString.Equals(LOADED, StringComparison.InvariantCultureIgnoreCase) Then Return
            ' Deleting from the end keeps the indexes of the remaining children valid.
            For i As Integer = e.Node.Nodes.Count - 1 To 0 Step -1
                Me.NavTreeList.DeleteNode(e.Node.Nodes(i))
            Next
            'Gather valuerows to display
            Dim lRecordSource As New Braletix.Common.Data.afRecordSource(CType(Me.NavGrid.DataSource, afDataObject).RecordSource.ViewName)
            lRecordSource.MaxRecords = -1
            ' The first selected column is the display field for this level; the second is the
            ' value field, or the display field again when no value fields exist.
            lRecordSource.SelectColumns.Add(e.Node.RootNode.Tag(0)(e.Node.Level).ToString.Trim)
            lRecordSource.WhereClause = CType(Me.NavGrid.DataSource, afDataObject).RecordSource.WhereClause
            Dim lCount As Integer = 0
            Dim lFilterString As String = ""
            Dim lNode As DevExpress.XtraTreeList.Nodes.TreeListNode = e.Node
            Dim lDisplayFields As Array

            If e.Node.RootNode.Tag.Count = 2 Then
                lRecordSource.SelectColumns.Add(e.Node.RootNode.Tag(0)(e.Node.Level).ToString.Trim)
                lDisplayFields = e.Node.RootNode.Tag(0)
            Else
                lRecordSource.SelectColumns.Add(e.Node.RootNode.Tag(1)(e.Node.Level).ToString.Trim)
                lDisplayFields = e.Node.RootNode.Tag(1)
            End If

            'Nodes to be displayed -> buildfilterstring
            While Not lNode.ParentNode Is Nothing
                ' Walks from the expanded node up to the first level, adding one condition per
                ' node on the field at Level - 1. With display fields "Country,City", expanding
                ' level 1 node "Norway" gives "Country = 'Norway'" and selects City; expanding a
                ' root skips the loop and leaves the filter empty.
                If lCount = 0 Then
                    If lNode("ValueMember").ToString.Equals("(Blank)", StringComparison.InvariantCultureIgnoreCase) Then
                        lFilterString = lDisplayFields((lNode.Level - 1)) & " IS NULL"
                    Else
                        ' Single quotes in the value are doubled so they stay inside the SQL
                        ' literal.
                        lFilterString = lDisplayFields((lNode.Level - 1)) & " = '" & lNode("ValueMember").ToString.Replace("'", "''") & "'"
                    End If
                Else
                    If lNode("ValueMember").ToString.Equals("(Blank)", StringComparison.InvariantCultureIgnoreCase) Then
                        lFilterString = lFilterString & " AND " & lDisplayFields((lNode.Level - 1)) & " IS NULL"
                    Else
                        lFilterString = lFilterString & " AND " & lDisplayFields((lNode.Level - 1)) & " = '" & lNode("ValueMember").ToString.Replace("'", "''") & "'"
                    End If
                End If
                lCount += 1
                lNode = lNode.ParentNode
            End While


            lRecordSource.FilterString = lFilterString
            ' Children are ordered by the field of the next level, using the value fields when
            ' they exist.
            lRecordSource.OrderByColumns.Add(lDisplayFields((e.Node.Level)).ToString.Trim)
            lRecordSource.DistinctRows = True

            CR3.SetStatus("Loading", True, False)
            Dim ldt As DataTable = afAccessLayer.GetData(lRecordSource)
            ' Roots keep their list Tag because every node reads its field lists from
            ' RootNode.Tag.
            If e.Node.Level > 0 Then
                e.Node.Tag = LOADED
            End If
            For Each dr As System.Data.DataRow In ldt.Rows
                Dim lTempNode As Object
                ' Node cells are display text then ValueMember. A one-column result fills both
                ' cells with the same value, and DBNull becomes "(Blank)", which the filter loops
                ' turn into IS NULL.
                If dr.Table.Columns.Count > 1 Then
                    If TypeOf (dr(0)) Is DBNull Then
                        lTempNode = Me.NavTreeList.AppendNode(New Object() {"(Blank)", "(Blank)"}, e.Node)
                    Else
                        lTempNode = Me.NavTreeList.AppendNode(New Object() {dr(0).ToString, dr(1).ToString}, e.Node)
                    End If
                Else
                    If TypeOf (dr(0)) Is DBNull Then
                        lTempNode = Me.NavTreeList.AppendNode(New Object() {"(Blank)", "(Blank)"}, e.Node)
                    Else
                        lTempNode = Me.NavTreeList.AppendNode(New Object() {dr(0).ToString, dr(0).ToString}, e.Node)
                    End If
                End If

                ' A placeholder child is added only if a further field exists: with two fields,
                ' children of a root get one and children of a level 1 node do not.
                If lDisplayFields.Length - 1 > e.Node.Level Then
                    Me.NavTreeList.AppendNode(New Object() {"DummyNode"}, lTempNode)
                End If
            Next

        Catch ex As Exception
            CR3.HandleException(ex)
        End Try
        ' Runs after the Try, so the status text is cleared after an error as well.
        CR3.ClearStatus()
    End Sub

    ''' <summary>
    ''' Filters the grid to the focused node's path with the same conditions BeforeExpand builds,
    ''' then refreshes the data source.
    ''' </summary>
    Private Sub NavTreeList_FocusedNodeChanged(ByVal sender As System.Object, ByVal e As DevExpress.XtraTreeList.FocusedNodeChangedEventArgs) Handles NavTreeList.FocusedNodeChanged
        If Not e.Node Is Nothing Then
            If Not e.Node.RootNode.Tag Is Nothing Then
                Dim lFilterString As String = Nothing
                Dim lNode As DevExpress.XtraTreeList.Nodes.TreeListNode = e.Node
                Dim lCount As Integer = 0

                Dim lDisplayFields As Array

                If e.Node.RootNode.Tag.Count = 2 Then
                    lDisplayFields = e.Node.RootNode.Tag(0)
                Else
                    lDisplayFields = e.Node.RootNode.Tag(1)
                End If

                While Not lNode.ParentNode Is Nothing
                    ' Levels whose field name equals the LOADED marker add no condition.
                    If Not lDisplayFields((lNode.Level - 1)).ToString.Equals(LOADED, StringComparison.InvariantCultureIgnoreCase) Then
                        If lCount = 0 Then
                            If lNode("ValueMember").ToString.Equals("(Blank)", StringComparison.InvariantCultureIgnoreCase) Then
                                lFilterString = lDisplayFields((lNode.Level - 1)) & " IS NULL"
                            Else
                                lFilterString = lDisplayFields((lNode.Level - 1)) & " = '" & lNode("ValueMember").ToString.Replace("'", "''") & "'"
                            End If
                        Else
                            If lNode("ValueMember").ToString.Equals("(Blank)", StringComparison.InvariantCultureIgnoreCase) Then
                                lFilterString = lFilterString & " AND " & lDisplayFields((lNode.Level - 1)) & " IS NULL"
                            Else
                                lFilterString = lFilterString & " AND " & lDisplayFields((lNode.Level - 1)) & " = '" & lNode("ValueMember").ToString.Replace("'", "''") & "'"
                            End If
                        End If
                        lCount += 1
                    End If
                    lNode = lNode.ParentNode
                End While

                ' A focused root has no parent, so the filter stays Nothing and the grid keeps its
                ' current filter.
                If Not lFilterString Is Nothing Then
                    CType(Me.NavGrid.DataSource, afDataObject).RecordSource.FilterString = lFilterString
                    CType(Me.NavGrid.DataSource, afDataObject).RefreshDataSource()
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Escape reverts a modified editor to its old value, or otherwise clears the editor and
    ''' cancels the pending edit of its binding. Shift+Enter saves the record and Ctrl+N adds a new
    ''' one. Any exception is ignored.
    ''' </summary>
    Private Sub afDataFormWithNavGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            If e.KeyCode = Keys.Escape Then

                Dim lCntrl As DevExpress.XtraEditors.BaseEdit = GetActiveControlInSplitContainer()
                If Not lCntrl Is Nothing AndAlso lCntrl.IsModified Then
                    lCntrl.EditValue = lCntrl.OldEditValue
                    lCntrl.IsModified = False
                    Exit Sub
                Else
                    lCntrl.EditValue = Nothing
                    lCntrl.BindingManager.CancelCurrentEdit()
                    Exit Sub
                End If
            ElseIf e.Shift And e.KeyCode = Keys.Enter Then
                Me.SaveCurrentRecord()
            ElseIf e.Control And e.KeyCode = Keys.N Then
                Me.DataNavigator.DataSource.AddNew()
            End If


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns the data source of the first binding on the control's parent, or Nothing when the
    ''' parent has no bindings.
    ''' </summary>
    Private Function GetBinding(ByVal pControl As Control) As Object
        If pControl.Parent.DataBindings.Count > 0 Then
            Return pControl.Parent.DataBindings(0).DataSource
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Climbs the parent chain until it reaches a GridControl; reaching a control with no parent
    ''' returns Nothing.
    ''' </summary>
    Private Function GetGridControl(ByVal pControl As Control)
        If Not pControl.Parent Is Nothing AndAlso Not TypeOf pControl Is DevExpress.XtraGrid.GridControl Then
            Return GetGridControl(pControl.Parent)
        ElseIf pControl.Parent Is Nothing Then
            Return Nothing
        Else
            Return pControl
        End If
    End Function

    ''' <summary>
    ''' Descends through nested ContainerControl focus to the innermost active control.
    ''' </summary>
    Private Function GetActiveControlInSplitContainer() As DevExpress.XtraEditors.BaseEdit
        Dim lControl As Control = Me.ActiveControl

        While TypeOf lControl Is ContainerControl AndAlso Not CType(lControl, ContainerControl).ActiveControl Is Nothing
            lControl = CType(lControl, ContainerControl).ActiveControl
        End While
        ' Focus can rest on an inner part of an editor, so the search climbs parents until it
        ' reaches a BaseEdit, giving Nothing if there is none.
        While Not lControl Is Nothing AndAlso Not TypeOf lControl Is DevExpress.XtraEditors.BaseEdit
            lControl = lControl.Parent
        End While
        Return TryCast(lControl, DevExpress.XtraEditors.BaseEdit)
    End Function

    ''' <summary>
    ''' Clearing the navigator filter also clears the column filters on the grid view.
    ''' </summary>
    Private Sub DataNavigator_NavigatorButtonClicked(ByVal sender As Object, ByVal e As Braletix.Win.Controls.Utils.afDataNavigator.DataNavigatorEventArgs) Handles DataNavigator.NavigatorButtonClicked
        If e.ButtonType = Braletix.Win.Controls.Utils.afDataNavigator.ButtonType.RemoveFilter Then
            Me.NavGridView.ClearColumnsFilter()
        End If
    End Sub

    ''' <summary>
    ''' Stores every user move of the splitter; Load reads this value back.
    ''' </summary>
    Private Sub NavSplitContainer_SplitterPositionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NavSplitContainer.SplitterPositionChanged
        If Not gLoading Then
            Dim lRegistry As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ObjectProperties\" & CR3ProjectName)
            lRegistry.SetValue("NavSplitContainerSplitterPosition", Me.NavSplitContainer.SplitterPosition)
            lRegistry.Close()
        End If
    End Sub

    Private Sub afDataFormWithNavGrid_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        Dim lReg As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ObjectProperties\" & CR3ProjectName)
        ' The default is the current width plus 4, so without a stored value the width stays the
        ' same after the 4 is subtracted.
        Dim lWidth As Integer = CInt(lReg.GetValue("NavGridWidth", Me.cRightPanel.Width + 4)) - 4
        lReg.Close()

        ' The stored width is applied only when the form is an MDI child.
        If Not Me.Parent Is Nothing AndAlso TypeOf Me.Parent Is System.Windows.Forms.MdiClient Then
            Me.cRightPanel.Width = lWidth
        End If
    End Sub

    Private Sub NavGridView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NavGridView.KeyDown
        If e.KeyValue = Keys.Enter Then
            ' -999997 is the DevExpress auto filter row handle, so Enter in the filter row clears
            ' the navigator's saved filter and search editors.
            If Me.NavGridView.FocusedRowHandle = -999997 Then
                Me.DataNavigator.cMySavedFilters.EditValue = Nothing
                Me.DataNavigator.cSearch.EditValue = Nothing
            End If
        End If
    End Sub
End Class
End Namespace
