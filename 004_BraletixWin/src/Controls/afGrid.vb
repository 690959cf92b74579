' Extends the DevExpress grid control with spreadsheet-style clipboard handling, a right-click
' command menu and column-width helpers for grids bound to an afDataObject. Key presses arrive
' through KeyDown and EditorKeyDown and go to PrepareCopyXML and PasteFromClipboard. Each chooses
' between the open editor's own text copy or paste and a multi-cell path that moves rows as object
' arrays through ClipboardData's XML spreadsheet format. Pastes aimed at the new-item row go to
' PasteAppend, which builds a DataTable and either bulk-inserts it or fills one new row. The popup
' menu is built on Load, and BarButtonItemClick matches each button's Name to run filters, sorts,
' Delete, copy, paste or selection-mode switches. State shared between members includes the
' MouseDown position used by Delete and the afDataObject's IgnoreChanges and DisableAutoLoad
' flags, which are raised around bulk changes.
#Region " Imports "

Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.Utils
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Localization
Imports System.Deployment.Application
Imports Braletix.Win.Controls.Utils
Imports Braletix.Win.Controls.Utils.afGrid
Imports Braletix.Win.Controls.Utils.afBandedGrid
Imports Braletix.Win.Data
Imports Braletix.Win.Localization
Imports Braletix.Common.Data
Imports Braletix.Common.Data.Columns

#End Region

Namespace Controls


    Partial Public Class afGrid
        Inherits DevExpress.XtraGrid.GridControl

#Region "Constants"

        ''' <summary>
        ''' Commands of the right-click menu. Each button's Name is the member name followed by the
        ''' grid's Name, e.g. "SortAscending" plus "OrdersGrid"; BarButtonItemClick rebuilds the
        ''' same string to pick the action, so renaming a member changes the button names.
        ''' </summary>
        Friend Enum BarButtonIds
            FilterBySelection
            FilterExcludingSelection
            RemoveFilter
            SortAscending
            SortDescending
            Copy
            Paste
            Delete
            PasteAppend
            EnableBlockSelection 'on multiselect grids
            EnableRowSelection 'on singleselect grids
            Replace
            ColumnSelect
            Information
        End Enum

#End Region

#Region "Delegates"

        'Enable cell level access rights
        'Possible enhancement: specify only the column collection, so only the columns that will be copied as text (not xml spreadsheet) and so access
        'rights could be checked for a different event
        Public Event afOnBeforeCopy()
        ''' <summary>
        ''' Raised as the last step of PrepareCopyXML on every path, whether or not anything was
        ''' written to the clipboard.
        ''' </summary>
        Public Event afOnAfterCopy()
        ''' <summary>
        ''' Raised first in PasteFromClipboard, before any editability check, so it fires even when
        ''' nothing ends up being pasted.
        ''' </summary>
        Public Event afOnBeforePaste()
        ''' <summary>
        ''' Raised at the end of PasteFromClipboard on every path, including cancelled and rejected
        ''' pastes; the menu's Paste append button calls PasteAppend directly and does not raise it.
        ''' </summary>
        Public Event afOnAfterPaste()

        ''' <summary>
        ''' Raised by BarButtonItemClick after the clicked button's action has run, passing the
        ''' clicked item, also for names that match no case.
        ''' </summary>
        Public Event afOnRightContextMenuClick(ByVal sender As DevExpress.XtraBars.BarItem)

#End Region

#Region " Data Members "

        Private gColumnFilterBehaviour As afGridColumnFilterBehaviour
        ''' <summary>
        ''' When True, Delete does nothing and OnValidating skips the base validation.
        ''' </summary>
        Private gIsNavGrid As Boolean
        Private gDisablePopup As Boolean
        Public DeleteConfirmationDisable As Boolean = False

#End Region

        Private gGridBarManager As DevExpress.XtraBars.BarManager
        Private gGridPopupMenu As DevExpress.XtraBars.PopupMenu
        Private gImageList As ImageList
        Private gAllowIncrementalSearch As Boolean
        ''' <summary>
        ''' Starts True, matching the DefaultValue attribute on ShowFindAndReplace.
        ''' </summary>
        Private gShowFindAndReplace As Boolean = True
        ''' <summary>
        ''' Set on every MouseDown to whether the press hit the row indicator of the main GridView.
        ''' </summary>
        Private gIndicatorSelected As Boolean = False
        ''' <summary>
        ''' When True, each Resize recomputes whether the columns fit and switches the view's
        ''' ColumnAutoWidth on or off.
        ''' </summary>
        Private gEnableCustomAutoColumnWidth As Boolean
        Private gImmediateUpdateAutoFilter As Boolean

