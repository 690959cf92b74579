' Extends the DevExpress pivot grid with its own context-menu items and with its own Ctrl+C copy.
' Each time the menu opens, items are appended whose Tag strings are the only link to
' MenuItem_Click, which runs print preview or hands the tag to Export, where a save dialog and the
' matching built-in export method do the work. On Ctrl+C, PrepareCopyXML turns the selected cells
' into a list of object rows and passes it to ClipboardData.SetXmlSpreadsheet. When the grid shows
' field values, it first adds header rows and row-heading columns. It raises afOnBeforeCopy before
' the copy and afOnAfterCopy after it.
#Region "Imports"

Imports DevExpress.XtraEditors
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.Utils
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraPivotGrid
Imports DevExpress.XtraPivotGrid.ViewInfo
Imports Braletix.Win.Localization

#End Region

Namespace Controls

    ''' <summary>
    ''' The menu and copy behaviour is wired through Handles clauses on base-class events, so every
    ''' instance gets it without extra setup.
    ''' </summary>
    Public Class afPivot
        Inherits DevExpress.XtraPivotGrid.PivotGridControl

#Region "Public Events"
        ''' <summary>
        ''' Raised at the start of every Ctrl+C copy, before the selection is read, even if nothing
        ''' turns out to be selected.
        ''' </summary>
        Public Event afOnBeforeCopy()
        ''' <summary>
        ''' Raised as the last step of every copy, including copies where no cells were selected and
        ''' the clipboard was not touched.
        ''' </summary>
        Public Event afOnAfterCopy()
#End Region

        ''' <summary>
        ''' Runs on every menu opening, so new item objects and new Click handlers are made each
        ''' time and added after the items already in e.Menu.
        ''' </summary>
        Private Sub afPivot_ShowMenu(ByVal sender As Object, ByVal e As PivotGridMenuEventArgs) Handles MyBase.ShowMenu
            Dim mi As DXMenuItem
            Dim miExport As DXSubMenuItem


            Dim dxm As DXPopupMenu = e.Menu

            Dim miprintpreview As New DXMenuItem
            ' BeginGroup puts a separator before the item, which splits the added items from the
            ' grid's own entries.
            miprintpreview.BeginGroup = True
            miprintpreview.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_ColumnMenu_PrintPreview)
            miprintpreview.Tag = "PrintPreview"
            miprintpreview.Image = My.Resources.printpreview
            AddHandler miprintpreview.Click, AddressOf MenuItem_Click
            dxm.Items.Add(miprintpreview)

            Dim miRestoreLayout As New DXMenuItem
            miRestoreLayout.BeginGroup = True
            miRestoreLayout.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_ColumnMenu_RestoreLayout)
            miRestoreLayout.Tag = "RestoreLayout"
            miRestoreLayout.Image = My.Resources.view_gridlines_refresh_16
            AddHandler miRestoreLayout.Click, AddressOf MenuItem_Click
            dxm.Items.Add(miRestoreLayout)


            ' The export items sit in one submenu, and each is told apart in MenuItem_Click only
            ' by its Tag.
            miExport = New DXSubMenuItem
            miExport.BeginGroup = True
            miExport.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_Export)
            miExport.Tag = "RestoreLayout"


            ' The one variable mi is reused for each export item, which works because each item is
            ' added to the submenu before mi is replaced.
            mi = New DXMenuItem
            mi.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_ExportPDF)
            mi.Tag = "ExportPDF"
            AddHandler mi.Click, AddressOf MenuItem_Click
            miExport.Items.Add(mi)

            mi = New DXMenuItem
            mi.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_ExportHTML)
            mi.Tag = "ExportHTML"
            AddHandler mi.Click, AddressOf MenuItem_Click
            miExport.Items.Add(mi)

            mi = New DXMenuItem
            mi.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_ExportMHT)
            mi.Tag = "ExportMHT"
            AddHandler mi.Click, AddressOf MenuItem_Click
            miExport.Items.Add(mi)

            mi = New DXMenuItem
            mi.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_ExportXLS)
            mi.Tag = "ExportXLS"
            AddHandler mi.Click, AddressOf MenuItem_Click
            miExport.Items.Add(mi)


            mi = New DXMenuItem
            mi.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afGrid_ExportTXT)
            mi.Tag = "ExportTXT"
            AddHandler mi.Click, AddressOf MenuItem_Click
            miExport.Items.Add(mi)

            dxm.Items.Add(miExport)

        End Sub

