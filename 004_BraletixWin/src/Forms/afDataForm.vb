' Adds record-editing behaviour to a form whose DataNavigator is bound to an afDataObject: dirty
' tracking, saving of the current record, and a right-click menu for filtering, sorting, copy and
' paste. On load, PrepareControls walks the control tree once and wires each editor bound to the
' navigator's source to the mouse, key, validation and edit-change handlers here. Edits flow
' through ValidateDirtyMode into gDirtyIndicator, whose change event shows or hides
' cDirtyIndicatorButton, and clicking that button or closing a dirty form calls SaveCurrentRecord.
' Menu commands act on gLastActiveEditor, set by the right mouse-up, and rewrite the filter or
' sort order of that editor's afDataObject through BuildFilter and AppendFilter.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports Braletix.Common
Imports Braletix.Win.Localization
Imports System.Text
Imports DevExpress.XtraVerticalGrid
Imports Braletix.Win.Controls
Imports Braletix.Win.Controls.Utils.afGrid
Imports Braletix.Win.Data
Imports Braletix.Common.Data.Columns
Imports Braletix.Common.Data.Utils
Imports DevExpress.XtraGrid.Views.Grid

Namespace Forms
Public Class afDataForm
    Inherits afForm

    ''' <summary>
    ''' Read by PrepareControls; it only decides which handlers get attached, so changing it after
    ''' load has no effect on editors already prepared.
    ''' </summary>
    Private gEnableDirtyIndicator As Boolean = True
    ''' <summary>
    ''' Decides whether cDirtyIndicatorButton appears when the record becomes dirty.
    ''' </summary>
    Private gDirtyIndicatorVisible As Boolean = True
    ''' <summary>
    ''' The editor last right-clicked; the menu commands, AppendFilter and BuildFilter all read
    ''' their column and data object from its first binding.
    ''' </summary>
    Private gLastActiveEditor As BaseEdit
    Private gContextMenu As DevExpress.XtraBars.PopupMenu
    ''' <summary>
    ''' Holds the menu icons when BarManager had no image list, so that list stays referenced by the
    ''' form.
    ''' </summary>
    Private gTempImageList As ImageList
    Private gEnableContextMenu As Boolean = True

    ''' <summary>
    ''' Its IsDirtyChanged event drives the indicator button; it is set dirty by ValidateDirtyMode
    ''' and cleared by SaveCurrentRecord and BaseEdit_EditValueChanged.
    ''' </summary>
    Public WithEvents gDirtyIndicator As New DirtyIndicator
    ''' <summary>
    ''' Snapshot of the current row's values and position taken at the start of SaveCurrentRecord,
    ''' written back if the user keeps the edit after a failed save.
    ''' </summary>
    Private gRow() As Object = Nothing
    Private gRowPos As Integer

    <System.ComponentModel.Browsable(True)> _
    Public Property EnableDirtyIndicator() As Boolean
        Get
            Return gEnableDirtyIndicator
        End Get
        Set(ByVal value As Boolean)
            gEnableDirtyIndicator = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.DefaultValue(True)> _
    Public Property EnableContextMenu() As Boolean
        Get
            Return gEnableContextMenu
        End Get
        Set(ByVal value As Boolean)
            gEnableContextMenu = value
        End Set
    End Property

    Public Property DirtyIndicatorVisible() As Boolean
        Get
            Return gDirtyIndicatorVisible
        End Get
        Set(ByVal value As Boolean)
            ' Turning it off does not hide a button already shown; the new value is used by the
            ' next IsDirtyChanged.
            gDirtyIndicatorVisible = value
            If Me.gDirtyIndicatorVisible Then
                Me.cDirtyIndicatorButton.BringToFront()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Default ContextMenu for all Controls in NavGrid
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property afContextMenu() As DevExpress.XtraBars.PopupMenu
        Get
            ' Created on first access, so the menu exists before afDataForm_Load assigns its
            ' Manager.
            If gContextMenu Is Nothing Then gContextMenu = New DevExpress.XtraBars.PopupMenu

            Return gContextMenu
        End Get
        Set(ByVal value As DevExpress.XtraBars.PopupMenu)
            gContextMenu = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property FilterString() As String
        Get
            ' Reads the record source's filter when the navigator has a source with a
            ' RecordSource, otherwise an empty string; the setter silently does nothing in that
            ' case.
            If Me.DataNavigator.DataSource IsNot Nothing AndAlso Me.DataNavigator.DataSource.RecordSource IsNot Nothing Then
                Return Me.DataNavigator.DataSource.RecordSource.FilterString
            End If
            Return String.Empty
        End Get
        Set(ByVal value As String)
            If Me.DataNavigator.DataSource IsNot Nothing AndAlso Me.DataNavigator.DataSource.RecordSource IsNot Nothing Then
                Me.DataNavigator.DataSource.RecordSource.FilterString = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Commits the pending edit of the current record and clears the dirty state; on failure it
    ''' asks the user whether to cancel the edit or to keep the typed values in the row.
    ''' </summary>
    Public Sub SaveCurrentRecord()
        ' The row values and position are copied before EndCurrentEdit so the catch block can
        ' restore them after a failed commit.
        If Me.DataNavigator.DataSource.CurrentRow IsNot Nothing Then
            Me.gRow = Me.DataNavigator.DataSource.CurrentRow.ItemArray()
            Me.gRowPos = Me.DataNavigator.DataSource.Position
        End If
        Try
            Me.DataNavigator.DataSource.CurrencyManager.EndCurrentEdit()

            ' Cleared only after EndCurrentEdit succeeds; on an exception the indicator stays as
            ' it was.
            Me.cDirtyIndicatorButton.Visible = False
            Me.gDirtyIndicator.IsDirty = False
            Me.DataNavigator.SetRecordCounter()
        Catch ex As Exception
            If Me.DataNavigator.DataSource IsNot Nothing Then
                ' The localized message text is a format string that receives the exception
                ' message.
                If DevExpress.XtraEditors.XtraMessageBox.Show(String.Format(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afForm_SaveCurrentRecord), ex.Message), VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afForm_SaveCurrentRecordTitle), Windows.Forms.MessageBoxButtons.YesNo) = DialogResult.Yes Then
                    ' Yes discards the edit; a form with a NavGrid then repaints the grid so it
                    ' shows the restored values.
                    Me.DataNavigator.DataSource.CancelEdit()
                    If TypeOf Me Is afDataFormWithNavGrid Then
                        DirectCast(Me, afDataFormWithNavGrid).NavGrid.Refresh()
                    End If
                Else
                    'Aenderungen an der Zeile verwerfen
                    'bind nach bearbeitung ein versuch um die daten zu aktualisieren
                    Me.DataNavigator.DataSource.CurrentRow.BeginEdit()
                    ' AllowUpdate is switched off while the snapshot is copied back into the table
                    ' row at gRowPos, and the position check skips the write when that row no
                    ' longer exists.
                    Me.DataNavigator.DataSource.AllowUpdate = False
                    For pos As Integer = 0 To Me.gRow.Length - 1
                        If Me.gRowPos < DirectCast(Me.DataNavigator.DataSource.DataSource, DataTable).Rows.Count Then
                            DirectCast(Me.DataNavigator.DataSource.DataSource, DataTable).Rows(Me.gRowPos)(pos) = Me.gRow(pos)
                        End If
                    Next
                    Me.DataNavigator.DataSource.AllowUpdate = True
                End If
            Else
                DevExpress.XtraEditors.XtraMessageBox.Show(ex.Message)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' F5 reloads the navigator's source and then every afDataObject in ComponentCollection.
    ''' </summary>
    Private Sub afDataForm_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.F5 Then
            Me.DataNavigator.DataSource.RefreshDataSource()
            For Each tObj In Me.ComponentCollection
                If TypeOf tObj Is afDataObject Then
                    Dim tData As afDataObject = DirectCast(tObj, afDataObject)
                    tData.RefreshDataSource()
                ElseIf Me.Controls.Find("NavGrid", True).Length > 0 Then
                    CObj(Me.Controls.Find("NavGrid", True)(0)).Views(0).ActiveFilterString = Nothing
                End If
            Next

        End If
    End Sub

    ''' <summary>
    ''' Does nothing in the designer; at run time it links the dirty indicator to its button, builds
    ''' the context menu and prepares the bound controls, and stops with a message if the
    ''' navigator's source is not an afDataObject.
    ''' </summary>
    Private Sub afDataForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Me.DesignMode = False Then
            Me.gDirtyIndicator.DirtyIndicatorCtrl = Me.cDirtyIndicatorButton

            If TypeOf Me.DataNavigator.DataSource Is afDataObject Then
                Me.afContextMenu.Manager = Me.BarManager

                ' Index the first added icon gets in the bar manager's images; the three icons
                ' follow it in the order filter, ascending, descending.
                Dim tOldImageCount As Integer
                ' An ImageList with 5 images gives the filter icon index 5, ascending 6 and
                ' descending 7.
                If TypeOf Me.BarManager.Images Is ImageList Then
                    tOldImageCount = DirectCast(Me.BarManager.Images, ImageList).Images.Count
                    DirectCast(Me.BarManager.Images, ImageList).Images.Add("Filter", My.Resources._1227)
                    DirectCast(Me.BarManager.Images, ImageList).Images.Add("SortAsc", My.Resources._0067)
                    DirectCast(Me.BarManager.Images, ImageList).Images.Add("SortDesc", My.Resources._0068)
                ElseIf TypeOf Me.BarManager.Images Is DevExpress.Utils.ImageCollection Then
                    tOldImageCount = DirectCast(Me.BarManager.Images, DevExpress.Utils.ImageCollection).Images.Count
                    DirectCast(Me.BarManager.Images, DevExpress.Utils.ImageCollection).Images.Add(My.Resources._1227.ToBitmap)
                    DirectCast(Me.BarManager.Images, DevExpress.Utils.ImageCollection).Images.Add(My.Resources._0067.ToBitmap)
                    DirectCast(Me.BarManager.Images, DevExpress.Utils.ImageCollection).Images.Add(My.Resources._0068.ToBitmap)
                ElseIf Me.BarManager.Images Is Nothing Then
                    Me.gTempImageList = New ImageList
                    Me.gTempImageList.Images.Add(0, My.Resources._1227)
                    Me.gTempImageList.Images.Add(1, My.Resources._0067)
                    Me.gTempImageList.Images.Add(2, My.Resources._0068)
                    Me.BarManager.Images = Me.gTempImageList
                End If

                ' Item names are the keys BarButtonItemClick switches on; only the filter-by and
                ' two sort items get an icon.
                Me.afContextMenu.AddItem(Me.CreateBarButtonItem(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_PopUpMenu_FilterBySelection), "cCMFilterBy", DevExpress.XtraBars.BarItemVisibility.Always, tOldImageCount))
                Me.afContextMenu.AddItem(Me.CreateBarButtonItem(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_PopUpMenu_FilterExcludingSelection), "cCMFilterEx", DevExpress.XtraBars.BarItemVisibility.Always))
                Me.afContextMenu.AddItem(Me.CreateBarInputItem(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_PopUpMenu_FilterFor), "cCMFilterFor", DevExpress.XtraBars.BarItemVisibility.Always))
                Me.afContextMenu.AddItem(Me.CreateBarButtonItem(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_PopUpMenu_RemoveFilter), "cCMFilterRemove", DevExpress.XtraBars.BarItemVisibility.Always))
                Me.afContextMenu.AddItem(Me.CreateBarButtonItem(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_PopUpMenu_SortAscending), "cCMSortAsc", DevExpress.XtraBars.BarItemVisibility.Always, tOldImageCount + 1))
                Me.afContextMenu.AddItem(Me.CreateBarButtonItem(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_PopUpMenu_SortDescending), "cCMSortDesc", DevExpress.XtraBars.BarItemVisibility.Always, tOldImageCount + 2))
                Me.afContextMenu.AddItem(Me.CreateBarButtonItem(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_PopUpMenu_Copy), "cCMCopy", DevExpress.XtraBars.BarItemVisibility.Always))
                Me.afContextMenu.AddItem(Me.CreateBarButtonItem(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_PopUpMenu_Paste), "cCMPaste", DevExpress.XtraBars.BarItemVisibility.Always))

                ' Must run after the menu exists, since the handlers it attaches open that menu.
                Me.PrepareControls(Me)
            Else
                DevExpress.XtraEditors.XtraMessageBox.Show("Unable to prepare controls. DataNavigators DataSource must be of type afDataobject")
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a menu button that reports its click to BarButtonItemClick; an image index of -1
    ''' leaves the item without an icon.
    ''' </summary>
    Private Function CreateBarButtonItem(ByVal pCaption As String, ByVal pName As String, ByVal pVisiblity As DevExpress.XtraBars.BarItemVisibility, Optional ByVal pImageIndex As Integer = -1)
        Dim tBarButtonItem As New DevExpress.XtraBars.BarButtonItem(Me.BarManager, pCaption)
        tBarButtonItem.Name = pName
        If pImageIndex <> -1 Then
            tBarButtonItem.ImageIndex = pImageIndex
        End If
        tBarButtonItem.Visibility = pVisiblity
        AddHandler tBarButtonItem.ItemClick, AddressOf BarButtonItemClick
        Return tBarButtonItem
    End Function

    ''' <summary>
    ''' Builds the text-input menu item for filter-for; its HiddenEditor event is routed to
    ''' BarButtonItemClick, so the filter is applied when that editor is hidden rather than on a
    ''' click.
    ''' </summary>
    Private Function CreateBarInputItem(ByVal pCaption As String, ByVal pName As String, ByVal pVisiblity As DevExpress.XtraBars.BarItemVisibility, Optional ByVal pImageIndex As Integer = -1)
        Dim tBarEditItem As DevExpress.XtraBars.BarEditItem
        Dim tRepository As New RepositoryItemTextEdit
        tBarEditItem = New DevExpress.XtraBars.BarEditItem(Me.BarManager, tRepository)
        If pImageIndex <> -1 Then
            tBarEditItem.ImageIndex = pImageIndex
        End If
        tBarEditItem.Visibility = pVisiblity
        tBarEditItem.Width = 150
        tBarEditItem.Name = pName
        tBarEditItem.Caption = pCaption
        AddHandler tBarEditItem.HiddenEditor, AddressOf BarButtonItemClick
        Return tBarEditItem
    End Function

    ''' <summary>
    ''' On right mouse-down the editor's ContextMenu is used as a flag for afMouseClicked: an empty
    ''' menu when the custom menu is enabled and Ctrl is not held, Nothing otherwise.
    ''' </summary>
    Private Sub afMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If Me.EnableContextMenu AndAlso (Control.ModifierKeys <> Keys.Control) Then
                If sender.ContextMenu Is Nothing Then
                    sender.ContextMenu = New Windows.Forms.ContextMenu
                End If
            Else
                sender.ContextMenu = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' On right mouse-up the sender becomes the target of the menu commands, and the popup opens at
    ''' the cursor only when afMouseDown left a ContextMenu on it.
    ''' </summary>
    Private Sub afMouseClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            gLastActiveEditor = DirectCast(sender, BaseEdit)

            If sender.ContextMenu IsNot Nothing Then
                Me.afContextMenu.ShowPopup(Cursor.Position)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Implementierung der ContextMenu Buttons
    ''' </summary>
    Private Sub BarButtonItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        ' Editors without a binding ignore every command; otherwise the first binding supplies
        ' both the afDataObject and the column name.
        If Me.gLastActiveEditor.DataBindings.Count > 0 Then
            Dim tColumnName As String
            Dim tDataObject As afDataObject = DirectCast(Me.gLastActiveEditor.DataBindings(0).DataSource, afDataObject)
            With Me.gLastActiveEditor.DataBindings(0).BindingMemberInfo
                'BindingMember
                tColumnName = .BindingMember

                Select Case e.Item.Name
                    Case "cCMFilterBy"
                        ' Filter-by and filter-excluding add an equality or inequality term for
                        ' the editor's current value to the existing filter and reload the data.
                        tDataObject.RecordSource.FilterString = AppendFilter(BuildFilter(tColumnName, Me.gLastActiveEditor.EditValue, "="))
                        tDataObject.RefreshDataSource()

                    Case "cCMFilterEx"
                        tDataObject.RecordSource.FilterString = AppendFilter(BuildFilter(tColumnName, Me.gLastActiveEditor.EditValue, "<>"))
                        tDataObject.RefreshDataSource()

                    Case "cCMFilterFor"
                        ' Filter-for matches the typed text anywhere in the column; quotes are
                        ' doubled, so typing O'B gives Name LIKE '%O''B%'.
                        tDataObject.RecordSource.FilterString = AppendFilter(tColumnName & " LIKE '%" & Convert.ToString(CType(e.Link.Item, DevExpress.XtraBars.BarEditItem).EditValue).Replace("'", "''") & "%'")
                        tDataObject.RefreshDataSource()

                    Case "cCMFilterRemove"
                        ' Clearing the filter removes every term, including ones added earlier by
                        ' other menu commands.
                        tDataObject.RecordSource.FilterString = Nothing
                        tDataObject.RefreshDataSource()

                    Case "cCMSortAsc"
                        ' Sorting replaces any previous order with this single column.
                        tDataObject.RecordSource.OrderByColumns.Clear()
                        tDataObject.RecordSource.OrderByColumns.Add(tColumnName, eDescAsc.Asc)
                        tDataObject.RefreshDataSource()

                    Case "cCMSortDesc"
                        tDataObject.RecordSource.OrderByColumns.Clear()
                        tDataObject.RecordSource.OrderByColumns.Add(tColumnName, eDescAsc.Desc)
                        tDataObject.RefreshDataSource()

                    Case "cCMCopy"
                        ' Copy and paste act on the editor whose menu it is.
                        If TypeOf Me.gLastActiveEditor Is TextEdit Then DirectCast(Me.gLastActiveEditor, TextEdit).Copy()

                    Case "cCMPaste"
                        If TypeOf Me.gLastActiveEditor Is TextEdit Then DirectCast(Me.gLastActiveEditor, TextEdit).Paste()
                End Select
            End With
        End If
    End Sub

    ''' <summary>
    ''' Combines a new term with the data object's current filter by AND, wrapping the old filter in
    ''' parentheses so its own OR terms keep their meaning.
    ''' </summary>
    Private Function AppendFilter(ByVal pFilterString As String) As String
        Dim tFilter As String
        Dim tFilterControl As FilterControl
        Dim tDataObjectTmp As afDataObject

        tFilter = ""

        tDataObjectTmp = DirectCast(Me.gLastActiveEditor.DataBindings(0).DataSource, afDataObject)

        If String.IsNullOrEmpty(pFilterString) Then
            ' No term (a value of a type that BuildFilter does not write): the filter stays.
            tFilter = tDataObjectTmp.RecordSource.FilterString
        ElseIf Not String.IsNullOrEmpty(tDataObjectTmp.RecordSource.FilterString) AndAlso tDataObjectTmp.RecordSource.FilterString.Length > 0 Then
            ' With an existing filter City = 'Bonn' and the term Qty=5 the result is (City =
            ' 'Bonn') AND Qty=5.
            tFilter = "(" & tDataObjectTmp.RecordSource.FilterString & ") AND " & pFilterString
        Else
            tFilter = pFilterString
        End If

        ' The combined text is passed through a FilterControl and read back, so the caller
        ' receives the string as that control returns it.
        tFilterControl = New FilterControl()
        tFilterControl.FilterString = tFilter
        Return tFilterControl.FilterString
    End Function

    ''' <summary>
    ''' Writes one comparison term for a column and value, formatting the value by the DbType of the
    ''' matching select column.
    ''' </summary>
    Private Function BuildFilter(ByVal pFieldName As String, ByVal pValue As Object, ByVal pCompareSymbol As String)
        Dim tTempSb As StringBuilder = New StringBuilder
        Dim tSelColumn As afSelectColumn = Nothing

        tTempSb.Append(pFieldName)
        ' The matching select column is found with StrComp in its default mode; if several names
        ' match, the last one is used.
        For Each tSelectColumn As afSelectColumn In Me.gLastActiveEditor.DataBindings(0).DataSource.RecordSource.SelectColumns
            If (StrComp(pFieldName, tSelectColumn.Name) = 0) Then
                tSelColumn = tSelectColumn
            End If
        Next

        ' DBNull becomes an IS NULL test, negated when the symbol is anything but =, so field Note
        ' with <> gives NOT Note IS NULL.
        If IsDBNull(pValue) Then
            If (StrComp(pCompareSymbol, "=") = 0) Then
                Return pFieldName & " IS NULL"
            Else
                Return "NOT " & pFieldName & " IS NULL"
            End If
        End If

        tTempSb.Append(pCompareSymbol)
        If (Not pValue Is Nothing) Then
            Select Case tSelColumn.DataType
                Case DbType.DateTime
                    ' Dates are written in the sortable s format, so 3 March 2021 14:05 gives
                    ' '2021-03-03T14:05:00'.
                    tTempSb.Append(" '" & DirectCast(pValue, DateTime).ToString("s") & "'")
                Case DbType.String
                    ' Strings are quoted with inner quotes doubled, so O'Neil with = gives Name=
                    ' 'O''Neil'.
                    tTempSb.Append(" '" & pValue.ToString.Replace("'", "''") & "'")
                Case DbType.Int16
                    tTempSb.Append(CInt(pValue))
                Case DbType.Int32
                    tTempSb.Append(CInt(pValue))
                Case DbType.Int64
                    tTempSb.Append(CLng(pValue))
                Case DbType.Double
                    tTempSb.Append(CDbl(pValue))
                    ' A decimal comma from the current culture is turned into a point, so 1,5
                    ' becomes 1.5.
                    tTempSb.Replace(",", ".")
                Case DbType.Decimal
                    tTempSb.Append(CDec(pValue))
                    tTempSb.Replace(",", ".")
                Case DbType.Boolean
                    ' Booleans are written as 1 or 0. DbTypes not listed here give no term.
                    tTempSb.Append(IIf(CBool(pValue), 1, 0))
                Case Else
                    Return ""
            End Select
        End If
        Return tTempSb.ToString
    End Function

    ''' <summary>
    ''' A dirty record shows the button at the top-left corner in front of other controls, but only
    ''' if DirtyIndicatorVisible is set; a clean record always hides it.
    ''' </summary>
    Private Sub DirtyIndicator_IsDirtyChanged() Handles gDirtyIndicator.IsDirtyChanged
        If Me.gDirtyIndicator.IsDirty Then
            Me.cDirtyIndicatorButton.Visible = Me.DirtyIndicatorVisible
            Me.cDirtyIndicatorButton.Location = New Point(2, 2)
            Me.cDirtyIndicatorButton.BringToFront()
        Else
            Me.cDirtyIndicatorButton.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The flag is cleared first so the scan that follows sets it only if some bound editor still
    ''' differs from its old value.
    ''' </summary>
    Private Sub BaseEdit_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.gDirtyIndicator.IsDirty = False
        ValidateDirtyMode(Me)
    End Sub

    ''' <summary>
    ''' A blank editor stores DBNull rather than an empty string; a value that is already DBNull is
    ''' left alone.
    ''' </summary>
    Private Sub TextEdit_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        If Not IsDBNull(DirectCast(sender, BaseEdit).EditValue) AndAlso String.IsNullOrEmpty(Convert.ToString(DirectCast(sender, BaseEdit).EditValue)) Then
            DirectCast(sender, BaseEdit).EditValue = DBNull.Value
        End If
    End Sub

    ''' <summary>
    ''' Scans the whole control tree below ParentControl for bound editors that have a real change,
    ''' marking the record dirty or starting a new row.
    ''' </summary>
    Private Sub ValidateDirtyMode(ByVal ParentControl As Control)
        Dim tBaseEdit As BaseEdit
        Dim tControl As Control
        Dim tNewEditValue As String

        For Each tControl In ParentControl.Controls
            If TypeOf tControl Is BaseEdit Then
                tBaseEdit = DirectCast(tControl, BaseEdit)

                ' An editor counts only if it is bound to the navigator's source, is modified, has
                ' an old value that differs from the current one, and is not the search box
                ' cSearch.
                If tBaseEdit.DataBindings.Count > 0 AndAlso Me.DataNavigator.DataSource.Equals(tBaseEdit.DataBindings(0).DataSource) AndAlso tBaseEdit.IsModified AndAlso tBaseEdit.OldEditValue IsNot Nothing AndAlso Not tBaseEdit.OldEditValue.Equals(tBaseEdit.EditValue) AndAlso Not tBaseEdit.Name.ToString.Equals("cSearch", StringComparison.CurrentCultureIgnoreCase) Then
                    ' With rows in the table or a current item the change belongs to an existing
                    ' record, so the form is only marked dirty.
                    If (tBaseEdit.DataBindings(0).DataSource.DataSource.Rows.Count > 0) OrElse (DirectCast(tBaseEdit.DataBindings(0).DataSource, afDataObject).Current IsNot Nothing) Then
                        gDirtyIndicator.IsDirty = True
                    Else
                        'Add a new row to add the updated value after the value was updated
                        tNewEditValue = tBaseEdit.EditValue
                        tBaseEdit.DataBindings(0).DataSource.AddNew()
                        tBaseEdit.EditValue = tNewEditValue
                    End If
                End If
            End If

            ' Recursion reaches editors inside panels, tabs and other containers.
            If tControl.Controls.Count > 0 Then
                ValidateDirtyMode(tControl)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Ctrl with the OemQuestion key copies the same field's value from the previous row into the
    ''' editor; on the first row nothing happens.
    ''' </summary>
    Private Sub afKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.Control AndAlso e.KeyCode = Keys.OemQuestion Then
            If DirectCast(sender, BaseEdit).DataBindings.Count > 0 Then
                Dim dobj As afDataObject = CType(DirectCast(sender, BaseEdit).DataBindings(0).DataSource, afDataObject)
                If dobj.Position > 0 Then
                    DirectCast(sender, BaseEdit).EditValue = (dobj.DataSource.Rows(dobj.Position - 1).Item(DirectCast(sender, BaseEdit).DataBindings(0).BindingMemberInfo.BindingField))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks the control tree once and prepares every editor for the features above, and hides the
    ''' new-item row of grids whose table does not allow new rows.
    ''' </summary>
    Private Sub PrepareControls(ByVal ParentControl As Control)
        Dim tBaseEdit As BaseEdit
        Dim tDataColumn As System.Data.DataColumn
        For Each tControl As Control In ParentControl.Controls
            If TypeOf tControl Is BaseEdit Then
                tBaseEdit = DirectCast(tControl, BaseEdit)

                ' Only editors bound to the navigator's own source get the menu, key and
                ' dirty-tracking handlers; editors bound elsewhere still get the column settings
                ' below.
                If tBaseEdit.DataBindings.Count > 0 AndAlso Me.DataNavigator.DataSource.Equals(tBaseEdit.DataBindings(0).DataSource) Then
                    AddHandler tControl.MouseDown, AddressOf afMouseDown
                    AddHandler tControl.MouseUp, AddressOf afMouseClicked
                    ' The previous-row key is wired only for enabled editors and removed again
                    ' when the editor is read-only.
                    If tControl.Enabled Then
                        AddHandler tControl.KeyDown, AddressOf afKeyDown
                        Try
                            If CObj(tControl).Properties.ReadOnly = True Then
                                RemoveHandler tControl.KeyDown, AddressOf afKeyDown
                            End If
                        Catch ex As Exception
                        End Try
                    End If

                    ' Dirty tracking depends on EnableDirtyIndicator as it stands at load time.
                    If Me.gEnableDirtyIndicator Then
                        If TypeOf tBaseEdit Is BaseEdit Then
                            AddHandler tBaseEdit.Validating, AddressOf TextEdit_Validating
                        End If

                        AddHandler tBaseEdit.EditValueChanged, AddressOf BaseEdit_EditValueChanged
                    End If
                End If

                If tControl.DataBindings IsNot Nothing AndAlso tControl.DataBindings.Count > 0 Then
                    If TypeOf tControl.DataBindings.Item(0).DataSource Is afDataObject AndAlso tControl.DataBindings.Item(0).DataSource.DataSource IsNot Nothing Then
                        ' The bound column is looked up by the binding member, and its settings
                        ' are copied onto the editor.
                        tDataColumn = tControl.DataBindings.Item(0).DataSource.DataSource.Columns(tControl.DataBindings(0).BindingMemberInfo.BindingMember)

                        'Übernehmen, dass die Spalte für die Property readonly=true markiert ist vom Control
                        If tDataColumn.ReadOnly = True Then
                            tBaseEdit.Properties.ReadOnly = tDataColumn.ReadOnly
                        End If

                        'Setzen der Property Readonly für das Control auf true, falls der Benutzer keine Editierrechte hat
                        If TypeOf tControl.DataBindings.Item(0).DataSource Is afDataObject AndAlso Not DirectCast(tControl.DataBindings.Item(0).DataSource, afDataObject).DataSource.DefaultView.AllowEdit Then
                            tBaseEdit.Properties.ReadOnly = True
                        End If

                        'Customize Parsing
                        AddHandler tControl.DataBindings.Item(0).Parse, AddressOf BaseEdit_DataBindings_Parse

                        'MaxLength setzen
                        If TypeOf tControl Is DevExpress.XtraEditors.TextEdit Then
                            With DirectCast(tControl, DevExpress.XtraEditors.TextEdit)
                                ' A MaxLength of 0 or less sets no limit; for String columns half
                                ' the column length is used, with the division rounded to even, so
                                ' 100 gives 50, 101 gives 50 and 103 gives 52.
                                If tDataColumn.MaxLength > 0 Then
                                    If tDataColumn.DataType.Name = "String" Then
                                        .Properties.MaxLength = (tDataColumn.MaxLength / 2)
                                    Else
                                        .Properties.MaxLength = tDataColumn.MaxLength
                                    End If
                                End If
                            End With
                        End If
                    End If
                End If

            ElseIf TypeOf tControl Is afGrid AndAlso TypeOf DirectCast(tControl, afGrid).DataSource Is afDataObject AndAlso TypeOf DirectCast(DirectCast(tControl, afGrid).DataSource, afDataObject).DataSource Is DataTable AndAlso (TypeOf DirectCast(tControl, afGrid).DefaultView Is afGridView) AndAlso Not (DirectCast(DirectCast(tControl, afGrid).DataSource, afDataObject).DataSource.DefaultView.AllowNew) Then
                DirectCast(DirectCast(tControl, afGrid).DefaultView, afGridView).OptionsView.NewItemRowPosition = NewItemRowPosition.None
            End If

            ' Recursion prepares controls nested in containers.
            If tControl.Controls.Count > 0 Then
                PrepareControls(tControl)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Turns an empty string on its way back to the data source into DBNull, matching
    ''' TextEdit_Validating.
    ''' </summary>
    Private Sub BaseEdit_DataBindings_Parse(ByVal sender As Object, ByVal e As System.Windows.Forms.ConvertEventArgs)
        If Not IsDBNull(e.Value) AndAlso e.Value.ToString = "" Then
            e.Value = System.DBNull.Value
        End If
    End Sub

    Private Sub cDirtyIndicatorButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cDirtyIndicatorButton.Click
        ' The indicator button doubles as the save command for the current record.
        Me.SaveCurrentRecord()
    End Sub

    ''' <summary>
    ''' Puts the cursor in the navigator's search box with its text selected and sets the localized
    ''' hint shown while it is empty.
    ''' </summary>
    Private Sub afDataForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        'Focus auf Search Box und alles markieren
        Me.DataNavigator.cSearch.Focus()
        Me.DataNavigator.cSearch.Properties.NullValuePrompt = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afDataNavigator_SearchText)
        Me.DataNavigator.cSearch.SelectAll()
    End Sub

    Private Sub afDataForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Pending changes are saved on close; the close itself is not cancelled, even when saving
        ' fails.
        If Me.gDirtyIndicator.IsDirty Then
            Me.SaveCurrentRecord()
        End If
    End Sub

End Class
End Namespace