#Region "Properties"

        ''' <summary>
        ''' DefaultValue only tells the designer when to leave the value out of generated code; the
        ''' backing field starts at the enum's zero member.
        ''' </summary>
        <DefaultValue(0)> _
        <Category("Braletix")> _
        Property ColumnFilterBehaviour() As afGridColumnFilterBehaviour
            Get
                Return gColumnFilterBehaviour
            End Get
            Set(ByVal Value As afGridColumnFilterBehaviour)
                gColumnFilterBehaviour = Value
            End Set
        End Property

        'catched by custom modeunitcare/afmodule
        <DefaultValue(False)> _
        <Category("Braletix")> _
        Property IsNavGrid() As Boolean
            Get
                Return gIsNavGrid
            End Get
            Set(ByVal Value As Boolean)
                gIsNavGrid = Value
            End Set
        End Property

        <DefaultValue(True)> _
        <Category("Braletix")> _
        Property AllowIncrementalSearch() As Boolean
            Get
                Return gAllowIncrementalSearch
            End Get
            Set(ByVal Value As Boolean)
                gAllowIncrementalSearch = Value
            End Set
        End Property

        ''' <summary>
        ''' Read once, while InitializeAfPopupContainer builds the menu on Load; changing it later
        ''' neither adds nor removes the Find and Replace button.
        ''' </summary>
        <DefaultValue(True)> _
        <Category("Braletix")> _
        Property ShowFindAndReplace() As Boolean
            Get
                Return gShowFindAndReplace
            End Get
            Set(ByVal Value As Boolean)
                gShowFindAndReplace = Value
            End Set
        End Property

        <DefaultValue(False)> _
        <Category("Braletix")> _
     Property DisablePopupMenu() As Boolean
            Get
                Return gDisablePopup
            End Get
            Set(ByVal Value As Boolean)
                gDisablePopup = Value
            End Set
        End Property

        'exposed as property because with slow connection and venster gui it's best practise to disable this 
        <DefaultValue(False)> _
        Property ImmediateUpdateAutoFilter() As Boolean
            Get
                Return gImmediateUpdateAutoFilter
            End Get
            Set(ByVal Value As Boolean)
                gImmediateUpdateAutoFilter = Value
            End Set
        End Property

        ''' <summary>
        ''' Hidden from the property grid; the menu is built in code by InitializeAfPopupContainer.
        ''' </summary>
        <Browsable(False)> _
        Public Property afGridPopupMenu() As DevExpress.XtraBars.PopupMenu
            Get
                ' Created lazily on first read, so the getter returns a menu unless Nothing was
                ' assigned through the setter and read back in the same call.
                If gGridPopupMenu Is Nothing Then
                    gGridPopupMenu = New DevExpress.XtraBars.PopupMenu
                End If
                Return gGridPopupMenu
            End Get
            Set(ByVal Value As DevExpress.XtraBars.PopupMenu)
                gGridPopupMenu = Value
            End Set
        End Property

        <Browsable(False)> _
     Public Property afGridBarManager() As DevExpress.XtraBars.BarManager
            Get
                ' While MenuManager is Nothing, the manager is resolved again on every read: the
                ' hosting afDialog's or afForm's BarManager, otherwise the BarManager made on the
                ' first such read. Once set, MenuManager must be a BarManager, or this cast throws.
                If MenuManager Is Nothing Then
                    If TypeOf FindForm() Is Forms.afDialog Then
                        ' The hosting dialog's or form's BarManager is taken so the grid's menu
                        ' items live on the form's manager; the field is overwritten on each read.
                        gGridBarManager = DirectCast(FindForm(), Forms.afDialog).BarManager
                    ElseIf TypeOf FindForm() Is Forms.afForm Then
                        gGridBarManager = DirectCast(FindForm(), Forms.afForm).BarManager
                    ElseIf gGridBarManager Is Nothing Then
                        ' A standalone BarManager is created only when no afDialog or afForm hosts
                        ' the grid and no manager was made or assigned before; it then stays
                        ' cached for later reads.
                        gGridBarManager = New DevExpress.XtraBars.BarManager
                    End If
                Else
                    gGridBarManager = CType(MenuManager, DevExpress.XtraBars.BarManager)
                End If
                Return gGridBarManager
            End Get
            Set(ByVal Value As DevExpress.XtraBars.BarManager)
                ' An assigned value is replaced on the next read whenever MenuManager is set or
                ' the grid sits on an afDialog or afForm, because the getter reassigns the field
                ' in those cases.
                gGridBarManager = Value
            End Set
        End Property


        ''' <summary>
        ''' Shadows the base property; turning it on shows a message box and still passes the value
        ''' on to the base grid.
        ''' </summary>
        Public Overloads Property ServerMode() As Boolean
            Get
                Return MyBase.ServerMode
            End Get
            Set(ByVal value As Boolean)
                If value Then
                    XtraMessageBox.Show("afGrid does not support servermode, please recompile with latest clientruntime")
                End If
                MyBase.ServerMode = value

            End Set
        End Property

        <DefaultValue(False)> _
         <Category("Braletix")> _
     Public Property EnableCustomAutoColumnWidth() As Boolean
            Get
                Return gEnableCustomAutoColumnWidth
            End Get
            Set(ByVal value As Boolean)
                ' Takes effect at the next Resize; setting it does not recompute the column widths
                ' by itself.
                gEnableCustomAutoColumnWidth = value
            End Set
        End Property

        Private gLayoutVersion As Integer = 0
        <System.ComponentModel.DefaultValue(GetType(Integer), "0"), System.ComponentModel.Description("Changing this value will reset the layout for all clients")> _
                  Public Property LayoutVersion() As Integer
            Get
                Return gLayoutVersion
            End Get
            Set(ByVal value As Integer)
                gLayoutVersion = value
            End Set
        End Property

#End Region

#Region " Initialize "

        ''' <summary>
        ''' MouseDown is wired here so every press updates gClickLocation, which Delete hit-tests
        ''' later to decide between clearing a cell and deleting rows.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            AddHandler Me.MouseDown, AddressOf afGrid_MouseDown
        End Sub

        ''' <summary>
        ''' Builds the default afGridView through CreateView, then applies editing-oriented options;
        ''' incremental search is turned off here whatever AllowIncrementalSearch holds.
        ''' </summary>
        Protected Overrides Function CreateDefaultView() As DevExpress.XtraGrid.Views.Base.BaseView
            'create your specific instance of Gridview - use the GridControl.CreateView method
            'to create a view based on the specified type name, ensuring that all views are created 
            'by the same algorithm 
            Dim GridView1 As afGridView = CreateView("afGridView")

            ' The auto-filter row is shown; Delete and paste test for its AutoFilterRowHandle and
            ' treat it separately from data rows.
            GridView1.OptionsView.ShowAutoFilterRow = True
            GridView1.OptionsView.ShowGroupPanel = False
            GridView1.OptionsSelection.EnableAppearanceFocusedRow = True
            GridView1.OptionsBehavior.AllowIncrementalSearch = False
            ' The new-item row sits at the bottom; its handle, NewItemRowHandle, is what the
            ' autofill, Escape and paste branches check for.
            GridView1.OptionsView.NewItemRowPosition = NewItemRowPosition.Bottom
            GridView1.OptionsSelection.MultiSelect = True
            GridView1.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.Never
            GridView1.OptionsNavigation.EnterMoveNextColumn = True
            ' Cell selection makes copy and paste work on the selected cells of each row; the
            ' popup's selection buttons switch between this and RowSelect at run time.
            GridView1.OptionsSelection.MultiSelectMode = GridMultiSelectMode.CellSelect
            GridView1.OptionsSelection.MultiSelect = True
            ' The popup's block-selection and column-select buttons switch this to Default, and
            ' the row-selection button sets MouseDown again.
            GridView1.OptionsBehavior.EditorShowMode = EditorShowMode.MouseDown
            Return GridView1
        End Function

        'register your custom views in this method
        Protected Overrides Sub RegisterAvailableViewsCore(ByVal collection As DevExpress.XtraGrid.Registrator.InfoCollection)
            ' The base registrations are kept so the stock views remain available; afGridView and
            ' the banded view are added so CreateView can build them by name.
            MyBase.RegisterAvailableViewsCore(collection)
            collection.Add(New afGridViewInfoRegistrator())
            collection.Add(New afBandedGrid.afBandedGridViewInfoRegistrator())
        End Sub

        ''' <summary>
        ''' Notes where the mouse went down, for Delete's hit test, and whether it was on the row
        ''' indicator (the row's header cell).
        ''' </summary>
        Private Sub afGrid_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            Dim lView As GridView = TryCast(Me.MainView, GridView)
            gClickLocation = e.Location
            ' lView is Nothing when MainView is not a GridView, and the flag is then False.
            gIndicatorSelected = lView IsNot Nothing AndAlso lView.CalcHitInfo(e.Location).HitTest = GridHitTest.RowIndicator
        End Sub

        ''' <summary>
        ''' Runs while an in-place editor has the keys: Ctrl+/ or Ctrl+' copies the value from the
        ''' row above, Ctrl+V and Ctrl+C go to the clipboard routines, and Escape abandons an empty
        ''' new row or restores the editor's original value.
        ''' </summary>
        Private Sub afGrid_EditorKeyDown(ByVal sender As Object, ByVal e As System.Windows.forms.KeyEventArgs) Handles Me.EditorKeyDown
            Dim view As GridView = TryCast(Me.Views(0), GridView)

            If view IsNot Nothing _
             AndAlso e.Control _
             AndAlso view.State = GridState.Editing Then

                Select Case e.KeyCode

                    Case Windows.forms.Keys.OemQuestion, Windows.forms.Keys.OemQuotes
                        'Autofill current cell with value from row above (CTRL + 222)

                        'check if focused cell is not topmostrow
                        If view.FocusedRowHandle > 0 _
                         OrElse view.FocusedRowHandle = DevExpress.XtraGrid.GridControl.NewItemRowHandle Then

                            'check if focused cell is not NewItemRow
                            If view.FocusedRowHandle < view.RowCount _
                             AndAlso view.FocusedColumn IsNot Nothing _
                             AndAlso view.FocusedColumn.ReadOnly = False _
                             AndAlso view.FocusedColumn.OptionsColumn.ReadOnly = False _
                             AndAlso view.FocusedColumn.OptionsColumn.AllowEdit Then

                                ' NewItemRowHandle is negative, so the earlier RowCount test
                                ' always passes for the new-item row and it reaches this branch.
                                If view.FocusedRowHandle = DevExpress.XtraGrid.GridControl.NewItemRowHandle Then
                                    ' In case of working on the NewItemRow being in working mode, 
                                    ' the row will be saved. 
                                    view.EditingValue = "Working..."
                                    ' For the new-item row the source is the data row at handle
                                    ' RowCount - 2 (e.g. RowCount 6 reads handle 4), written into
                                    ' the new row with SetRowCellValue instead of the editor.
                                    view.SetRowCellValue(view.FocusedRowHandle, _
                                                         view.FocusedColumn, _
                                                         view.GetDataRow(view.RowCount - 2).Item(view.FocusedColumn.ColumnHandle))
                                Else

                                    ' For an ordinary row, the same column's value from the row
                                    ' one handle up goes into the focused editor, e.g. focused
                                    ' handle 3 copies from handle 2; handle 0 never reaches here.
                                    view.SetFocusedValue(view.GetDataRow(view.FocusedRowHandle - 1).Item(view.FocusedColumn.ColumnHandle))
                                End If

                            End If
                        End If

                End Select

            End If


            ' Ctrl+V and Ctrl+C are checked whether or not the view is in Editing state, unlike
            ' the autofill keys above.
            If view IsNot Nothing _
             AndAlso e.Control _
             AndAlso e.KeyCode = Keys.V Then
                'paste from excel
                PasteFromClipboard(e)
            End If

            'copy selection in XML Excel Format (string[][] to List<object[]>)
            If view IsNot Nothing _
             AndAlso e.Control _
             AndAlso e.KeyCode = Keys.C Then
                PrepareCopyXML(e)
            End If

            If view IsNot Nothing Then
                If e.KeyCode = Keys.Escape AndAlso view.State = GridState.Editing Then
                    ' sender is used late-bound to reach the control's MainView and its active
                    ' editor.
                    If sender.MainView.ActiveEditor IsNot Nothing Then
                        If sender.MainView.ActiveEditor.EditValue Is Nothing _
                         OrElse IsDBNull(sender.MainView.ActiveEditor.EditValue) Then

                            ' A new-item row whose editor was empty before and after the edit is
                            ' cancelled as a whole, so Escape in a blank new row leaves no
                            ' half-created record.
                            If (sender.MainView.ActiveEditor.OldEditValue Is Nothing _
                             OrElse IsDBNull(sender.MainView.ActiveEditor.OldEditValue)) _
                             AndAlso view.FocusedRowHandle = DevExpress.XtraGrid.GridControl.NewItemRowHandle Then

                                view.CancelUpdateCurrentRow()

                            End If
                        End If
                    End If

                    If sender.MainView.ActiveEditor IsNot Nothing Then
                        ' The editor always reverts to the value it had when editing started, and
                        ' the key press is then suppressed.
                        sender.MainView.ActiveEditor.EditValue = sender.MainView.ActiveEditor.OldEditValue

                        If Not e Is Nothing Then
                            e.SuppressKeyPress = True
                        End If

                    End If

                End If
            End If

        End Sub

        ''' <summary>
        ''' Turns ColumnAutoWidth on only when the grid is at least as wide as fixed columns' widths
        ''' plus other columns' minimum widths plus 20: e.g. fixed columns of 80 and 80 and three
        ''' others with MinWidth 50 need 80+80+150+20 = 330.
        ''' </summary>
        Private Sub afGrid_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
            If EnableCustomAutoColumnWidth Then
                Try
                    Dim lgrid As DevExpress.XtraGrid.GridControl = CType(sender, DevExpress.XtraGrid.GridControl)
                    Dim lMinGridWidth As Single = 0.0!
                    Dim lFixedColumnGridWidth As Single = 0.0!

                    ' For banded views only visible bands are summed, but every column inside such
                    ' a band counts, hidden or not.
                    If TypeOf lgrid.MainView Is afBandedGrid.afBandedGridView Then
                        Dim lView As DevExpress.XtraGrid.Views.BandedGrid.BandedGridView = CType(lgrid.MainView, afBandedGrid.afBandedGridView)

                        For Each lBand As DevExpress.XtraGrid.Views.BandedGrid.GridBand In lView.Bands
                            If lBand.Visible Then
                                For Each lColumn As afBandedGrid.afBandedGridColumn In lBand.Columns
                                    If lColumn.OptionsColumn.FixedWidth Then
                                        lFixedColumnGridWidth += lColumn.Width
                                    Else
                                        lMinGridWidth += lColumn.MinWidth
                                    End If
                                Next
                            End If
                        Next

                        'the 20 extra length is for some sort of margin
                        lMinGridWidth = lFixedColumnGridWidth + lMinGridWidth + 20


                        If lMinGridWidth <= lgrid.Width Then
                            lView.OptionsView.ColumnAutoWidth = True
                        Else
                            lView.OptionsView.ColumnAutoWidth = False
                        End If
                    Else
                        ' Any main view that is not banded is cast to afGridView; a cast failure
                        ' is caught below and passed to CR3.HandleException.
                        Dim lView As afGridView = CType(lgrid.MainView, afGridView)

                        For Each lColumn As afGridColumn In lView.Columns
                            If lColumn.OptionsColumn.FixedWidth Then
                                lFixedColumnGridWidth += lColumn.Width
                            Else
                                lMinGridWidth += lColumn.MinWidth
                            End If
                        Next
                        'the 20 extra length is for some sort of margin
                        lMinGridWidth = lFixedColumnGridWidth + lMinGridWidth + 20

                        If lMinGridWidth <= lgrid.Width Then
                            lView.OptionsView.ColumnAutoWidth = True
                        Else
                            lView.OptionsView.ColumnAutoWidth = False
                        End If
                    End If
                Catch ex As Exception
                    CR3.HandleException(ex)
                End Try

            End If
        End Sub

        ''' <summary>
        ''' KeyDown of the control itself routes Ctrl+C and Ctrl+V the same way as
        ''' afGrid_EditorKeyDown does for keys typed in an editor.
        ''' </summary>
        Private Sub afGrid_ProcessGridKey(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

            ' With both operands Boolean, And gives the same result as AndAlso; it only evaluates
            ' both sides.
            If e.Control And e.KeyCode = Keys.C Then
                ' ctrl+c
                PrepareCopyXML(e)
            ElseIf e.Control And e.KeyCode = Keys.V Then
                ' ctrl+v
                PasteFromClipboard(e)
            End If

        End Sub

#End Region

#Region " Copy (SetData Text) "

        ''' <summary>
        ''' Decides between letting the open editor copy its own text and copying the selected cells
        ''' as rows of values. The editor path is taken only when an editor is open on one selected
        ''' row and either a single cell is selected in CellSelect mode or the editor is a CheckEdit
        ''' or TextEdit in RowSelect mode; otherwise each selected row becomes an object array and
        ''' the list goes to ClipboardData.SetXmlSpreadsheet.
        ''' </summary>
        Private Sub PrepareCopyXML(ByVal e As System.Windows.Forms.KeyEventArgs)
            RaiseEvent afOnBeforeCopy()

            ' Declared Object so the same late-bound calls work on afGridView and afBandedGridView
            ' alike.
            Dim view As Object = MainView
            Dim lTextEditInstance As TextEdit = Nothing
            If MainView.ActiveEditor IsNot Nothing Then
                If Not TypeOf MainView.ActiveEditor Is CheckEdit Then
                    ' Every editor that is not a CheckEdit is cast to TextEdit; DirectCast throws
                    ' for an editor derived from neither.
                    lTextEditInstance = DirectCast(MainView.ActiveEditor, TextEdit)
                End If
            End If

            Dim lStandardCopy As Boolean = False

            If MainView.ActiveEditor IsNot Nothing AndAlso view.GetSelectedRows IsNot Nothing AndAlso view.GetSelectedRows.Length = 1 Then
                If view.OptionsSelection.MultiSelectMode = GridMultiSelectMode.CellSelect _
                   AndAlso view.GetSelectedCells IsNot Nothing AndAlso view.GetSelectedCells.Length = 1 Then
                    'if only 1 cell is selected, do not change the copy procedure 
                    lStandardCopy = True
                ElseIf view.OptionsSelection.MultiSelectMode = GridMultiSelectMode.RowSelect AndAlso TypeOf MainView.ActiveEditor Is CheckEdit Then
                    'if 1 boolean value is selected for data copying, do not process the
                    'selected value as a row, but copy as a single cell value. 
                    lStandardCopy = True
                ElseIf view.OptionsSelection.MultiSelectMode = GridMultiSelectMode.RowSelect AndAlso lTextEditInstance IsNot Nothing Then
                    'if 1 string or number value is selected for data copy, do not process the 
                    'selected value as a row, but copy as a single string or number value.
                    lStandardCopy = True
                End If
            End If

            If lStandardCopy Then

                If (TypeOf MainView.ActiveEditor Is CheckEdit) Then

                    ' A CheckEdit's value object is placed on the clipboard as Text data.
                    System.Windows.Forms.Clipboard.SetData(DataFormats.Text.ToString(), MainView.ActiveEditor.EditValue)

                ElseIf lTextEditInstance IsNot Nothing Then
                    ' The TextEdit copies only its highlighted text; with nothing highlighted the
                    ' clipboard keeps its previous content.
                    If lTextEditInstance.SelectionLength > 0 Then
                        DirectCast(MainView.ActiveEditor, TextEdit).Copy()
                    End If
                End If
                'END OF STANDARD DEVEXPRESS COPY PROCEDURE

            Else
                'PERFORM NEW COPY PROCEDURE SELECTED CELLS

                'Return value as string[][]  (multiple rows - array of cells)
                Dim RowCellsText_List As New List(Of Object())
                'Array of cells
                Dim CellsValue_List As New List(Of Object)

                For Each lRowHandle As Integer In view.GetSelectedRows
                    ' The list is reused for every row; ToArray below takes a copy before the next
                    ' Clear.
                    CellsValue_List.Clear()

                    ' RowSelect mode, or multiselect turned off, copies whole rows; otherwise only
                    ' the cells selected in each row are taken.
                    If view.OptionsSelection.MultiSelectMode = GridMultiSelectMode.RowSelect Or view.OptionsSelection.MultiSelect = False Then
                        ' One selected row whose focused column is not editable copies just that
                        ' single cell instead of the whole row.
                        If view.OptionsSelection.MultiSelectMode = GridMultiSelectMode.RowSelect _
                           AndAlso Not view.FocusedColumn.OptionsColumn.AllowEdit _
                           AndAlso view.GetSelectedRows.Length = 1 Then
                            'Process selected cell value
                            CellsValue_List.Add(view.GetFocusedRowCellValue(view.FocusedColumn))
                        Else
                            For Each RowCellColumn As Object In view.VisibleColumns
                                ' Cells are taken in VisibleColumns order, so the copied row
                                ' matches the on-screen column order that PasteAppend maps back by
                                ' VisibleIndex.
                                If RowCellColumn.VisibleIndex > -1 Then
                                    CellsValue_List.Add(view.GetRowCellValue(lRowHandle, RowCellColumn))
                                End If
                            Next
                        End If
                    Else
                        ' GetSelectedCells(rowHandle) gives the columns selected in that row, so a
                        ' block of 2 rows by 3 columns becomes two arrays of three values.
                        For Each RowCellColumn As Object In view.GetSelectedCells(lRowHandle)
                            If RowCellColumn.VisibleIndex > -1 Then
                                CellsValue_List.Add(view.GetRowCellValue(lRowHandle, RowCellColumn))
                            End If
                        Next
                    End If
                    'one row select cells are taken and added to listofstrings
                    If CellsValue_List.Count > 0 Then
                        RowCellsText_List.Add(CellsValue_List.ToArray)
                    End If
                Next
                ' Nothing is written when no row produced values, leaving the previous clipboard
                ' content in place.
                If RowCellsText_List.Count > 0 Then
                    ' Perform copy
                    ClipboardData.SetXmlSpreadsheet(Nothing, RowCellsText_List)
                End If
            End If

            ' The popup menu's Copy button calls this with Nothing, hence the test.
            If Not e Is Nothing Then
                e.SuppressKeyPress = True
            End If
            RaiseEvent afOnAfterCopy()
        End Sub

#End Region

#Region " Paste "

        ''' <summary>
        ''' Routes a paste by the grid's state. One clipboard row with one value per visible column,
        ''' pasted onto the new-item row in RowSelect with no editor open, goes to PasteAppend; a
        ''' paste into an open editor inserts clipboard text there; a focused new-item row otherwise
        ''' also appends; any other case writes the spreadsheet rows over the selected rows. In a
        ''' non-editable view only the auto-filter row accepts pasted text.
        ''' </summary>
        Private Sub PasteFromClipboard(ByVal e As System.Windows.Forms.KeyEventArgs)
            RaiseEvent afOnBeforePaste()

            ' DataSource must be an afDataObject; the implicit conversion throws for any other
            ' binding.
            Dim lDataObject As afDataObject = DataSource
            Dim view As Object = MainView
            Dim lTextEditInstance As TextEdit = Nothing
            Dim lSelectStart As Integer

            If view.OptionsBehavior.Editable Then

                If IsEntireRowPaste() _
                 AndAlso MainView.ActiveEditor Is Nothing _
                 AndAlso view.OptionsSelection.MultiSelectMode = GridMultiSelectMode.RowSelect _
                 AndAlso view.FocusedRowHandle = DevExpress.XtraGrid.GridControl.NewItemRowHandle Then
                    PasteAppend()

                Else
                    If MainView.ActiveEditor IsNot Nothing AndAlso Not TypeOf MainView.ActiveEditor Is CheckEdit Then
                        lTextEditInstance = DirectCast(MainView.ActiveEditor, TextEdit)
                    End If

                    Dim lEditorPaste As Boolean = False

                    If (MainView.ActiveEditor IsNot Nothing) Then
                        If view.GetSelectedRows IsNot Nothing AndAlso view.GetSelectedRows.Length = 1 Then
                            If view.OptionsSelection.MultiSelectMode = GridMultiSelectMode.CellSelect _
                               AndAlso view.GetSelectedCells IsNot Nothing AndAlso view.GetSelectedCells.Length = 1 Then
                                lEditorPaste = True
                            ElseIf view.OptionsSelection.MultiSelectMode = GridMultiSelectMode.RowSelect _
                               AndAlso TypeOf MainView.ActiveEditor Is CheckEdit Then
                                lEditorPaste = True
                            ElseIf view.OptionsSelection.MultiSelectMode = GridMultiSelectMode.RowSelect _
                                AndAlso lTextEditInstance IsNot Nothing Then
                                lEditorPaste = True
                            End If
                        End If

                        ' With an editor open but no rows or cells selected, a focused new-item
                        ' row still pastes into the editor.
                        If Not lEditorPaste _
                           AndAlso view.FocusedRowHandle = DevExpress.XtraGrid.GridControl.NewItemRowHandle _
                           AndAlso view.GetSelectedRows IsNot Nothing AndAlso view.GetSelectedRows.Length = 0 _
                           AndAlso view.GetSelectedCells IsNot Nothing AndAlso view.GetSelectedCells.Length = 0 Then
                            lEditorPaste = True
                        End If
                    End If

                    If lEditorPaste Then
                        'Begin of standard DevExpress paste procedure

                        If Not IsEntireRowPaste() AndAlso lDataObject.AllowUpdate Then
                            If (TypeOf MainView.ActiveEditor Is CheckEdit) Then
                                If System.Windows.Forms.Clipboard.GetData(DataFormats.Text.ToString()) IsNot Nothing Then
                                    Try
                                        ' The trimmed clipboard text is converted with CBool, so
                                        ' "True", "false" or a number such as "0" are accepted;
                                        ' anything else shows the message.
                                        MainView.ActiveEditor.EditValue = CBool(System.Windows.Forms.Clipboard.GetData(DataFormats.Text.ToString()).ToString().Trim())
                                    Catch
                                        If Not e Is Nothing Then
                                            e.SuppressKeyPress = True
                                        End If

                                        MessageBox.Show("Pasted data could not be recognized as a valid boolean value.")
                                    End Try
                                Else
                                    If Not e Is Nothing Then
                                        e.SuppressKeyPress = True
                                    End If
                                End If
                            Else
                                ' Every editor other than CheckEdit is cast to TextEdit here.
                                lTextEditInstance = DirectCast(MainView.ActiveEditor, TextEdit)

                                ' An empty editor takes the whole trimmed clipboard text, except a
                                ' DateEdit, which pastes only text that IsDate accepts.
                                If (MainView.ActiveEditor.EditValue Is Nothing) Then
                                    If System.Windows.Forms.Clipboard.GetData(DataFormats.Text.ToString()) IsNot Nothing Then
                                        If TypeOf MainView.ActiveEditor Is DateEdit Then
                                            If IsDate(System.Windows.Forms.Clipboard.GetData(DataFormats.Text.ToString())) Then
                                                CType(MainView.ActiveEditor, DateEdit).Paste()
                                            Else

                                                If Not e Is Nothing Then
                                                    e.SuppressKeyPress = True
                                                End If
                                                MessageBox.Show("Pasted data could not be recognized as a valid date format.")
                                                ' A rejected date leaves an empty DateEdit set to
                                                ' DBNull.
                                                MainView.ActiveEditor.EditValue = DBNull.Value
                                            End If

                                        Else
                                            MainView.ActiveEditor.EditValue = System.Windows.Forms.Clipboard.GetData(DataFormats.Text.ToString()).ToString().Trim()
                                            ' Moves the caret to the end of the pasted text.
                                            lTextEditInstance.SelectionStart = MainView.ActiveEditor.EditValue.ToString().Length
                                        End If
                                    Else

                                        If Not e Is Nothing Then
                                            e.SuppressKeyPress = True
                                        End If
                                    End If
                                Else
                                    ' For a DateEdit that already has a value, a rejected date
                                    ' restores OldEditValue, the value from before editing
                                    ' started.
                                    If TypeOf MainView.ActiveEditor Is DateEdit Then
                                        If Not System.Windows.Forms.Clipboard.GetData(DataFormats.Text.ToString()) Is Nothing Then

                                            If IsDate(System.Windows.Forms.Clipboard.GetData(DataFormats.Text.ToString())) Then

                                                CType(MainView.ActiveEditor, DateEdit).Paste()
                                            Else

                                                System.Windows.Forms.MessageBox.Show("Pasted data could not be recognized as a valid date format.")

                                                If Not e Is Nothing Then
                                                    e.SuppressKeyPress = True
                                                End If
                                                MainView.ActiveEditor.EditValue = DirectCast(MainView.ActiveEditor, DateEdit).OldEditValue
                                            End If
                                        Else

                                            If Not e Is Nothing Then
                                                e.SuppressKeyPress = True
                                            End If
                                        End If
                                    Else

                                        ' Check if the overwrite is replace entire or overwrite with part paste procedures
                                        If MainView.ActiveEditor.Properties.DisplayFormat.Format IsNot Nothing _
                                            OrElse MainView.ActiveEditor.Properties.EditFormat.Format IsNot Nothing _
                                            OrElse (DirectCast(MainView.ActiveEditor, TextEdit).Properties.Mask.EditMask IsNot Nothing _
                                                    AndAlso Not String.IsNullOrEmpty(DirectCast(MainView.ActiveEditor, TextEdit).Properties.Mask.EditMask)) Then

                                            ' Replace entire paste procedure
                                            CType(MainView.ActiveEditor, TextEdit).Paste()

                                        Else

                                            ' Without a display format, edit format or mask, the
                                            ' paste is done by string splicing: with the caret at
                                            ' the end it appends, otherwise it inserts at the
                                            ' caret or replaces the highlighted span.
                                            If MainView.ActiveEditor.EditValue.ToString().Length = lTextEditInstance.SelectionStart Then
                                                ' Text is added at the last cursor position

                                                If Not System.Windows.Forms.Clipboard.GetData(DataFormats.Text.ToString()) Is Nothing Then
                                                    ' Appending at the end: e.g. "abc" with the caret at
                                                    ' 3 and clipboard "de" becomes "abcde" with the
                                                    ' caret at 5.
                                                    MainView.ActiveEditor.EditValue = MainView.ActiveEditor.EditValue.ToString() + System.Windows.Forms.Clipboard.GetData(DataFormats.Text.ToString()).ToString().Trim()
                                                    lTextEditInstance.SelectionStart = MainView.ActiveEditor.EditValue.ToString().Length
                                                    lTextEditInstance.SelectionLength = 0

                                                Else

                                                    If Not e Is Nothing Then
                                                        e.SuppressKeyPress = True
                                                    End If
                                                End If

                                            Else
                                                ' Text is injected at the last cursor position
                                                ' Overwrite with part paste procedures

                                                If lTextEditInstance.SelectionLength = 0 Then

                                                    If Not System.Windows.Forms.Clipboard.GetData(DataFormats.Text.ToString()) Is Nothing Then
                                                        ' The caret position is kept so the new caret can be
                                                        ' placed right after the inserted text.
                                                        Dim currentStart As Integer = lTextEditInstance.SelectionStart

                                                        ' Insert without a selection: e.g. "abcd", caret 1,
                                                        ' clipboard "XY" gives "a" + "XY" + "bcd" = "aXYbcd"
                                                        ' with the caret at 3.
                                                        MainView.ActiveEditor.EditValue = MainView.ActiveEditor.EditValue.ToString().Substring(0, lTextEditInstance.SelectionStart) + System.Windows.Forms.Clipboard.GetData(DataFormats.Text.ToString()).ToString().Trim() + MainView.ActiveEditor.EditValue.ToString().Substring(lTextEditInstance.SelectionStart, MainView.ActiveEditor.EditValue.ToString().Length - lTextEditInstance.SelectionStart)
                                                        lTextEditInstance.SelectionStart = currentStart + System.Windows.Forms.Clipboard.GetData(DataFormats.Text.ToString()).ToString().Trim().Length
                                                        lTextEditInstance.SelectionLength = 0
                                                    Else

                                                        If Not e Is Nothing Then
                                                            e.SuppressKeyPress = True
                                                        End If
                                                    End If
                                                Else

                                                    If Not System.Windows.Forms.Clipboard.GetData(DataFormats.Text.ToString()) Is Nothing Then
                                                        lSelectStart = lTextEditInstance.SelectionStart

                                                        ' Replace the highlighted span: e.g. "abcdef",
                                                        ' SelectionStart 2, SelectionLength 3 and clipboard
                                                        ' " XY " give "ab" + "XY" + "f" = "abXYf", with the
                                                        ' caret at 4.
                                                        MainView.ActiveEditor.EditValue = MainView.ActiveEditor.EditValue.ToString().Substring(0, lTextEditInstance.SelectionStart) + System.Windows.Forms.Clipboard.GetData(DataFormats.Text.ToString()).ToString().Trim() + MainView.ActiveEditor.EditValue.ToString().Substring(lTextEditInstance.SelectionStart + lTextEditInstance.SelectionLength, MainView.ActiveEditor.EditValue.ToString().Length - lTextEditInstance.SelectionStart - lTextEditInstance.SelectionLength)
                                                        lTextEditInstance.SelectionStart = lSelectStart + System.Windows.Forms.Clipboard.GetData(DataFormats.Text.ToString()).ToString().Trim().Length
                                                        lTextEditInstance.SelectionLength = 0
                                                    Else

                                                        If Not e Is Nothing Then
                                                            e.SuppressKeyPress = True
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If

                    ElseIf view.FocusedRowHandle = DevExpress.XtraGrid.GridControl.NewItemRowHandle Then
                        ' A focused new-item row in cell mode appends the clipboard rows as new
                        ' records when the data object allows new rows; otherwise nothing is
                        ' pasted.
                        If lDataObject.AllowNew Then
                            PasteAppend()
                        End If

                    ElseIf lDataObject.AllowUpdate Then
                        ' PASTE PROCEDURE FOR CELL SELECT
                        Dim PasteList As List(Of Object()) = ClipboardData.GetXmlSpreadsheet

                        If Not PasteList Is Nothing Then
                            ' Index of the next clipboard row in PasteList; it advances once per
                            ' processed selected row.
                            Dim lSelectedEntireColumns As Integer = 0
                            Dim lCurrentIndex As Integer = 0

                            'Load text to multiple rows
                            If view.GetSelectedRows.Length = PasteList.Count Then
                                ' Clipboard row n goes to the n-th selected row, so a 3-row
                                ' selection takes a 3-row clipboard one to one.
                                For Each lRowIndex As Integer In view.GetSelectedRows
                                    Dim CellsValue_List() As Object = PasteList(lSelectedEntireColumns)

                                    If view.OptionsSelection.MultiSelectMode = GridMultiSelectMode.RowSelect Then
                                        ' In RowSelect mode a clipboard row may not have more
                                        ' values than the view has columns, hidden ones included;
                                        ' values are then written left to right into the visible
                                        ' columns.
                                        If view.Columns.Count >= CellsValue_List.Length Then
                                            lCurrentIndex = 0

                                            For Each RowColumn As Object In view.VisibleColumns  ' Ignore any visible position in all group rows
                                                ' Non-editable columns still use up a clipboard
                                                ' value, because the index advances for each visible
                                                ' column: values a, b, c over columns A (editable),
                                                ' B (read-only), C (editable) put a into A and c
                                                ' into C.
                                                If RowColumn.OptionsColumn.AllowEdit Then
                                                    ' Overwrite data only if AllowEdit is True
                                                    If (CellsValue_List(lCurrentIndex) IsNot Nothing AndAlso Not IsDBNull(CellsValue_List(lCurrentIndex)) AndAlso Not String.IsNullOrEmpty(CellsValue_List(lCurrentIndex))) Then
                                                        ' Nothing, DBNull and empty strings clear the cell
                                                        ' instead of writing a value.
                                                        view.SetRowCellValue(lRowIndex, RowColumn, CellsValue_List(lCurrentIndex))
                                                    Else
                                                        view.SetRowCellValue(lRowIndex, RowColumn, Nothing)
                                                    End If
                                                End If

                                                lCurrentIndex += 1

                                                ' Stops once the clipboard row is used up, so a
                                                ' shorter row leaves the remaining columns
                                                ' untouched; with fewer visible columns than values,
                                                ' the extra values are left unused.
                                                If lCurrentIndex = CellsValue_List.Length Then
                                                    Exit For
                                                End If
                                            Next

                                        Else
                                            ' A row wider than the column count stops the paste:
                                            ' the message is shown, the current row's edit is
                                            ' cancelled and no further rows are processed; rows
                                            ' handled earlier are not revisited.
                                            Windows.Forms.MessageBox.Show("Number of pasted columns does not match selected columns")

                                            view.CancelUpdateCurrentRow()

                                            If Not e Is Nothing Then
                                                e.SuppressKeyPress = True
                                            End If

                                            Exit For
                                        End If
                                    Else
                                        'MultiSelect = True and GridMultiSelectMode = CellSelect
                                        If view.GetSelectedCells(lRowIndex).Length >= CellsValue_List.Length Then
                                            ' In CellSelect mode a row must have at least as many
                                            ' selected cells as clipboard values; values go into
                                            ' the selected cells left to right and surplus cells
                                            ' are skipped by the index test.
                                            lCurrentIndex = 0

                                            For Each RowColumn As Object In view.GetSelectedCells(lRowIndex)

                                                ' As in RowSelect, a non-editable selected cell
                                                ' still uses up its clipboard value.
                                                If RowColumn.OptionsColumn.AllowEdit AndAlso lCurrentIndex < CellsValue_List.Length Then
                                                    If CellsValue_List(lCurrentIndex) Is Nothing Then
                                                        view.SetRowCellValue(lRowIndex, RowColumn, Nothing)

                                                    Else
                                                        If Not IsDBNull(CellsValue_List(lCurrentIndex)) Then
                                                            ' An empty string clears the cell, the same as
                                                            ' Nothing or DBNull.
                                                            If String.IsNullOrEmpty(CType(CellsValue_List(lCurrentIndex), String)) Then
                                                                view.SetRowCellValue(lRowIndex, RowColumn, Nothing)
                                                            Else
                                                                view.SetRowCellValue(lRowIndex, RowColumn, CellsValue_List(lCurrentIndex))
                                                            End If
                                                        Else
                                                            view.SetRowCellValue(lRowIndex, RowColumn, Nothing)
                                                        End If
                                                    End If
                                                End If

                                                lCurrentIndex += 1
                                            Next

                                        Else
                                            Windows.Forms.MessageBox.Show("Number of pasted columns does not match selected columns")

                                            view.CancelUpdateCurrentRow()

                                            If Not e Is Nothing Then
                                                e.SuppressKeyPress = True
                                            End If

                                            Exit For
                                        End If
                                    End If

                                    lSelectedEntireColumns += 1

                                Next
                                'when no multiselected cells paste from selected startpoint.
                            Else
                                ' When selected rows and clipboard rows differ in count, the
                                ' smaller count is pasted after the user confirms: e.g. 5 selected
                                ' rows and 2 clipboard rows paste into the first two selected
                                ' handles.
                                Dim lSelectedRowsCount As Integer = 0

                                If view.GetSelectedRows.Length > PasteList.Count Then
                                    lSelectedRowsCount = PasteList.Count
                                Else
                                    lSelectedRowsCount = view.GetSelectedRows.Length
                                End If

                                If Not e Is Nothing Then
                                    e.SuppressKeyPress = True
                                End If

                                If DevExpress.XtraEditors.XtraMessageBox.Show("Numbers of pasted rows does not match selected rows. Only " & lSelectedRowsCount.ToString() & " row(s) will be pasted. Do you want to continue?", "Confirm", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                    For lRowIndex As Integer = 0 To lSelectedRowsCount - 1

                                        ' The same per-row rules as the equal-count branch apply;
                                        ' the row handle is taken by position from the current
                                        ' selection.
                                        Dim lCurrentRowHandle As Integer = view.GetSelectedRows(lRowIndex)

                                        Dim CellsValue_List() As Object = PasteList(lSelectedEntireColumns)

                                        If view.OptionsSelection.MultiSelectMode = GridMultiSelectMode.RowSelect Then
                                            If view.Columns.Count >= CellsValue_List.Length Then
                                                lCurrentIndex = 0

                                                For Each RowColumn As Object In view.VisibleColumns  ' Ignore any visible position in all group rows
                                                    If RowColumn.OptionsColumn.AllowEdit Then
                                                        ' Overwrite data only if AllowEdit is True
                                                        If (CellsValue_List(lCurrentIndex) IsNot Nothing AndAlso Not IsDBNull(CellsValue_List(lCurrentIndex)) AndAlso Not String.IsNullOrEmpty(CellsValue_List(lCurrentIndex))) Then
                                                            view.SetRowCellValue(lCurrentRowHandle, RowColumn, CellsValue_List(lCurrentIndex))
                                                        Else
                                                            view.SetRowCellValue(lCurrentRowHandle, RowColumn, Nothing)
                                                        End If
                                                    End If

                                                    lCurrentIndex += 1

                                                    If lCurrentIndex = CellsValue_List.Length Then
                                                        Exit For
                                                    End If
                                                Next

                                            Else
                                                Windows.Forms.MessageBox.Show("Number of pasted columns does not match selected columns")

                                                view.CancelUpdateCurrentRow()

                                                If Not e Is Nothing Then
                                                    e.SuppressKeyPress = True
                                                End If

                                                Exit For
                                            End If
                                        Else

                                            If view.GetSelectedCells(lCurrentRowHandle).Length >= CellsValue_List.Length Then
                                                lCurrentIndex = 0

                                                For Each RowColumn As Object In view.GetSelectedCells(lCurrentRowHandle)

                                                    If RowColumn.OptionsColumn.AllowEdit AndAlso lCurrentIndex < CellsValue_List.Length Then
                                                        If CellsValue_List(lCurrentIndex) Is Nothing Then
                                                            view.SetRowCellValue(lCurrentRowHandle, RowColumn, Nothing)

                                                        Else
                                                            If Not IsDBNull(CellsValue_List(lCurrentIndex)) Then
                                                                If String.IsNullOrEmpty(CType(CellsValue_List(lCurrentIndex), String)) Then
                                                                    view.SetRowCellValue(lCurrentRowHandle, RowColumn, Nothing)
                                                                Else
                                                                    view.SetRowCellValue(lCurrentRowHandle, RowColumn, CellsValue_List(lCurrentIndex))
                                                                End If
                                                            Else
                                                                view.SetRowCellValue(lCurrentRowHandle, RowColumn, Nothing)
                                                            End If
                                                        End If
                                                    End If

                                                    lCurrentIndex += 1
                                                Next

                                            Else
                                                Windows.Forms.MessageBox.Show("Number of pasted columns does not match selected columns")

                                                view.CancelUpdateCurrentRow()

                                                If Not e Is Nothing Then
                                                    e.SuppressKeyPress = True
                                                End If

                                                Exit For
                                            End If
                                        End If

                                        lSelectedEntireColumns += 1
                                    Next
                                Else
                                    ' Answering No cancels the current row's edit and pastes
                                    ' nothing.
                                    view.CancelUpdateCurrentRow()

                                    If Not e Is Nothing Then
                                        e.SuppressKeyPress = True
                                    End If
                                End If
                            End If
                        Else
                            ' Reached when ClipboardData.GetXmlSpreadsheet returns Nothing.
                            System.Windows.Forms.MessageBox.Show("There is no data to paste")

                            view.CancelUpdateCurrentRow()

                            If Not e Is Nothing Then
                                e.SuppressKeyPress = True
                            End If
                        End If
                    End If
                End If

            ElseIf view.FocusedRowHandle = DevExpress.XtraGrid.GridControl.AutoFilterRowHandle Then
                ' A non-editable view still accepts pasted text, trimmed, into the auto-filter
                ' row's open editor.
                If (System.Windows.Forms.Clipboard.GetData(DataFormats.Text.ToString()) IsNot Nothing) Then
                    If MainView.ActiveEditor IsNot Nothing Then
                        MainView.ActiveEditor.EditValue = System.Windows.Forms.Clipboard.GetData(DataFormats.Text.ToString()).ToString().Trim()
                    End If
                Else

                    System.Windows.Forms.MessageBox.Show("There is no data to paste")

                    If Not e Is Nothing Then
                        e.SuppressKeyPress = True
                    End If
                End If
            End If

            ' The key press is suppressed on every path, including those that pasted nothing.
            If Not e Is Nothing Then
                e.SuppressKeyPress = True
            End If

            RaiseEvent afOnAfterPaste()
        End Sub

        ''' <summary>
        ''' Appends the clipboard's spreadsheet rows as new records. It builds a DataTable whose
        ''' columns are named after the visible columns, fills one DataRow per clipboard row, adds
        ''' master link values and a new Guid PrimKey, and drops columns the grid does not allow
        ''' editing. Two or more rows go to afAccessLayer.BulkCopy and the result is merged into the
        ''' bound table; one row is entered through AddNewRow. Returns False only from the final
        ''' Catch, True on every other return.
        ''' </summary>
        Private Function PasteAppend()
            Dim lDataObject As afDataObject = DataSource
            Dim view As Object = MainView
            Dim RowIndex As Integer = 0

            ' Not editable, or AllowNew off: returns True without reading the clipboard.
            If view.OptionsBehavior.Editable = False OrElse Not lDataObject.AllowNew Then
                Return True
            End If

            Dim PasteList As List(Of Object()) = ClipboardData.GetXmlSpreadsheet

            If Not PasteList Is Nothing Then
                Dim PasteTable As New DataTable
                Dim i As Integer = 0
                Dim iMax As Integer = 0
                Dim iMaxIndex As Integer = 0
                Dim listIndices As New List(Of Integer)

                'Find the row with most elements and copy column names to new table 
                For Each lCellText As Object In PasteList
                    ' The widest clipboard row sets how many table columns are made: e.g. rows of
                    ' 3, 5 and 4 values give iMaxIndex 1 and five candidate columns.
                    If lCellText.Length > iMax Then
                        iMax = lCellText.Length
                        iMaxIndex = i
                    End If
                    i += 1
                Next


                Dim newlistIndices As Integer = 0 'starting point with zero.

                For index As Integer = 0 To PasteList(iMaxIndex).Length - 1

                    ' Table column i takes the FieldName of the i-th visible column; positions
                    ' past the last visible column get no table column.
                    If index < view.VisibleColumns.Count Then
                        If PasteTable.Columns.Contains(view.VisibleColumns(index).FieldName) = False Then
                            PasteTable.Columns.Add(view.VisibleColumns(index).FieldName, view.VisibleColumns(index).ColumnType)
                        Else
                            ' A FieldName already in the table, when two visible columns share a
                            ' field, gets a column named after its position, e.g. "3"; listIndices
                            ' records it so it is removed after filling.
                            PasteTable.Columns.Add(CStr(newlistIndices), view.VisibleColumns(index).ColumnType)
                            listIndices.Add(newlistIndices)
                        End If
                    End If

                    newlistIndices = newlistIndices + 1
                Next

                Dim Ds As afDataObject = DataSource

                ' Fill table with data (including only columns with data)

                If PasteList.Count > 0 _
                   AndAlso PasteList(0).Length > PasteTable.Columns.Count Then
                    ' Only the first row is checked; since the table has as many columns as the
                    ' widest row up to the visible column count, this triggers when the first row
                    ' is wider than the visible columns, e.g. 7 values over 6 visible columns.
                    Windows.Forms.MessageBox.Show("Too many columns are beeing pasted")

                    view.CancelUpdateCurrentRow()

                    Return True
                End If

                For Each CellsValue As Object In PasteList ' Contains one row with all data
                    Dim CellsValue_List() As Object = CType(CellsValue, Object())
                    Dim PasteRow As DataRow = PasteTable.NewRow
                    Dim j As Integer = 0


                    'first case is added for grids without columns
                    For Each column As DataColumn In PasteTable.Columns

                        ' A table column whose name is not a column of Views(0), such as a
                        ' position-named placeholder, is set to DBNull and skipped.
                        If (TypeOf Views(0) Is afGridView AndAlso DirectCast(Views(0), afGridView).Columns(column.ColumnName) Is Nothing) _
                           OrElse (TypeOf Views(0) Is afBandedGridView AndAlso DirectCast(Views(0), afBandedGridView).Columns(column.ColumnName) Is Nothing) Then
                            PasteRow(column.ColumnName) = DBNull.Value

                            Continue For
                        End If

                        ' Only columns currently shown receive values; others keep the new
                        ' DataRow's default, DBNull.
                        If (TypeOf Views(0) Is afGridView AndAlso DirectCast(Views(0), afGridView).Columns(column.ColumnName).VisibleIndex > -1) OrElse _
                           (TypeOf Views(0) Is afBandedGridView AndAlso DirectCast(Views(0), afBandedGridView).Columns(column.ColumnName).VisibleIndex > -1) Then

                            ' The clipboard cell is picked by the column's VisibleIndex; because
                            ' table columns were created in VisibleColumns order, that matches its
                            ' place in the row, while j counts filled columns and stops filling
                            ' once the row's values run out.
                            If CellsValue_List.Length > j Then
                                If Not String.IsNullOrEmpty(CellsValue_List(CInt(CType(Views(0), Object).Columns(column.ColumnName).VisibleIndex)).ToString()) Then
                                    ' Boolean columns get the clipboard value through CInt, so "1"
                                    ' or "0" convert; a value CInt cannot convert leaves DBNull.
                                    If CType(CType(Views(0), Object).Columns(column.ColumnName).ColumnType, Type).Equals(GetType(Boolean)) Then
                                        Try
                                            PasteRow(column.ColumnName) = CInt(CellsValue_List(CInt(CType(Views(0), Object).Columns(column.ColumnName).VisibleIndex)))
                                        Catch ex As Exception
                                            PasteRow(column.ColumnName) = DBNull.Value
                                        End Try
                                    Else
                                        PasteRow(column.ColumnName) = CellsValue_List(CInt(CType(Views(0), Object).Columns(column.ColumnName).VisibleIndex))
                                    End If
                                Else
                                    PasteRow(column.ColumnName) = DBNull.Value
                                End If

                                j += 1
                            End If
                        End If

                    Next

                    PasteTable.Rows.Add(PasteRow)

                Next

                ' Placeholder columns are dropped now that every row is filled, leaving one table
                ' column per distinct field.
                For Each listIndice As Integer In listIndices
                    PasteTable.Columns.Remove(CStr(listIndice))
                Next

                For i = 0 To PasteTable.Rows.Count - 1
                    ' Setting Link values before AddNew (ELIMINATE IDENTITY CONTRIBUTION ON LINKFIELDS MASTERDATASOURCES)
                    If Not Ds.LinkFields Is Nothing Then
                        For Each link As Data.Utils.MasterChild In Ds.LinkFields
                            ' A link is skipped only when this object's table lacks the child
                            ' column and the master's table lacks the master column.
                            If DirectCast(DataSource, afDataObject).DataSource.Columns(link.Child) Is Nothing Then
                                If Ds.MasterDataSource.DataSource.Columns(link.Master) Is Nothing Then
                                    Continue For
                                End If
                            End If

                            ' A missing child column is added with the child table's type, or with
                            ' the master column's type when the child table lacks it.
                            If (PasteTable.Columns(link.Child) Is Nothing) Then

                                If DirectCast(DataSource, afDataObject).DataSource.Columns(link.Child) Is Nothing Then
                                    PasteTable.Columns.Add(link.Child, Ds.MasterDataSource.DataSource.Columns(link.Master).DataType)
                                Else
                                    PasteTable.Columns.Add(link.Child, DirectCast(DataSource, afDataObject).DataSource.Columns(link.Child).DataType)
                                End If
                            End If
                            ' Every pasted row takes the value from the master's current row, e.g.
                            ' all rows pasted into a detail grid get the key of the focused master
                            ' record.
                            PasteTable.Rows(i).Item(link.Child) = CType(Ds.MasterDataSource.Current, DataRowView).Item(link.Master)
                        Next
                    End If

                    ' PrimKey is added on the first row's pass; later rows reuse the column.
                    If Not PasteTable.Columns.Contains("PrimKey") Then
                        PasteTable.Columns.Add("PrimKey", GetType(Guid)) ' Works only for tables with guid primary key (integer ids should be overloaded)
                    End If

                    ' Each row gets its own new Guid, overwriting any PrimKey value that came from
                    ' the clipboard.
                    PasteTable.Rows(i)("PrimKey") = Guid.NewGuid
                Next

                Try
                    ' Remove read only fields and data in no allow edit columns except link fields
                    Dim readOnlyFields As New Collection

                    ' A column is dropped when its grid column is read-only or not editable, or
                    ' when no visible grid column has its name and it is neither a link child nor
                    ' PrimKey (compared ignoring case).
                    For Each column As DataColumn In PasteTable.Columns

                        ' GetEditableColumnByFieldName prefers an editable visible column when
                        ' several share a field, so the field stays if any of them is editable.
                        Dim colView As GridColumn = DirectCast(GetEditableColumnByFieldName(column.ColumnName), GridColumn)

                        If Not colView Is Nothing Then
                            If colView.ReadOnly Or Not colView.OptionsColumn.AllowEdit Then

                                ' Columns are collected first and removed after the loop, because
                                ' removing from PasteTable.Columns while enumerating it would
                                ' break the For Each.
                                readOnlyFields.Add(column, Nothing, Nothing, Nothing)
                            End If

                        ElseIf Not CheckIfItemInLinkFields(column.ColumnName) And StrComp(column.ColumnName.ToLowerInvariant, "primkey") <> 0 Then

                            readOnlyFields.Add(column, Nothing, Nothing, Nothing)
                        End If

                    Next

                    For Each field As DataColumn In readOnlyFields
                        PasteTable.Columns.Remove(field)
                    Next

                    ' Two or more rows go through BulkCopy into the record source's UniqueTable; a
                    ' single row is entered through the grid's own new-row path instead.
                    If PasteTable.Rows.Count > 1 Then
                        ' NEW ROW PASTE PROCEDURE

                        ' The focused row's pending edit is saved first; AcceptChanges below would
                        ' mark it unchanged without saving it.
                        view.UpdateCurrentRow()

                        ' loadedData, the table returned by BulkCopy, is what gets merged into the
                        ' bound table below.
                        Dim RecSource As afRecordSource = New afRecordSource(Ds.RecordSource)
                        Dim loadedData As DataTable = afAccessLayer.BulkCopy(PasteTable, RecSource.UniqueTable, RecSource)

                        ' IgnoreChanges and DisableAutoLoad stay raised and the view's data
                        ' updates are held while the bound table is merged; they are lowered after
                        ' EndDataUpdate. An exception in between goes to the Catch, which
                        ' refreshes the data source.
                        DirectCast(DataSource, afDataObject).IgnoreChanges = True
                        DirectCast(DataSource, afDataObject).DisableAutoLoad = True
                        view.BeginDataUpdate()

                        Dim addedRowsIndex As Integer = CType(DirectCast(DataSource, afDataObject).DataSource, DataTable).Rows.Count
                        ' The new focus is computed before the merge: e.g. 10 bound rows and 3
                        ' pasted rows give 13, and focus moves to handle 12.
                        Dim lrowHandle As Integer = CType(DirectCast(DataSource, afDataObject).DataSource, DataTable).Rows.Count + PasteTable.Rows.Count
                        RowIndex = lrowHandle

                        ' DataTable.Merge matches incoming rows to existing ones by primary key
                        ' when the table has one, otherwise adds them.
                        CType(DirectCast(DataSource, afDataObject).DataSource, DataTable).Merge(loadedData)
                        ' AcceptChanges marks the merged rows as unchanged, so they are not
                        ' treated as pending inserts after BulkCopy has already stored them.
                        CType(DirectCast(DataSource, afDataObject).DataSource, DataTable).AcceptChanges()

                        view.EndDataUpdate()
                        DirectCast(DataSource, afDataObject).IgnoreChanges = False
                        DirectCast(DataSource, afDataObject).DisableAutoLoad = False

                        If TypeOf view Is afGridView Then
                            DirectCast(view, afGridView).FocusedRowHandle = RowIndex - 1

                        ElseIf TypeOf view Is afBandedGridView Then
                            DirectCast(view, afBandedGridView).FocusedRowHandle = RowIndex - 1

                        End If

                    Else
                        ' Single row new entry paste procedure
                        If PasteList.Count > 0 AndAlso PasteList(0).Length > view.Columns.Count Then
                            ' A single row may not have more values than the view has columns,
                            ' hidden ones included.
                            Windows.Forms.MessageBox.Show("Too many columns are included in the pasting procedure")

                            view.CancelUpdateCurrentRow()

                            Return True

                        Else

                            Dim lRowHandle As Integer = 0

                            ' AddNewRow focuses the new row, so FocusedRowHandle then gives its
                            ' handle.
                            view.AddNewRow()

                            lRowHandle = view.FocusedRowHandle

                            Dim lColumnIndex As Integer = 0
                            Dim CellsValue_List() As Object = PasteList(0)

                            ' copy the list to the columns
                            For lColumnIndex = 0 To PasteTable.Columns.Count - 1

                                ' Per table column: a non-empty, non-Guid value is written
                                ' (DateTime as its string form), a Guid column always gets its
                                ' value, which is the new PrimKey, and anything empty or DBNull is
                                ' written as Nothing.
                                If Not IsDBNull(PasteTable.Rows(0).Item(lColumnIndex)) _
                                   AndAlso Not String.Equals(PasteTable.Columns(lColumnIndex).DataType.ToString(), "System.Guid", System.StringComparison.InvariantCultureIgnoreCase) _
                                   AndAlso Not String.IsNullOrEmpty(PasteTable.Rows(0).Item(lColumnIndex)) Then

                                    If String.Equals(PasteTable.Columns(lColumnIndex).DataType.ToString(), "System.DateTime", System.StringComparison.InvariantCultureIgnoreCase) Then
                                        view.SetRowCellValue(lRowHandle, PasteTable.Columns(lColumnIndex).ColumnName, PasteTable.Rows(0).Item(lColumnIndex).ToString())
                                    Else
                                        'case number
                                        view.SetRowCellValue(lRowHandle, PasteTable.Columns(lColumnIndex).ColumnName, PasteTable.Rows(0).Item(lColumnIndex))
                                    End If

                                ElseIf String.Equals(PasteTable.Columns(lColumnIndex).DataType.ToString(), "System.Guid", System.StringComparison.InvariantCultureIgnoreCase) Then
                                    view.SetRowCellValue(lRowHandle, PasteTable.Columns(lColumnIndex).ColumnName, PasteTable.Rows(0).Item(lColumnIndex))

                                Else
                                    view.SetRowCellValue(lRowHandle, PasteTable.Columns(lColumnIndex).ColumnName, Nothing)
                                End If

                            Next
                        End If
                    End If
                Catch ex As Exception
                    ' On failure the data object is refreshed, the exception goes to
                    ' CR3.HandleException and False is returned.
                    DirectCast(DataSource, afDataObject).RefreshDataSource()
                    CR3.HandleException(ex)
                    Return False
                End Try
            Else
                ' No spreadsheet data: message, cancel the current row's edit, then return True.
                Windows.Forms.MessageBox.Show("There is no data to paste")

                view.CancelUpdateCurrentRow()
            End If

            Return True

        End Function

        ''' <summary>
        ''' True when pFieldName equals the Child of any LinkFields entry; False when there are no
        ''' link fields.
        ''' </summary>
        Private Function CheckIfItemInLinkFields(ByVal pFieldName As String)

            If DirectCast(DataSource, afDataObject).LinkFields IsNot Nothing Then
                For Each link As Data.Utils.MasterChild In DirectCast(DataSource, afDataObject).LinkFields
                    If link.Child = pFieldName Then
                        Return True
                    End If
                Next
            End If

            Return False
        End Function

        ''' <summary>
        ''' Returns the first visible column of MainView whose FieldName matches pName exactly
        ''' (binary StrComp) and which is editable; failing that the last visible match, else
        ''' Nothing. E.g. two visible columns on one field, the first read-only, return the second.
        ''' </summary>
        Private Function GetEditableColumnByFieldName(ByVal pName As String)
            Dim lColumn As Object = Nothing

            For Each lCurrentColumn As Object In CType(MainView, Object).Columns
                If StrComp(CStr(lCurrentColumn.FieldName), pName) = 0 And lCurrentColumn.Visible Then
                    lColumn = lCurrentColumn

                    If Not lCurrentColumn.ReadOnly And lCurrentColumn.OptionsColumn.AllowEdit Then
                        Return lCurrentColumn
                    End If
                End If
            Next

            Return lColumn
        End Function

        'Copy from excel with xmlspreadsheet format
        Private Function IsRowPaste() As Object
            ' True only when the clipboard spreadsheet has more than one row; Nothing or a single
            ' row gives False.
            Dim lList As List(Of Object()) = ClipboardData.GetXmlSpreadsheet

            If lList Is Nothing Then
                Return False

            ElseIf lList.Count > 1 Then
                Return True
            End If

            Return False
        End Function

        ''' <summary>
        ''' True when the view has visible columns and the clipboard holds exactly one spreadsheet
        ''' row with one value per visible column, e.g. 6 columns and one 6-value row; two rows or 5
        ''' values give False.
        ''' </summary>
        Private Function IsEntireRowPaste() As Boolean
            If Not MainView Is Nothing Then
                Dim view As Object = MainView

                If (view.VisibleColumns IsNot Nothing AndAlso view.VisibleColumns.Count > 0) Then
                    Dim lList As List(Of Object()) = ClipboardData.GetXmlSpreadsheet

                    If Not lList Is Nothing AndAlso lList.Count = 1 Then
                        If view.VisibleColumns.Count = lList(0).Length Then
                            Return True
                        Else
                            Return False
                        End If
                    End If
                End If
            End If

            Return False
        End Function

#End Region

#Region " NavButtons "

        ''' <summary>
        ''' Last MouseDown position in grid coordinates; Delete hit-tests it to tell a click on a
        ''' cell from a click on the row indicator.
        ''' </summary>
        Private gClickLocation As Point = New Point

        ''' <summary>
        ''' Closes the popup menu when the grid loses focus; reading afGridPopupMenu creates the
        ''' menu if needed, so the test always passes.
        ''' </summary>
        Private Sub afGridView_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
            If Not afGridPopupMenu Is Nothing Then
                afGridPopupMenu.HidePopup()
            End If
        End Sub

        ''' <summary>
        ''' At run time only, loads the saved layout of the default view and then builds the popup
        ''' menu, for afGridView and the banded view alike; other view types get neither.
        ''' </summary>
        Private Sub afGrid_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            If Me.DesignMode Then Return

            If TypeOf Me.DefaultView Is afGridView Then
                CType(Me.DefaultView, afGridView).LoadLayout()
                InitializeAfPopupContainer()  'needed for default.Ini
            ElseIf TypeOf Me.DefaultView Is afBandedGridView Then
                CType(Me.DefaultView, afBandedGridView).LoadLayout()
                InitializeAfPopupContainer()  'needed for default.Ini
            End If

        End Sub

        ''' <summary>
        ''' Builds the grid's right-click menu on the resolved BarManager. Ten images are appended
        ''' to the manager's image store (an ImageList, a DevExpress ImageCollection, or a new
        ''' ImageList when it has none), and buttons refer to them by offsets from the count before
        ''' appending. The manager then becomes the grid's MenuManager; any exception is swallowed,
        ''' leaving the menu as far as it was built.
        ''' </summary>
        Sub InitializeAfPopupContainer()
            If Me.DesignMode Then Return
            Try
                afGridBarManager.MaxItemId = 1

                Dim lCount As Integer
                Dim GridView As GridView = MainView

                gImageList = New ImageList()

                lCount = 0
                If TypeOf Me.afGridBarManager.Images Is ImageList Then

                    ' lCount is the image count before the additions, so lCount + k is the k-th
                    ' image added here; e.g. a list already holding 20 images puts the
                    ' sort-ascending image at 21.
                    lCount = DirectCast(Me.afGridBarManager.Images, ImageList).Images.Count
                    DirectCast(Me.afGridBarManager.Images, ImageList).Images.Add(CStr(lCount), My.Resources._0110)
                    DirectCast(Me.afGridBarManager.Images, ImageList).Images.Add(CStr(lCount + 1), My.Resources._0067)
                    DirectCast(Me.afGridBarManager.Images, ImageList).Images.Add(CStr(lCount + 2), My.Resources._0068)
                    DirectCast(Me.afGridBarManager.Images, ImageList).Images.Add(CStr(lCount + 3), My.Resources._0381)
                    DirectCast(Me.afGridBarManager.Images, ImageList).Images.Add(CStr(lCount + 4), My.Resources._1162)
                    DirectCast(Me.afGridBarManager.Images, ImageList).Images.Add(CStr(lCount + 5), My.Resources._0630)
                    DirectCast(Me.afGridBarManager.Images, ImageList).Images.Add(CStr(lCount + 6), My.Resources._1227)
                    DirectCast(Me.afGridBarManager.Images, ImageList).Images.Add(CStr(lCount + 7), My.Resources._0072)
                    DirectCast(Me.afGridBarManager.Images, ImageList).Images.Add(CStr(lCount + 8), My.Resources._1735)
                    DirectCast(Me.afGridBarManager.Images, ImageList).Images.Add(CStr(lCount + 9), My.Resources._0461)

                ElseIf TypeOf Me.afGridBarManager.Images Is DevExpress.Utils.ImageCollection Then

                    lCount = DirectCast(Me.afGridBarManager.Images, DevExpress.Utils.ImageCollection).Images.Count
                    DirectCast(Me.afGridBarManager.Images, DevExpress.Utils.ImageCollection).Images.Add(My.Resources._0110.ToBitmap)
                    DirectCast(Me.afGridBarManager.Images, DevExpress.Utils.ImageCollection).Images.Add(My.Resources._0067.ToBitmap)
                    DirectCast(Me.afGridBarManager.Images, DevExpress.Utils.ImageCollection).Images.Add(My.Resources._0068.ToBitmap)
                    DirectCast(Me.afGridBarManager.Images, DevExpress.Utils.ImageCollection).Images.Add(My.Resources._0381.ToBitmap)
                    DirectCast(Me.afGridBarManager.Images, DevExpress.Utils.ImageCollection).Images.Add(My.Resources._1162.ToBitmap)
                    DirectCast(Me.afGridBarManager.Images, DevExpress.Utils.ImageCollection).Images.Add(My.Resources._0630.ToBitmap)
                    DirectCast(Me.afGridBarManager.Images, DevExpress.Utils.ImageCollection).Images.Add(My.Resources._1227.ToBitmap)
                    DirectCast(Me.afGridBarManager.Images, DevExpress.Utils.ImageCollection).Images.Add(My.Resources._0072.ToBitmap)
                    DirectCast(Me.afGridBarManager.Images, DevExpress.Utils.ImageCollection).Images.Add(My.Resources._1735.ToBitmap)
                    DirectCast(Me.afGridBarManager.Images, DevExpress.Utils.ImageCollection).Images.Add(My.Resources._0461.ToBitmap)

                ElseIf Me.afGridBarManager.Images Is Nothing Then

                    ' With no image store, lCount stays 0 and this new ImageList becomes the
                    ' manager's Images.
                    gImageList.Images.Add(CStr(0), My.Resources._0110)
                    gImageList.Images.Add(CStr(1), My.Resources._0067)
                    gImageList.Images.Add(CStr(2), My.Resources._0068)
                    gImageList.Images.Add(CStr(3), My.Resources._0381)
                    gImageList.Images.Add(CStr(4), My.Resources._1162)
                    gImageList.Images.Add(CStr(5), My.Resources._0630)
                    gImageList.Images.Add(CStr(6), My.Resources._1227)
                    gImageList.Images.Add(CStr(7), My.Resources._0072)
                    gImageList.Images.Add(CStr(8), My.Resources._1735)
                    gImageList.Images.Add(CStr(9), My.Resources._0461)

                    Me.afGridBarManager.Images = gImageList
                End If


                Me.afGridBarManager.HideToolBarsPopup()
                Me.afGridPopupMenu.Manager = Me.afGridBarManager

                ' The menu's name includes the grid's Name, so it differs per grid on the same
                ' form.
                Me.afGridPopupMenu.Name = "afGridPopupMenu_" & Me.Name

                'all
                Me.afGridPopupMenu.AddItem(CreateBarButtonItem(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_PopUpMenu_FilterBySelection), _
                                                               BarButtonIds.FilterBySelection.ToString & Me.Name, DevExpress.XtraBars.BarItemVisibility.Always, lCount + 6))
                ' Buttons created without an image index get no image.
                Me.afGridPopupMenu.AddItem(CreateBarButtonItem(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_PopUpMenu_FilterExcludingSelection), _
                                                               BarButtonIds.FilterExcludingSelection.ToString & Me.Name, DevExpress.XtraBars.BarItemVisibility.Always))
                Me.afGridPopupMenu.AddItem(CreateBarButtonItem(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_PopUpMenu_RemoveFilter), _
                                                               BarButtonIds.RemoveFilter.ToString & Me.Name, DevExpress.XtraBars.BarItemVisibility.Always))
                Me.afGridPopupMenu.AddItem(CreateBarButtonItem(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_PopUpMenu_SortAscending), _
                                                               BarButtonIds.SortAscending.ToString & Me.Name, DevExpress.XtraBars.BarItemVisibility.Always, lCount + 1))
                Me.afGridPopupMenu.AddItem(CreateBarButtonItem(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_PopUpMenu_SortDescending), _
                                                               BarButtonIds.SortDescending.ToString & Me.Name, DevExpress.XtraBars.BarItemVisibility.Always, lCount + 2))
                'editable only
                If Me.Name <> "NavGrid" Then
                    ' Grids named "NavGrid" get only the filter, sort and information buttons; the
                    ' test is on the control's Name, not on IsNavGrid.
                    Me.afGridPopupMenu.AddItem(CreateBarButtonItem(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_PopUpMenu_Delete), _
                                                                   BarButtonIds.Delete.ToString & Me.Name, DevExpress.XtraBars.BarItemVisibility.Always, lCount + 9))
                    Me.afGridPopupMenu.AddItem(CreateBarButtonItem(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_PopUpMenu_Copy), _
                                                                   BarButtonIds.Copy.ToString & Me.Name, DevExpress.XtraBars.BarItemVisibility.Always, lCount + 3))
                    Me.afGridPopupMenu.AddItem(CreateBarButtonItem(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_PopUpMenu_Paste), _
                                                                   BarButtonIds.Paste.ToString & Me.Name, DevExpress.XtraBars.BarItemVisibility.Always, lCount + 4))
                    Me.afGridPopupMenu.AddItem(CreateBarButtonItem(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_PopUpMenu_PasteAppend), _
                                                                   BarButtonIds.PasteAppend.ToString & Me.Name, DevExpress.XtraBars.BarItemVisibility.Always, lCount + 7))

                    ' The two selection buttons are added as a pair with one hidden: in RowSelect
                    ' the block-selection button shows, otherwise the row-selection one;
                    ' BarButtonItemClick swaps their visibility when either is clicked.
                    If GridView.OptionsSelection.MultiSelectMode = GridMultiSelectMode.RowSelect Then
                        Me.afGridPopupMenu.AddItem(CreateBarButtonItem(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_PopUpMenu_EnableBlockSelection), _
                                                                       BarButtonIds.EnableBlockSelection.ToString & Me.Name, DevExpress.XtraBars.BarItemVisibility.Always))
                        Me.afGridPopupMenu.AddItem(CreateBarButtonItem(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_PopUpMenu_EnableRowSelection), _
                                                                       BarButtonIds.EnableRowSelection.ToString & Me.Name, DevExpress.XtraBars.BarItemVisibility.Never))
                        Me.afGridPopupMenu.AddItem(CreateBarButtonItem(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_ColumnMenu_SelectColumn), _
                                                                       BarButtonIds.ColumnSelect.ToString & Me.Name, DevExpress.XtraBars.BarItemVisibility.Always, lCount + 8))

                    Else

                        Me.afGridPopupMenu.AddItem(CreateBarButtonItem(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_PopUpMenu_EnableBlockSelection), _
                                                                       BarButtonIds.EnableBlockSelection.ToString & Me.Name, DevExpress.XtraBars.BarItemVisibility.Never))
                        Me.afGridPopupMenu.AddItem(CreateBarButtonItem(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_PopUpMenu_EnableRowSelection), _
                                                                       BarButtonIds.EnableRowSelection.ToString & Me.Name, DevExpress.XtraBars.BarItemVisibility.Always))

                        Me.afGridPopupMenu.AddItem(CreateBarButtonItem(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_ColumnMenu_SelectColumn), _
                                                                       BarButtonIds.ColumnSelect.ToString & Me.Name, DevExpress.XtraBars.BarItemVisibility.Always, lCount + 8))
                    End If
                End If

                If Me.Name <> "NavGrid" Then
                    If ShowFindAndReplace Then
                        Me.afGridPopupMenu.AddItem(CreateBarButtonItem(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_PopUpMenu_FindAndReplace), _
                                                                   BarButtonIds.Replace.ToString & Me.Name, DevExpress.XtraBars.BarItemVisibility.Always))
                    End If
                End If
                'all
                Me.afGridPopupMenu.AddItem(CreateBarButtonItem(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_Info), _
                                                                   BarButtonIds.Information.ToString & Me.Name, DevExpress.XtraBars.BarItemVisibility.Always))

                ' Once MenuManager is set, the afGridBarManager getter returns this manager on
                ' every later read.
                Me.MenuManager = Me.afGridBarManager

            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Creates a button owned by the resolved BarManager, names it for BarButtonItemClick's
        ''' lookup and wires its click; pImageIndex -1 means no image.
        ''' </summary>
        Private Function CreateBarButtonItem(ByVal pCaption As String, ByVal pName As String, ByVal pVisiblity As DevExpress.XtraBars.BarItemVisibility, Optional ByVal pImageIndex As Integer = -1)
            Dim BarButtonItem As New DevExpress.XtraBars.BarButtonItem(Me.afGridBarManager, pCaption)
            BarButtonItem.Name = pName
            If pImageIndex <> -1 Then
                BarButtonItem.ImageIndex = pImageIndex
            End If
            BarButtonItem.Visibility = pVisiblity
            AddHandler BarButtonItem.ItemClick, AddressOf BarButtonItemClick
            Return BarButtonItem
        End Function

        ''' <summary>
        ''' Runs the action named by the clicked button. Filter and sort buttons change the
        ''' afDataObject's RecordSource and reload it, rather than filtering or sorting only the
        ''' view. The block, row and column selection buttons switch the view's selection mode and
        ''' swap which selection button is visible.
        ''' </summary>
        Private Sub BarButtonItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
            ' MainView is taken as a GridView; the banded view derives from it.
            Dim GridView As GridView = MainView


            Select Case e.Item.Name
                Case BarButtonIds.EnableBlockSelection.ToString & Me.Name
                    GridView.OptionsSelection.MultiSelectMode = GridMultiSelectMode.CellSelect

                    GridView.OptionsBehavior.EditorShowMode = EditorShowMode.Default
                    ' sender is cast to the BarManager; the selection buttons are looked up in its
                    ' Items by name and their visibility swapped.
                    DirectCast(sender, DevExpress.XtraBars.BarManager).Items(e.Item.Name).Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    DirectCast(sender, DevExpress.XtraBars.BarManager).Items(BarButtonIds.EnableRowSelection.ToString & Me.Name).Visibility = DevExpress.XtraBars.BarItemVisibility.Always

                Case BarButtonIds.FilterBySelection.ToString & Me.Name
                    ' Requires a focused column; the term is built from the focused row's value in
                    ' that column.
                    Dim lColumnName As String = GridView.FocusedColumn.FieldName

                    ' The term is ANDed onto the record source's filter and the data object
                    ' reloaded: e.g. existing "Status = 'Open'" and a City cell of 'Paris' give
                    ' "(Status = 'Open') AND City= 'Paris'" before it passes through the
                    ' FilterControl.
                    DirectCast(Me.DataSource, afDataObject).RecordSource.FilterString = AppendFilter(BuildFilter(lColumnName, GridView.GetFocusedRowCellValue(lColumnName), False))

                    DirectCast(Me.DataSource, afDataObject).RefreshDataSource()

                Case BarButtonIds.FilterExcludingSelection.ToString & Me.Name
                    Dim lColumnName As String = GridView.FocusedColumn.FieldName
                    ' As filter by selection, but with <>, or IS NOT NULL for an empty cell.
                    DirectCast(Me.DataSource, afDataObject).RecordSource.FilterString = AppendFilter(BuildFilter(lColumnName, GridView.GetFocusedRowCellValue(lColumnName), True))
                    DirectCast(Me.DataSource, afDataObject).RefreshDataSource()

                Case BarButtonIds.PasteAppend.ToString & Me.Name
                    PasteAppend()


                Case BarButtonIds.Paste.ToString & Me.Name
                    ' Menu-driven paste and copy pass Nothing as the key arguments.
                    PasteFromClipboard(Nothing)

                Case BarButtonIds.Copy.ToString & Me.Name
                    PrepareCopyXML(Nothing)

                Case BarButtonIds.RemoveFilter.ToString & Me.Name
                    ' Clears both the record source's filter and the view's ActiveFilterString
                    ' after reloading.
                    DirectCast(Me.DataSource, afDataObject).RecordSource.FilterString = ""
                    DirectCast(Me.DataSource, afDataObject).RefreshDataSource()
                    CType(Me.Views(0), Object).ActiveFilterString = Nothing

                Case BarButtonIds.SortAscending.ToString & Me.Name
                    Dim lColumnName As String = GridView.FocusedColumn.FieldName

                    ' Sorting replaces any existing order with the focused column alone, then
                    ' reloads.
                    DirectCast(Me.DataSource, afDataObject).RecordSource.OrderByColumns.Clear()
                    DirectCast(Me.DataSource, afDataObject).RecordSource.OrderByColumns.Add(lColumnName, Braletix.Common.Data.Utils.eDescAsc.Asc)
                    DirectCast(Me.DataSource, afDataObject).RefreshDataSource()

                Case BarButtonIds.Delete.ToString & Me.Name
                    Delete()

                Case BarButtonIds.SortDescending.ToString & Me.Name
                    Dim lColumnName As String = GridView.FocusedColumn.FieldName

                    DirectCast(Me.DataSource, afDataObject).RecordSource.OrderByColumns.Clear()
                    DirectCast(Me.DataSource, afDataObject).RecordSource.OrderByColumns.Add(lColumnName, Braletix.Common.Data.Utils.eDescAsc.Desc)
                    DirectCast(Me.DataSource, afDataObject).RefreshDataSource()

                Case BarButtonIds.EnableRowSelection.ToString & Me.Name
                    GridView.OptionsSelection.MultiSelectMode = GridMultiSelectMode.RowSelect

                    GridView.OptionsBehavior.EditorShowMode = EditorShowMode.MouseDown

                    DirectCast(sender, DevExpress.XtraBars.BarManager).Items(e.Item.Name).Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    DirectCast(sender, DevExpress.XtraBars.BarManager).Items(BarButtonIds.EnableBlockSelection.ToString & Me.Name).Visibility = DevExpress.XtraBars.BarItemVisibility.Always

                Case BarButtonIds.Replace.ToString & Me.Name
                    Dim dlg As New afFindAndReplaceDlg(Me)
                    dlg.ShowDialog()

                Case BarButtonIds.ColumnSelect.ToString & Me.Name
                    ' Switches to cell selection and selects the focused column's cell in every
                    ' row, keeping cells already selected.
                    GridView.OptionsSelection.MultiSelectMode = GridMultiSelectMode.CellSelect

                    GridView.OptionsBehavior.EditorShowMode = EditorShowMode.Default

                    If TypeOf GridView Is afBandedGrid.afBandedGridView Then
                        SelectBandedGridCells(CType(GridView.FocusedColumn, afBandedGrid.afBandedGridColumn))
                    ElseIf TypeOf GridView Is afGridView Then
                        SelectCells(GridView, CType(GridView.FocusedColumn, afGridColumn))
                    End If

                    ' Afterwards the row-selection button shows and block selection is hidden, the
                    ' same as after choosing block selection.
                    DirectCast(sender, DevExpress.XtraBars.BarManager).Items(BarButtonIds.EnableBlockSelection.ToString & Me.Name).Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    DirectCast(sender, DevExpress.XtraBars.BarManager).Items(BarButtonIds.EnableRowSelection.ToString & Me.Name).Visibility = DevExpress.XtraBars.BarItemVisibility.Always

                Case BarButtonIds.Information.ToString & Me.Name

                    ' Information opens SystemInfoDlg only when there is a current row and a
                    ' UniqueTable; on a network-deployed application with an activation URI, an
                    ' afForm parent also supplies that URI and its CR3ProjectName.
                    Dim lDataObject As afDataObject = DirectCast(Me.DataSource, afDataObject)

                    If Not lDataObject Is Nothing Then
                        If Not lDataObject.CurrentRow Is Nothing Then
                            If Not String.IsNullOrEmpty(lDataObject.RecordSource.UniqueTable) Then
                                Dim lForm As Object = GetParentForm()
                                Dim lSystemInfoDlg As Data.Utils.SystemInfoDlg
                                If ApplicationDeployment.IsNetworkDeployed AndAlso ApplicationDeployment.CurrentDeployment.ActivationUri IsNot Nothing Then
                                    If lForm IsNot Nothing AndAlso TypeOf lForm Is Forms.afForm Then
                                        Dim ActivationUri As String = ApplicationDeployment.CurrentDeployment.ActivationUri.AbsoluteUri
                                        lSystemInfoDlg = New Data.Utils.SystemInfoDlg(lDataObject, ActivationUri, DirectCast(lForm, Forms.afForm).CR3ProjectName)
                                    Else
                                        lSystemInfoDlg = New Data.Utils.SystemInfoDlg(lDataObject, Nothing, Nothing)
                                    End If
                                Else
                                    lSystemInfoDlg = New Data.Utils.SystemInfoDlg(lDataObject, Nothing, Nothing)
                                End If
                                lSystemInfoDlg.ShowDialog()
                            End If
                        End If
                    End If
            End Select
            ' Raised after every click, whichever case ran.
            RaiseEvent afOnRightContextMenuClick(e.Item)
        End Sub

        ''' <summary>
        ''' Walks up Parent links until a Form is found; if the chain ends first, the topmost
        ''' control is returned. A Form with no Parent ends the loop before its type is tested and
        ''' is returned as the topmost control.
        ''' </summary>
        Private Function GetParentForm()
            Dim lControl As Object = Me
            Do While lControl.Parent IsNot Nothing
                If TypeOf lControl Is Windows.Forms.Form Then
                    Return lControl
                End If
                lControl = lControl.Parent
            Loop
            Return lControl
        End Function

#End Region

#Region " Right Mouse Button - BarButtonItem Delet "

        ''' <summary>
        ''' Acts only for non-nav grids bound to an afDataObject over a DataTable whose default view
        ''' and data object both allow deletes. One selected cell (not on the row indicator, in
        ''' CellSelect, with more than one visible column) is cleared; a focused auto-filter row has
        ''' its filters cleared; otherwise, after confirmation, the selected rows go to
        ''' afAccessLayer.DelData one by one and are removed from the table.
        ''' </summary>
        Private Sub Delete()
            Dim view As GridView = CType(MainView, GridView)

            If CType(MainView.GridControl, afGrid).IsNavGrid = False AndAlso (TypeOf MainView.DataSource Is afDataObject) AndAlso (TypeOf CType(MainView.DataSource, afDataObject).DataSource Is DataTable) AndAlso CType(CType(MainView.DataSource, afDataObject).DataSource, DataTable).DefaultView.AllowDelete AndAlso CType(MainView.DataSource, afDataObject).AllowDelete Then
                ' gClickLocation holds the last MouseDown position, so the hit test reflects where
                ' the user pressed before choosing Delete.
                Dim info As GridHitInfo = view.CalcHitInfo(gClickLocation)

                If info.HitTest <> GridHitTest.RowIndicator AndAlso _
                   view.OptionsSelection.MultiSelectMode = GridMultiSelectMode.CellSelect AndAlso _
                   view.GetSelectedCells().Length = 1 AndAlso _
                   view.VisibleColumns.Count > 1 Then

                    Dim cell As GridCell = view.GetSelectedCells()(0)

                    ' The cell is cleared only when its column and the view are editable;
                    ' otherwise nothing happens.
                    If cell.Column.OptionsColumn.AllowEdit = True AndAlso cell.Column.OptionsColumn.ReadOnly = False AndAlso _
                       view.OptionsBehavior.Editable = True Then

                        view.SetRowCellValue(cell.RowHandle, cell.Column, Nothing)
                    End If


                ElseIf view.FocusedRowHandle = DevExpress.XtraGrid.GridControl.AutoFilterRowHandle Then
                    Dim dataobject As afDataObject = TryCast(view.DataSource, afDataObject)

                    If Not dataobject Is Nothing AndAlso TypeOf CType(view.DataSource, afDataObject).DataSource Is DataTable Then
                        view.ClearColumnsFilter()
                        CType(view.DataSource, afDataObject).RefreshDataSource()
                    End If

                ElseIf XtraMessageBox.Show("Are you sure you want to delete the selected rows?", "Confirm", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                    ' Iterates selected rows and put them all in a list
                    Dim lRows() As DataRow
                    Dim lRowHandles() As Integer

                    If CType(MainView, Object).GetSelectedRows.Length > 0 Then
                        lRowHandles = CType(MainView, Object).GetSelectedRows()
                    Else
                        'cloning of datasource
                        ReDim lRowHandles(0) 'It seems that SetBeforeShowMenu  automattically setting the mouseclick location an rowHandle as SelectedRows
                        ' With no selected rows the focused row is used, its data-source index
                        ' mapped back to a row handle.
                        lRowHandles(0) = CType(MainView, Object).GetRowHandle(CType(MainView, Object).GetFocusedDataSourceRowIndex())
                    End If

                    ReDim lRows(lRowHandles.Length - 1)

                    Dim i As Integer = 0

                    For Each lRowhandle As Integer In lRowHandles
                        ' Each row handle is mapped to its DataRow by the view, and group rows are
                        ' skipped.
                        Dim lRow As DataRow = CType(MainView, Object).GetDataRow(lRowhandle)
                        If lRow IsNot Nothing Then
                            lRows(i) = lRow
                            i += 1
                        End If
                    Next
                    ' The array is trimmed to the rows found, e.g. 3 handles of which one is a
                    ' group row leave i at 2 and two entries.
                    ReDim Preserve lRows(i - 1)

                    Dim recSource As afRecordSource = CType(MainView.DataSource, afDataObject).RecordSource
                    ' Raised while rows are removed from the DataTable after their DelData calls;
                    ' lowered at the end or on Abort.
                    CType(MainView.DataSource, afDataObject).IgnoreChanges = True

                    ' Then iterates the list and delete those rows
                    For index As Integer = 0 To lRows.Length - 1
                        Dim row As DataRow = lRows(index)

                        Try
                            ' Each row goes to DelData with its PrimKey and UniqueTable, or
                            ' ViewName when no UniqueTable is set; it is removed from the bound
                            ' table only after that call returns.
                            afAccessLayer.DelData(CStr(IIf(String.IsNullOrEmpty(recSource.UniqueTable), recSource.ViewName, recSource.UniqueTable)), row("PrimKey").ToString)
                            CType(CType(MainView.DataSource, afDataObject).DataSource, DataTable).Rows.Remove(row)
                        Catch ex As Exception
                            ' On failure the user picks: Retry repeats the same row by stepping
                            ' the loop index back, Abort stops, Ignore moves on and leaves this
                            ' row in the table.
                            Dim dlgResult As DialogResult = CR3.HandleException(ex, Nothing, False, MessageBoxButtons.AbortRetryIgnore)


                            If dlgResult = DialogResult.Retry Then
                                index -= 1
                            ElseIf dlgResult = DialogResult.Abort Then
                                CType(MainView.DataSource, afDataObject).IgnoreChanges = False
                                Return
                            ElseIf dlgResult = DialogResult.Ignore Then

                            End If
                        End Try

                    Next index
                    CType(MainView.DataSource, afDataObject).IgnoreChanges = False
                End If
            End If
        End Sub

#End Region

#Region " Banded Grid Select Cells "

        ''' <summary>
        ''' Selects the given column's cell in every row handle from 0 to RowCount - 1 of the
        ''' column's own view; earlier selections are kept.
        ''' </summary>
        Private Sub SelectBandedGridCells(ByVal pColumn As afBandedGrid.afBandedGridColumn)
            Dim i As Integer

            For i = 0 To CType(pColumn.View, GridView).RowCount - 1
                CType(pColumn.View, GridView).SelectCell(i, pColumn)
            Next i
        End Sub

        ''' <summary>
        ''' Same as the banded version, on the given view.
        ''' </summary>
        Private Sub SelectCells(ByVal pGrid As GridView, ByVal pColumn As afGridColumn)
            Dim i As Integer

            For i = 0 To pGrid.RowCount - 1
                pGrid.SelectCell(i, pColumn)
            Next i
        End Sub