#Region "Menu handlers"
        ''' <summary>
        ''' All added items share this handler. Any exception, for example from writing an export
        ''' file, is shown in a message box rather than passed on.
        ''' </summary>
        Private Sub MenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
            Try
                Dim item As DXMenuItem = CType(sender, DXMenuItem)
                ' Tag is an Object, and the string cases here must match the Tag values set in
                ' afPivot_ShowMenu exactly. Any tag not named in a case reaches Export as a
                ' string.
                Select Case item.Tag
                    Case "PrintPreview"
                        ShowPrintPreview()
                    Case "RestoreLayout"
                    Case Else
                        Export(item.Tag)
                End Select
            Catch ex As Exception
                XtraMessageBox.Show(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Each format gets a new SaveFileDialog whose only filter is that format's extension.
        ''' Cancelling the dialog exports nothing, and a tag that matches no case does nothing.
        ''' </summary>
        Private Sub Export(ByVal pType As String)

            Select Case pType

                Case "ExportXLS"
                    Dim sfd As New SaveFileDialog
                    sfd.Filter = "*.xls|*.xls"
                    If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then
                        ExportToXls(sfd.FileName)
                    End If

                Case "ExportPDF"

                    Dim sfd As New SaveFileDialog
                    sfd.Filter = "*.pdf|*.pdf"
                    If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then
                        ExportToPdf(sfd.FileName)
                    End If

                Case "ExportHTML"

                    Dim sfd As New SaveFileDialog
                    sfd.Filter = "*.html|*.html"
                    If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then
                        ExportToHtml(sfd.FileName)
                    End If

                Case "ExportMHT"

                    Dim sfd As New SaveFileDialog
                    sfd.Filter = "*.mht|*.mht"
                    If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then
                        ExportToMht(sfd.FileName)
                    End If

                Case "ExportTXT"

                    Dim sfd As New SaveFileDialog
                    sfd.Filter = "*.txt|*.txt"
                    If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then
                        ExportToText(sfd.FileName)
                    End If

            End Select

        End Sub

#End Region

        ''' <summary>
        ''' In VB the = binds tighter than And, so this is Control And (KeyCode = C). Shift or Alt
        ''' held with Ctrl+C still triggers the copy.
        ''' </summary>
        Private Sub afGrid_ProcessGridKey(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
            If e.Control And e.KeyCode = Keys.C Then
                PrepareCopyXML(e)
            End If
        End Sub

        ''' <summary>
        ''' Output is a list of Object() rows: any header rows first, then one row per selected grid
        ''' row. A plain rectangle selection and a multi-cell selection are laid out in separate
        ''' branches.
        ''' </summary>
        Private Sub PrepareCopyXML(ByVal e As KeyEventArgs)
            RaiseEvent afOnBeforeCopy()

            Dim isc As ReadOnlyCells = Cells.MultiSelection.SelectedCells
            ' With no selected cells nothing is written to the clipboard, but the key is still
            ' suppressed and afOnAfterCopy still fires.
            If (isc.Count > 0) Then
                Dim XMLList As New List(Of Object())()
                Dim Row As New List(Of Object)()

                If Not OptionsSelection.MultiSelect Then
                    ' r2 and c2 are inclusive ends: X = 2 and Width = 3 give c2 = 4, so columns 2,
                    ' 3 and 4 are copied.
                    Dim rect As Rectangle = Cells.Selection
                    Dim r2 As Integer = rect.Y + rect.Height - 1
                    Dim c2 As Integer = rect.X + rect.Width - 1

                    Dim maxColumnsCount As Integer = 0
                    Dim maxRowsCount As Integer = 0

                    ' maxRowsCount is the largest number of row fields seen at column 0 of any
                    ' selected row. maxColumnsCount is the largest number of column fields over
                    ' the selected cells. Together they set the size of the header block.
                    If OptionsBehavior.CopyToClipboardWithFieldValues Then
                        For actualRow As Integer = rect.Y To r2
                            If maxRowsCount < Cells.GetCellInfo(0, actualRow).GetRowFields().Length Then
                                maxRowsCount = Cells.GetCellInfo(0, actualRow).GetRowFields().Length
                            End If

                            For jj As Integer = rect.X To c2
                                If maxColumnsCount < Cells.GetCellInfo(jj, actualRow).GetColumnFields().Length Then
                                    maxColumnsCount = Cells.GetCellInfo(jj, actualRow).GetColumnFields().Length
                                End If
                            Next jj
                        Next actualRow

                        ' One header row per column-field level. Each starts with maxRowsCount
                        ' empty cells so its values line up above the data cells, past the
                        ' row-heading columns.
                        For hj As Integer = 0 To maxColumnsCount - 1 Step 1
                            Row.Clear()

                            For rj As Integer = 0 To maxRowsCount - 1 Step 1
                                Row.Add(Nothing)
                            Next rj

                            For actualColBox As Integer = rect.X To c2

                                ' Column fields are read at cell row 0. If a column has fewer
                                ' levels than hj, its last field is repeated: with 2 fields and 3
                                ' levels, hj = 0, 1 and 2 use fields 0, 1 and 1.
                                Dim colArray As PivotGridField() = Cells.GetCellInfo(actualColBox, 0).GetColumnFields()
                                If hj < Cells.GetCellInfo(actualColBox, 0).GetColumnFields().Length - 1 Then
                                    Row.Add(GetFieldValue(Cells.GetCellInfo(actualColBox, 0).GetColumnFields()(hj), actualColBox))

                                ElseIf colArray.Length > 0 Then
                                    Row.Add(GetFieldValue(Cells.GetCellInfo(actualColBox, 0).GetColumnFields()(Cells.GetCellInfo(actualColBox, 0).GetColumnFields().Length - 1), actualColBox))
                                Else
                                    Row.Add(Nothing)
                                End If
                            Next actualColBox
                            If Row.Count > 0 Then
                                ' ToArray copies the current contents, so Row can be cleared and
                                ' reused for the next row.
                                XMLList.Add(Row.ToArray())

                            End If

                        Next hj
                    End If
                    ' Each data row holds the row-heading values, if enabled, followed by the
                    ' DisplayText of every cell from rect.X to c2.
                    For actualRow As Integer = rect.Y To r2

                        Row.Clear()

                        If OptionsBehavior.CopyToClipboardWithFieldValues Then
                            For rj As Integer = 0 To maxRowsCount - 1 Step 1

                                ' Row fields are read at column 0, with the same
                                ' repeat-the-last-field rule as the column headers. A row with no
                                ' row fields gets empty cells.
                                Dim rowArray As PivotGridField() = Cells.GetCellInfo(0, actualRow).GetRowFields()
                                If rj < Cells.GetCellInfo(0, actualRow).GetRowFields().Length - 1 Then
                                    Row.Add(GetFieldValue(Cells.GetCellInfo(0, actualRow).GetRowFields()(rj), actualRow))

                                ElseIf rowArray.Length > 0 Then
                                    Row.Add(GetFieldValue(Cells.GetCellInfo(0, actualRow).GetRowFields()(Cells.GetCellInfo(0, actualRow).GetRowFields().Length - 1), actualRow))
                                Else
                                    Row.Add(Nothing)
                                End If

                            Next rj
                        End If
                        For actualColBox As Integer = rect.X To c2

                            Row.Add(Cells.GetCellInfo(actualColBox, actualRow).DisplayText)
                        Next actualColBox

                        If Row.Count > 0 Then
                            XMLList.Add(Row.ToArray())
                        End If

                    Next actualRow
                Else

                    ' Multi-select copies the smallest grid that covers every selected cell. Cells
                    ' in that grid that were not selected are left empty.
                    Dim selectedColumns As New List(Of Integer)()
                    Dim selectedRows As New List(Of Integer)()
                    ' selectedColumns collects the distinct X values (cell columns) and selectedRows
                    ' the distinct Y values (cell rows), in the order they are first met.
                    For i As Integer = 0 To isc.Count - 1 Step 1
                        Dim cellColumn As Integer = isc(i).X
                        If selectedColumns.Count = 0 Then
                            selectedColumns.Add(cellColumn)
                        Else
                            Dim contains As Boolean = False
                            For Each item As Integer In selectedColumns
                                If item = cellColumn Then
                                    contains = True
                                    Exit For
                                End If
                            Next
                            If Not contains Then selectedColumns.Add(cellColumn)
                        End If

                        Dim cellRow As Integer = isc(i).Y
                        If selectedRows.Count = 0 Then
                            selectedRows.Add(cellRow)
                        Else
                            Dim contains As Boolean = False
                            For Each item As Integer In selectedRows
                                If item = cellRow Then
                                    contains = True
                                    Exit For
                                End If
                            Next
                            If Not contains Then selectedRows.Add(cellRow)
                        End If
                    Next i

                    Dim maxColumnsCount As Integer = 0
                    Dim maxRowsCount As Integer = 0
                    Dim rowOrder As Integer() = selectedRows.ToArray()
                    Dim columnOrder As Integer() = selectedColumns.ToArray()

                    If OptionsBehavior.CopyToClipboardWithFieldValues Then

                        ' This measures the row-heading width over the selected rows.
                        For r As Integer = 0 To rowOrder.Length - 1 Step 1

                            ' Only the selected rows and columns are measured here, unlike the
                            ' rectangle branch, which checks every cell in the rectangle for
                            ' column fields.
                            If maxRowsCount < Cells.GetCellInfo(0, rowOrder(r)).GetRowFields().Length Then
                                maxRowsCount = Cells.GetCellInfo(0, rowOrder(r)).GetRowFields().Length
                            End If
                        Next r


                        For r As Integer = 0 To columnOrder.Length - 1 Step 1
                            If maxColumnsCount < Cells.GetCellInfo(columnOrder(r), 0).GetColumnFields().Length Then
                                maxColumnsCount = Cells.GetCellInfo(columnOrder(r), 0).GetColumnFields().Length
                            End If
                        Next r
                        For c As Integer = 0 To maxColumnsCount - 1 Step 1
                            Row.Clear()

                            For i_r As Integer = 0 To maxRowsCount - 1 Step 1
                                Row.Add(Nothing)
                            Next i_r
                            ' Sorting happens only inside this loop. So rows and columns come out
                            ' in ascending order only when at least one header row is built.
                            ' Otherwise the data loop keeps the order in which cells were first
                            ' met in the selection.
                            Array.Sort(columnOrder)
                            Array.Sort(rowOrder)
                            For hj As Integer = 0 To columnOrder.Length - 1 Step 1

                                ' Same level rule as in the rectangle branch: fields are read at
                                ' row 0, a column with fewer levels repeats its last field, and a
                                ' column with none gets an empty cell.
                                Dim colArray As PivotGridField() = Cells.GetCellInfo(columnOrder(hj), 0).GetColumnFields()
                                If c < Cells.GetCellInfo(columnOrder(hj), 0).GetColumnFields().Length - 1 Then
                                    Row.Add(GetFieldValue(Cells.GetCellInfo(columnOrder(hj), 0).GetColumnFields()(c), columnOrder(hj)))

                                ElseIf colArray.Length > 0 Then
                                    Row.Add(GetFieldValue(Cells.GetCellInfo(columnOrder(hj), 0).GetColumnFields()(Cells.GetCellInfo(columnOrder(hj), 0).GetColumnFields().Length - 1), columnOrder(hj)))
                                Else
                                    Row.Add(Nothing)
                                End If
                            Next hj

                            If Row.Count > 0 Then
                                XMLList.Add(Row.ToArray())
                            End If
                        Next c
                    End If
                    ' One output row per distinct selected row, in rowOrder, with row-heading
                    ' values first when field values are copied.
                    For r As Integer = 0 To rowOrder.Length - 1 Step 1

                        Row.Clear()
                        If OptionsBehavior.CopyToClipboardWithFieldValues Then
                            For rj As Integer = 0 To maxRowsCount - 1 Step 1
                                Dim rowArray As PivotGridField() = Cells.GetCellInfo(0, rowOrder(r)).GetRowFields()
                                If rj < Cells.GetCellInfo(0, rowOrder(r)).GetRowFields().Length - 1 Then
                                    Row.Add(GetFieldValue(Cells.GetCellInfo(0, rowOrder(r)).GetRowFields()(rj), rowOrder(r)))
                                ElseIf rowArray.Length > 0 Then
                                    Row.Add(GetFieldValue(Cells.GetCellInfo(0, rowOrder(r)).GetRowFields()(Cells.GetCellInfo(0, rowOrder(r)).GetRowFields().Length - 1), rowOrder(r)))
                                Else
                                    Row.Add(Nothing)
                                End If

                            Next rj
                        End If
                        ' For each column in columnOrder, the point is searched for in the
                        ' selection list. For a selection of (1,1) and (3,2), the output is row 1
                        ' = [text, empty] and row 2 = [empty, text].
                        Dim foundItem As Boolean = False
                        For Each hj As Integer In columnOrder

                            Dim cellPoint As New Point(hj, rowOrder(r))
                            For jc As Integer = 0 To isc.Count - 1 Step 1
                                If isc(jc).Equals(cellPoint) Then
                                    foundItem = True
                                    Exit For
                                End If
                            Next jc
                            If foundItem Then
                                Row.Add(Cells.GetCellInfo(hj, rowOrder(r)).DisplayText)
                                ' The flag is reset after each hit so the next column starts
                                ' unmatched.
                                foundItem = False
                            Else
                                Row.Add(Nothing)
                            End If
                        Next hj
                        If Row.Count > 0 Then
                            XMLList.Add(Row.ToArray())
                        End If
                    Next r

                End If
                ' The clipboard is written only when at least one row was built, and the whole
                ' list is passed in one call.
                If XMLList.Count > 0 Then
                    ClipboardData.SetXmlSpreadsheet(Nothing, XMLList)
                End If

            End If
            ' Suppressing the key press keeps Ctrl+C from also reaching the base grid's own key
            ' handling. The null check allows calling this without a key event.
            If e IsNot Nothing Then
                e.SuppressKeyPress = True
            End If

            RaiseEvent afOnAfterCopy()
        End Sub
    End Class

End Namespace