#End Region

#Region " Find And Replace Filter "

        ''' <summary>
        ''' Builds one filter term from the SelectColumn whose Name matches: dates as sortable "s"
        ''' text in quotes, strings quoted with quotes doubled, integers as Long, doubles in
        ''' invariant culture, decimals with commas turned to dots, booleans as 1 or 0. DBNull gives
        ''' IS NULL or IS NOT NULL; Nothing or an unlisted type gives an empty string.
        ''' </summary>
        Private Function BuildFilter(ByVal pFieldName As String, ByVal pValue As Object, ByVal pExcludingSelection As Boolean)
            Dim Filter As String = ""
            Dim lColumn As afSelectColumn = Nothing

            ' pFieldName must name a SelectColumn of the record source; when several match, the
            ' last one is used.
            For Each Col As afSelectColumn In DataSource.RecordSource.SelectColumns
                If pFieldName = Col.Name Then
                    lColumn = Col
                End If
            Next

            Dim sign As String = "="

            If pExcludingSelection Then
                sign = "<>"
            End If

            If Not pValue Is Nothing Then
                If Not IsDBNull(pValue) Then
                    Select Case lColumn.DataType
                        Case DbType.DateTime
                            Filter = pFieldName & sign & " '" & DirectCast(pValue, DateTime).ToString("s") & "'"

                        Case DbType.String
                            ' Single quotes are doubled, e.g. it's becomes 'it''s'.
                            Filter = pFieldName & sign & " '" & pValue.ToString().Replace("'", "''") & "'"

                        Case DbType.Int32, DbType.Int16, DbType.Int64
                            Filter = pFieldName & sign & " " & CLng(pValue)

                        Case DbType.Double
                            Filter = pFieldName & sign & " " & DirectCast(pValue, Double).ToString(System.Globalization.CultureInfo.InvariantCulture)

                        Case DbType.Decimal
                            ' The decimal is converted with the current culture and commas then
                            ' replaced, so 12,5 under a comma-decimal culture becomes 12.5.
                            Filter = pFieldName & sign & " " & DirectCast(pValue, Decimal)
                            Filter = Filter.Replace(",", ".")

                        Case DbType.Boolean
                            ' Booleans become 1 or 0, e.g. "Active= 1".
                            Filter = pFieldName & sign & " " & IIf(DirectCast(pValue, Boolean), 1, 0)
                    End Select
                Else
                    sign = ""
                    If pExcludingSelection Then
                        sign = "NOT "
                    End If
                    ' Null cells give e.g. "Field IS NULL ", or "Field IS NOT NULL " when
                    ' excluding.
                    Filter = pFieldName & " IS " & sign & "NULL "
                End If
            End If

            Return Filter
        End Function

        ''' <summary>
        ''' ANDs the new term onto the record source's current FilterString, with the existing part
        ''' in parentheses, and returns the combined text as a FilterControl reads it back.
        ''' </summary>
        Private Function AppendFilter(ByVal pFilterString As String) As String
            Dim Filter As String = ""
            Dim Ds As afDataObject = DataSource

            If String.IsNullOrEmpty(pFilterString) Then
                ' No term (a value of a type that BuildFilter does not write): the filter stays.
                Filter = Ds.RecordSource.FilterString
            ElseIf String.IsNullOrEmpty(Ds.RecordSource.FilterString) Then
                Filter = pFilterString
            Else
                Filter = "(" & Ds.RecordSource.FilterString & ") AND " & pFilterString
            End If

            ' The combined string is assigned to a new FilterControl and read back, so the value
            ' returned is the control's form of it.
            Dim lFilterControl As New DevExpress.XtraEditors.FilterControl

            lFilterControl.FilterString = Filter

            Return lFilterControl.FilterString
        End Function

#End Region

#Region " TextEdit for appropriate Edit controls "

        ''' <summary>
        ''' Nav grids skip the base validation entirely.
        ''' </summary>
        Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
            If Not IsNavGrid Then
                MyBase.OnValidating(e)
            End If
        End Sub

        ''' <summary>
        ''' True when the repository item is one of the listed editor types and its TextEditStyle is
        ''' DisableTextEditor; any other type, plain text edits included, gives False. Checks run in
        ''' order, so the first matching type decides; pEditor is ByRef but never reassigned.
        ''' </summary>
        Friend Overloads Function TextEditDisabled(ByRef pEditor As Object) As Boolean

            If TypeOf pEditor Is Utils.afGridLookup.afGridLookupRepositoryItem Then
                Return DirectCast(pEditor, Utils.afGridLookup.afGridLookupRepositoryItem).TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor

            ElseIf TypeOf pEditor Is RepositoryItemCheckedComboBoxEdit Then
                ' Each branch casts to the base class that exposes TextEditStyle before reading
                ' it.
                Return DirectCast(CType(pEditor, RepositoryItemCheckedComboBoxEdit), RepositoryItemPopupContainerEdit).TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor

            ElseIf TypeOf pEditor Is RepositoryItemComboBox Then
                Return DirectCast(CType(pEditor, RepositoryItemComboBox), RepositoryItemButtonEdit).TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor

            ElseIf TypeOf pEditor Is RepositoryItemDateEdit Then
                Return DirectCast(CType(pEditor, RepositoryItemDateEdit), RepositoryItemButtonEdit).TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor

            ElseIf TypeOf pEditor Is RepositoryItemImageComboBox Then
                Return DirectCast(pEditor, RepositoryItemImageComboBox).TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor

            ElseIf TypeOf pEditor Is RepositoryItemPopupContainerEdit Then
                Return DirectCast(pEditor, RepositoryItemPopupContainerEdit).TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor

            ElseIf TypeOf pEditor Is RepositoryItemLookUpEdit Then
                Return DirectCast(CType(pEditor, RepositoryItemLookUpEdit), RepositoryItemLookUpEditBase).TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor

            ElseIf TypeOf pEditor Is RepositoryItemGridLookUpEdit Then
                Return DirectCast(CType(pEditor, RepositoryItemGridLookUpEdit), RepositoryItemLookUpEditBase).TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
            End If

            Return False
        End Function

#End Region

    End Class
End Namespace
