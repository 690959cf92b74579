Imports System.IO
Imports System.Reflection
Imports Braletix.Common.Data
Imports Braletix.Common.Data.Utils
Imports Braletix.Win.Controls
Imports Braletix.Win.Controls.Utils.afGrid
Imports Braletix.Win.Data
Imports DevExpress.Data.Filtering

''' <summary>The data object, grids, navigator, lookups and data forms of 004 (W1, W2, W3, W5, W9) over the stand-in.</summary>
<Collection("Database")>
Public Class WinDataTests
    Implements IDisposable

    ''' <summary>
    ''' Forms shown by Shown are kept here so that Dispose can close them after each test.
    ''' </summary>
    Private ReadOnly gForms As New List(Of Form)
    ''' <summary>
    ''' Texts of the message boxes that the guard answered, in order, for tests to compare.
    ''' </summary>
    Private ReadOnly gBoxes As New List(Of String)
    ''' <summary>
    ''' A WinForms timer ticks only while a message loop runs, so boxes are answered during Pump or
    ''' inside a modal dialog's loop.
    ''' </summary>
    Private ReadOnly gGuard As New Windows.Forms.Timer With {.Interval = 50}
    ''' <summary>
    ''' Tests that expect a question set this to Yes before the action that asks it.
    ''' </summary>
    Private gAnswer As DialogResult = DialogResult.OK

    ''' <summary>Message boxes are answered with gAnswer and their texts kept in gBoxes.</summary>
    Public Sub New()
        ' Logs on first, because data objects load through the access layer that LogOn
        ' initialises.
        TestSession.LogOn()
        AddHandler gGuard.Tick, Sub()
                                    For Each lForm In Application.OpenForms.Cast(Of Form).ToArray()
                                        ' A message box is recognised by its private field
                                        ' msgbox_text; forms without that field are left alone.
                                        Dim lText = lForm.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                                        ' Only a visible form whose DialogResult is still None is
                                        ' answered, so each box is counted once across several
                                        ' ticks.
                                        If lText IsNot Nothing AndAlso lForm.Visible AndAlso lForm.DialogResult = DialogResult.None Then
                                            gBoxes.Add(CStr(lText.GetValue(lForm)))
                                            lForm.DialogResult = gAnswer
                                        End If
                                    Next
                                End Sub
        gGuard.Start()
    End Sub

    ''' <summary>
    ''' xUnit makes one instance of the class per test, so the timer and the forms live for one test
    ''' only.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        gGuard.Dispose()
        For Each lForm In gForms
            lForm.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' Runs queued binding, painting and timer messages before the test checks any results.
    ''' </summary>
    Private Shared Sub Pump(Optional ByVal pTimes As Integer = 5)
        For i = 1 To pTimes
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>An afDataObject as designer code makes it: columns, order, then EndInit.</summary>
    Private Shared Function DataObject(ByVal pView As String, ByVal pOrderBy As String, ParamArray pColumns As String()) As afDataObject
        Dim lObject As New afDataObject
        ' Between BeginInit and EndInit the record source is set up as a whole, the way designer
        ' code sets it up.
        CType(lObject, ComponentModel.ISupportInitialize).BeginInit()
        lObject.RecordSource.ViewName = pView
        ' Saves go to the table named after the view, e.g. stbv_Example_Persons gives
        ' stbl_Example_Persons.
        lObject.RecordSource.UniqueTable = pView.Replace("stbv_", "stbl_")
        For Each lColumn In pColumns
            ' Born becomes DateTime, Salary Decimal and IsActive Boolean; any name ending in Ref
            ' becomes Guid, and every other name String.
            lObject.RecordSource.SelectColumns.Add(lColumn, Nothing, If(lColumn = "Born", DbType.DateTime, If(lColumn = "Salary", DbType.Decimal, If(lColumn = "IsActive", DbType.Boolean, If(lColumn.EndsWith("Ref"), DbType.Guid, DbType.String)))))
        Next
        lObject.RecordSource.OrderByColumns.Add(pOrderBy)
        CType(lObject, ComponentModel.ISupportInitialize).EndInit()
        Return lObject
    End Function

    ''' <summary>
    ''' Pumping after Show makes sure the controls are created and bound before the caller uses
    ''' them.
    ''' </summary>
    Private Function Shown(Of T As Form)(ByVal pForm As T) As T
        gForms.Add(pForm)
        pForm.Show()
        Pump()
        Return pForm
    End Function

    ''' <summary>An afGrid over the data object on an afForm, shown.</summary>
    Private Function Grid(ByVal pObject As afDataObject, Optional ByVal pView As String = Nothing) As afGrid
        Dim lForm As New Braletix.Win.Forms.afForm
        Dim lGrid As New afGrid With {.Name = "cGrid", .Dock = DockStyle.Fill}
        If pView IsNot Nothing Then lGrid.MainView = lGrid.CreateView(pView)
        lGrid.DataSource = pObject
        lForm.Controls.Add(lGrid)
        Shown(lForm)
        Return lGrid
    End Function

    Private Function Persons() As Braletix.Win.Forms.afDataFormWithNavGrid
        ' LoadFrom needs the example assembly built in Debug under the repository.
        Dim lDll = Path.Combine(TestDatabase.RepositoryRoot, "examples", "Braletix.Example", "bin", "Debug", "Braletix.Example.dll")
        Return Shown(CType(Activator.CreateInstance(Assembly.LoadFrom(lDll).GetType("Braletix.Example.PersonsForm")), Braletix.Win.Forms.afDataFormWithNavGrid))
    End Function

    Private Shared Function Column(ByVal pTable As DataTable, ByVal pName As String) As String()
        ' Gives one column of every row as text, in table order.
        Return pTable.Rows.Cast(Of DataRow).Select(Function(r) r(pName).ToString()).ToArray()
    End Function

    ''' <summary>
    ''' Reads the database through a fresh record source, so the asserts see what was saved rather
    ''' than what the data objects on screen hold.
    ''' </summary>
    Private Shared Function Read(ByVal pWhere As String, ByVal pColumn As String) As String()
        Dim lSource As New afRecordSource("stbv_Example_Persons") With {.WhereClause = pWhere}
        lSource.SelectColumns.Add(pColumn)
        lSource.OrderByColumns.Add(pColumn)
        Return Column(afAccessLayer.GetData(lSource), pColumn)
    End Function

    ''' <summary>Acts once on the first shown form of type T (a modal dialog), from a timer.</summary>
    Private Shared Function WhenShown(Of T As Form)(ByVal pAction As Action(Of T)) As Windows.Forms.Timer
        Dim lTimer As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler lTimer.Tick, Sub()
                                    Dim lForm = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(f) f.Visible)
                                    If lForm IsNot Nothing Then
                                        ' The timer is stopped before the action, so the action
                                        ' runs once even if it opens another dialog of the same
                                        ' type.
                                        lTimer.Stop()
                                        pAction(lForm)
                                    End If
                                End Sub
        lTimer.Start()
        Return lTimer
    End Function

    Private Shared Function Find(Of T As Control)(ByVal pParent As Control, ByVal pName As String) As T
        ' Searches all descendants and takes the first match; a name with no match throws
        ' IndexOutOfRangeException.
        Return CType(pParent.Controls.Find(pName, True)(0), T)
    End Function

    ''' <summary>Clicks a navigator button as the user does.</summary>
    Private Shared Sub ClickNavigator(ByVal pNavigator As afDataNavigatorControl, ByVal pTag As String)
        ' Each navigator Button carries a DevExpress navigator button in its Tag, and that
        ' button's own Tag names the action; First throws if no Tag matches.
        Dim lButton = pNavigator.cDataNavigator.Controls(0).Controls.OfType(Of Button)().First(Function(b) Equals(CType(b.Tag, DevExpress.XtraEditors.NavigatorButtonBase).Tag, pTag))
        lButton.PerformClick()
        Pump()
    End Sub

    <Fact>
    Public Sub GridOverDataObjectShowsRowsAndSavesAddsAndDeletesThem()
        ' Ordered by LastName, so the row handles follow last names.
        Dim lPersons = DataObject("stbv_Example_Persons", "LastName", "FirstName", "LastName", "DepartmentRef")
        Dim lView = CType(Grid(lPersons).MainView, afGridView)
        Assert.Equal({"Berg", "Dahl", "Eke", "Lind"}, Enumerable.Range(0, lView.RowCount).Select(Function(i) lView.GetRowCellValue(i, "LastName").ToString()))
        Dim lSaves As Integer
        AddHandler lPersons.AfterSave, Sub() lSaves += 1

        ' Handle 1 is the second row by last name; UpdateCurrentRow must save the edit at once, as
        ' the Read that follows shows.
        lView.FocusedRowHandle = 1
        lView.SetRowCellValue(1, "FirstName", "Caius")
        Assert.True(lView.UpdateCurrentRow())
        Assert.Equal({"Caius"}, Read("LastName = 'Dahl'", "FirstName"))

        ' AddNewRow focuses the new row, so its values are set through FocusedRowHandle.
        lView.AddNewRow()
        lView.SetRowCellValue(lView.FocusedRowHandle, "FirstName", "Gry")
        lView.SetRowCellValue(lView.FocusedRowHandle, "LastName", "Added")
        Assert.True(lView.UpdateCurrentRow())
        Assert.Equal({"Gry"}, Read("LastName = 'Added'", "FirstName"))
        ' One save comes from the edit and one from the insert.
        Assert.Equal(2, lSaves)

        ' Find gives the position of the added row, and RemoveAt deletes that row from the
        ' database too.
        lPersons.RemoveAt(lPersons.Find("LastName", "Added"))
        ' Row 1 gets its original first name back, so later tests see the data as it was.
        lView.FocusedRowHandle = 1
        lView.SetRowCellValue(1, "FirstName", "Cai")
        lView.UpdateCurrentRow()
        Assert.Empty(Read("LastName = 'Added'", "FirstName"))
        Assert.Equal({"Cai"}, Read("LastName = 'Dahl'", "FirstName"))

        ' A child object reloads with its master's current row.
        Dim lDepartments = DataObject("stbv_Example_Departments", "Name", "Name")
        Dim lMembers = DataObject("stbv_Example_Persons", "FirstName", "FirstName")
        ' The child reloads filtered on DepartmentRef equal to the master's current PrimKey.
        lMembers.MasterDataSource = lDepartments
        lMembers.LinkFields = {New Braletix.Win.Data.Utils.MasterChild With {.Master = "PrimKey", .Child = "DepartmentRef"}}
        Grid(lMembers)
        lDepartments.RefreshDataSource()
        Assert.Equal({"Bo", "Cai"}, Column(CType(lMembers.DataSource, DataTable), "FirstName"))
        ' Moving the master's position reloads the child with the persons of the department that
        ' was found.
        lDepartments.Position = lDepartments.Find("Name", "Sales")
        Assert.Equal({"Ada"}, Column(CType(lMembers.DataSource, DataTable), "FirstName"))
    End Sub

    <Fact>
    Public Sub GridSortFilterRowAndPasteAppendGoToTheDatabase()
        Dim lPersons = DataObject("stbv_Example_Persons", "LastName", "FirstName", "LastName")
        Dim lGrid = Grid(lPersons)
        Dim lView = CType(lGrid.MainView, afGridView)

        ' The view's sort becomes the record source's ORDER BY, and the rows reload from the
        ' database.
        lView.Columns("FirstName").SortOrder = DevExpress.Data.ColumnSortOrder.Descending
        Assert.Equal("FirstName", lPersons.RecordSource.OrderByColumns(0).Name)
        Assert.Equal(eDescAsc.Desc, lPersons.RecordSource.OrderByColumns(0).Direction)
        Assert.Equal("Dina", lView.GetRowCellValue(0, "FirstName"))

        ' The pattern Da% is sent as a contains match, with % added at both ends.
        lView.ActiveFilterString = "[LastName] Like 'Da%'"
        Assert.Equal("[LastName] Like '%Da%'", lPersons.RecordSource.FilterString)
        Assert.Equal(1, lView.RowCount)
        lView.ActiveFilterString = Nothing

        ' Copy two rows, paste them as new rows: one BulkCopy into the table.
        lView.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.RowSelect
        lView.ClearSelection()
        lView.SelectRow(0)
        lView.SelectRow(1)
        lGrid.afGridPopupMenu.Manager.Items("Copy" & lGrid.Name).PerformClick()
        ' Paste Append adds the copied rows as new rows, so the count goes from 4 to 6.
        lGrid.afGridPopupMenu.Manager.Items("PasteAppend" & lGrid.Name).PerformClick()
        Try
            Assert.Equal(6, lView.RowCount)
            ' Distinct is needed because each copied first name now appears twice.
            Assert.Equal({"Cai", "Dina"}, Read("LastName IN ('Dahl', 'Eke')", "FirstName").Distinct())
            Assert.Equal(2, Read("LastName = 'Eke'", "FirstName").Length)

            ' Find and replace over the whole grid saves each changed row.
            lView.ClearSelection()
            ' The Replace item shows its dialog modally, so WhenShown fills it in, replaces every
            ' match and closes it.
            Using WhenShown(Of Braletix.Win.afFindAndReplaceDlg)(Sub(d)
                                                       Find(Of DevExpress.XtraEditors.TextEdit)(d, "cFindBox").EditValue = "Eke"
                                                       Find(Of DevExpress.XtraEditors.TextEdit)(d, "cReplaceBox").EditValue = "Eek"
                                                       Find(Of Button)(d, "cButtonReplaceAll").PerformClick()
                                                       d.Close()
                                                   End Sub)
                lGrid.afGridPopupMenu.Manager.Items("Replace" & lGrid.Name).PerformClick()
            End Using
            Assert.Equal(2, Read("LastName = 'Eek'", "FirstName").Length)
            ' Exactly one box, the completion notice, must have appeared.
            Assert.Equal({"Replace operation complete"}, gBoxes)
        Finally
            ' Keys of the test data start with e0000000, so only rows the test added are deleted.
            For Each lKey In Read("LastName IN ('Dahl', 'Eke', 'Eek')", "PrimKey").Where(Function(k) Not k.StartsWith("e0000000"))
                afAccessLayer.DelData("stbl_Example_Persons", lKey)
            Next
            ' The row renamed by the replace gets its last name back, whether or not an assert
            ' failed.
            afAccessLayer.PutData("stbv_Example_Persons", New List(Of KeyValuePair(Of String, Object)) From {New KeyValuePair(Of String, Object)("LastName", "Eke")}, "e0000000-0000-0000-0000-000000000004", Nothing, Nothing, "stbl_Example_Persons")
        End Try

        ' The banded grid sorts in the database too.
        Dim lBanded = CType(Grid(DataObject("stbv_Example_Persons", "LastName", "FirstName", "LastName"), "afBandedGridView").MainView, Utils.afBandedGrid.afBandedGridView)
        ' The banded view must also send its sort to the database.
        lBanded.Columns("FirstName").SortOrder = DevExpress.Data.ColumnSortOrder.Descending
        Assert.Equal("Dina", lBanded.GetRowCellValue(0, "FirstName"))
    End Sub

    <Fact>
    Public Sub GridMenuSwitchesTheSelectionModeAndDeletesTheRowsOfTheIndicator()
        ' Five extra rows share one last name, so deletions can be counted without touching the
        ' test data.
        For Each lFirstName In {"Gone", "Went", "Left", "Fled", "Quit"}
            afAccessLayer.AddData("stbv_Example_Persons", New List(Of KeyValuePair(Of String, Object)) From {New KeyValuePair(Of String, Object)("FirstName", lFirstName), New KeyValuePair(Of String, Object)("LastName", "Zed")}, Nothing, "stbl_Example_Persons")
        Next
        Dim lPersons = DataObject("stbv_Example_Persons", "LastName", "FirstName", "LastName")
        Dim lGrid = Grid(lPersons)
        Dim lView = CType(lGrid.MainView, afGridView)
        Dim lItems = lGrid.afGridPopupMenu.Manager.Items
        Dim lSurface = lGrid.Controls.OfType(Of DataGridView)().First()
        Dim lClick = Sub(pButton As MouseButtons, pColumn As Integer, pRow As Integer)
                         Dim lCell = lSurface.GetCellDisplayRectangle(pColumn, pRow, False)
                         ' The click lands two pixels inside the cell; column -1 is the row
                         ' indicator.
                         GetType(DataGridView).GetMethod("OnMouseDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(lSurface, {New MouseEventArgs(pButton, 1, lCell.X + 2, lCell.Y + 2, 0)})
                     End Sub
        lItems("EnableRowSelection" & lGrid.Name).PerformClick()
        Assert.Equal(DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.RowSelect, lView.OptionsSelection.MultiSelectMode)
        ' On a form without a BarManager the menu and its items share the grid's own manager.
        Dim lPlainGrid As New afGrid With {.Name = "cPlainGrid", .DataSource = DataObject("stbv_Example_Persons", "LastName", "LastName")}
        ' A plain Form has no BarManager, yet the grid must still offer a Delete item through its
        ' own manager.
        Shown(New Form).Controls.Add(lPlainGrid)
        Assert.NotNull(lPlainGrid.afGridPopupMenu.Manager.Items("Delete" & lPlainGrid.Name))

        ' Sorted the other way, the view's first row is a Zed while the table's is Berg: the Delete key, then the menu's Delete, take the selected row.
        lPersons.Sort = "LastName DESC"
        Pump()
        gAnswer = DialogResult.Yes
        ' The Delete key goes through the protected RaiseKeyDown and then the menu item is
        ' clicked; each removes the selected row, and the guard answers Yes to the confirmation.
        For Each lDelete In New Action() {Sub() GetType(DevExpress.XtraGrid.Views.Base.BaseView).GetMethod("RaiseKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(lView, {New KeyEventArgs(Keys.Delete)}), Sub() lItems("Delete" & lGrid.Name).PerformClick()}
            lView.ClearSelection()
            lView.SelectRow(0)
            lDelete()
        Next
        ' Two of the five added rows are gone, and the four original rows remain.
        Assert.Equal(3, Read("LastName = 'Zed'", "FirstName").Length)
        Assert.Equal(4, Read("LastName <> 'Zed'", "FirstName").Length)
        lPersons.Sort = "LastName ASC"
        Pump()

        ' Two rows that the surface selected stay selected on a right click on a cell of one of them; Delete takes both.
        lView.ClearSelection()
        ' The last two view rows, both added ones, are selected on the surface itself, as a user's
        ' shift-click would do.
        lSurface.Rows(lView.RowCount - 1).Selected = True
        lSurface.Rows(lView.RowCount - 2).Selected = True
        ' A right click on a cell of a row that is already selected keeps both rows selected.
        lClick(MouseButtons.Right, 0, lView.RowCount - 1)
        gAnswer = DialogResult.Yes
        lItems("Delete" & lGrid.Name).PerformClick()
        Assert.Single(Read("LastName = 'Zed'", "FirstName"))

        lItems("EnableBlockSelection" & lGrid.Name).PerformClick()
        Assert.Equal(DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CellSelect, lView.OptionsSelection.MultiSelectMode)

        ' A left click on the indicator of the row that holds the selected cell selects the whole row.
        lView.ClearSelection()
        lView.SelectCell(0, lView.Columns("FirstName"))
        ' In cell selection, a left click on row 0's indicator selects all of its visible cells.
        lClick(MouseButtons.Left, -1, 0)
        Assert.Equal(lView.VisibleColumns.Count, lView.GetSelectedCells().Length)

        ' A cell of the first row is selected; a right click on another row's indicator, then Delete: that row goes, not the first.
        lView.ClearSelection()
        lView.SelectCell(0, lView.Columns("FirstName"))
        ' The right click moves the selection to the last row, so Delete removes that row and not
        ' row 0.
        lClick(MouseButtons.Right, -1, lView.RowCount - 1)
        lItems("Delete" & lGrid.Name).PerformClick()
        Assert.Empty(Read("LastName = 'Zed'", "FirstName"))
        Assert.Equal(4, lView.RowCount)
    End Sub

    <Fact>
    Public Sub GridCopyAndPasteOverCellsSaveEachRow()
        Dim lPersons = DataObject("stbv_Example_Persons", "LastName", "FirstName", "LastName")
        Dim lGrid = Grid(lPersons)
        Dim lView = CType(lGrid.MainView, afGridView)
        ' Selecting both name cells of each row builds a two-column block.
        Dim lSelect = Sub(pRows As Integer())
                          lView.ClearSelection()
                          For Each lRow In pRows
                              lView.SelectCell(lRow, lView.Columns("FirstName"))
                              lView.SelectCell(lRow, lView.Columns("LastName"))
                          Next
                      End Sub
        Try
            ' In cell selection (the default) a block of Bo Berg and Cai Dahl is copied and pasted
            ' over the focused row and the one below it: the other row is saved at once, the
            ' focused one as an edited row is, here before Paste Append adds the block anew.
            lSelect({0, 1})
            lGrid.afGridPopupMenu.Manager.Items("Copy" & lGrid.Name).PerformClick()
            ' The paste starts at the focused row, so the two copied rows go over rows 2 and 3.
            lView.FocusedRowHandle = 2
            lSelect({2, 3})
            lGrid.afGridPopupMenu.Manager.Items("Paste" & lGrid.Name).PerformClick()
            ' Row 2 takes the first copied person and row 3 the second, so the second person's
            ' last name now has two rows with the same first name.
            Assert.Equal({"Cai", "Cai"}, Read("LastName = 'Dahl'", "FirstName"))
            lGrid.afGridPopupMenu.Manager.Items("PasteAppend" & lGrid.Name).PerformClick()
            ' Row 2 now copies the first person, and the append adds that person again, giving
            ' three.
            Assert.Equal({"Bo", "Bo", "Bo"}, Read("LastName = 'Berg'", "FirstName"))

            ' The banded grid appends the block as well.
            Dim lBanded = Grid(DataObject("stbv_Example_Persons", "LastName", "FirstName", "LastName"), "afBandedGridView")
            ' The clipboard still holds the same block, so the banded grid's append gives the
            ' second person a fourth row.
            lBanded.afGridPopupMenu.Manager.Items("PasteAppend" & lBanded.Name).PerformClick()
            Assert.Equal({"Cai", "Cai", "Cai", "Cai"}, Read("LastName = 'Dahl'", "FirstName"))
        Finally
            ' Rows that the test added are deleted, and then the two original rows that Paste
            ' overwrote are restored.
            For Each lKey In Read("LastName IN ('Berg', 'Dahl')", "PrimKey").Where(Function(k) Not k.StartsWith("e0000000"))
                afAccessLayer.DelData("stbl_Example_Persons", lKey)
            Next
            ' Each entry holds the key, first name and last name of one overwritten row.
            For Each lPerson In {({"e0000000-0000-0000-0000-000000000004", "Dina", "Eke"}), ({"e0000000-0000-0000-0000-000000000001", "Ada", "Lind"})}
                afAccessLayer.PutData("stbv_Example_Persons", New List(Of KeyValuePair(Of String, Object)) From {New KeyValuePair(Of String, Object)("FirstName", lPerson(1)), New KeyValuePair(Of String, Object)("LastName", lPerson(2))}, lPerson(0), Nothing, Nothing, "stbl_Example_Persons")
            Next
        End Try
    End Sub

    <Fact>
    Public Sub NavigatorDialogsChangeWhatIsLoaded()
        Dim lForm = Persons()
        Dim lNavigator = lForm.DataNavigator
        Dim lPersons = lNavigator.DataSource
        Assert.Equal(4, lPersons.Count)

        ' The dialog is modal, so it is filled in from the timer before the navigator click
        ' returns.
        Using WhenShown(Of Braletix.Win.Controls.Utils.afDataNavigator.SetMaxRecords)(
                Sub(d)
                    Find(Of DevExpress.XtraEditors.TextEdit)(d, "cMaxRecords").EditValue = "2"
                    Find(Of Button)(d, "OK_Button").PerformClick()
                End Sub)
            ClickNavigator(lNavigator, "SetMaxRecords")
        End Using
        Assert.Equal(2, lPersons.RecordSource.MaxRecords)
        Assert.Equal(2, lPersons.Count)
        ' The value -1 removes the limit, so the next reload brings back all four rows.
        lPersons.RecordSource.MaxRecords = -1

        Using WhenShown(Of Braletix.Win.Controls.Utils.afDataNavigator.SetSortOrder)(
                Sub(d)
                    Find(Of DevExpress.XtraEditors.LookUpEdit)(d, "cSortBy1").Text = "First name"
                    ' Index 1 is descending, as the expected order shows.
                    Find(Of DevExpress.XtraEditors.RadioGroup)(d, "cSortBy1AscDesc").SelectedIndex = 1
                    Find(Of Button)(d, "OK_Button").PerformClick()
                End Sub)
            ClickNavigator(lNavigator, "SetSortOrder")
        End Using
        Assert.Equal({"Dina", "Cai", "Bo", "Ada"}, Column(CType(lPersons.DataSource, DataTable), "FirstName"))

        Dim lSearch = lNavigator.cSearch
        lSearch.EditValue = "lind"
        ' Enter goes through the protected OnKeyDown, and the lowercase text still finds one
        ' person.
        lSearch.GetType().GetMethod("OnKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(lSearch, {New KeyEventArgs(Keys.Enter)})
        Assert.Equal({"Ada"}, Column(CType(lPersons.DataSource, DataTable), "FirstName"))

        Dim lCreatedBy As String = Nothing
        Using WhenShown(Of Braletix.Win.Data.Utils.SystemInfoDlg)(Sub(d)
                                                                       ' The label is read before Close, while the dialog
                                                                       ' is still open.
                                                                       lCreatedBy = Find(Of Control)(d, "cCreatedByName").Text
                                                                       d.Close()
                                                                   End Sub)
            ClickNavigator(lNavigator, "Info")
        End Using
        Assert.Equal("Vera Velrevan", lCreatedBy)

        ' On an afForm that is not an afDataForm, Reload reloads and shows no error.
        Dim lOnForm As New afDataNavigatorControl With {.DataSource = DataObject("stbv_Example_Persons", "LastName", "FirstName")}
        Shown(New Braletix.Win.Forms.afForm).Controls.Add(lOnForm)
        lOnForm.DataSource.RecordSource.WhereClause = "LastName = 'Lind'"
        ClickNavigator(lOnForm, "Reload")
        Assert.Equal({"Ada"}, Column(CType(lOnForm.DataSource.DataSource, DataTable), "FirstName"))
        ' No message box may have appeared anywhere in this test.
        Assert.Empty(gBoxes)
    End Sub

    <Fact>
    Public Sub TheSavedDefaultFilterIsAppliedWhenTheFormOpens()
        Dim lForm = Persons()
        Try
            ' Saved as the label shows it, with the field's alias.
            lForm.DataNavigator.DataSource.RecordSource.FilterString = "[LastName] Like '%Ber%'"
            gAnswer = DialogResult.Yes
            ' Saving asks for confirmation, which the guard answers with Yes.
            ClickNavigator(lForm.DataNavigator, "SetDefaultFilter")
            lForm.Close()

            Dim lNavigator = Persons().DataNavigator
            Dim lPersons = lNavigator.DataSource
            ' The reopened form loads with the saved filter already applied.
            Assert.Equal({"Bo"}, Column(CType(lPersons.DataSource, DataTable), "FirstName"))
            ClickNavigator(lNavigator, "Reload")
            ' Reload shows one box, and the filter is still applied afterwards.
            Assert.Equal(1, gBoxes.Count)
            Assert.Equal({"Bo"}, Column(CType(lPersons.DataSource, DataTable), "FirstName"))
        Finally
            ' Clears the saved filter, so later tests open the form unfiltered.
            Dim lReset As New afProcedureCall("sstp_WinClient_UserSetting_SetDefaultFilter")
            lReset.Parameters.Add("Filter", "")
            lReset.Parameters.Add("Project", "Braletix.Example")
            lReset.Parameters.Add("Form", "PersonsForm")
            afAccessLayer.ExecProcedure(lReset)
        End Try
    End Sub

    <Fact>
    Public Sub LookupsShowTheirRecordSource()
        Dim lDepartments = DataObject("stbv_Example_Departments", "Name", "Name")
        ' The data object is loaded before the lookups bind to it.
        lDepartments.RefreshDataSource()
        Dim lForm = Shown(New Form)
        Dim lLookup As New afLookupEdit
        lForm.Controls.Add(lLookup)
        lLookup.Properties.DataSource = lDepartments
        lLookup.Properties.ValueMember = "PrimKey"
        lLookup.Properties.DisplayMember = "Name"
        ' The Guid is matched through ValueMember, and the text shown is its Name.
        lLookup.EditValue = New Guid("d0000000-0000-0000-0000-000000000003")
        Assert.Equal("Support", lLookup.Text)
        Dim lGridLookupEdit As New afGridLookupEdit
        lForm.Controls.Add(lGridLookupEdit)
        lGridLookupEdit.Properties.DataSource = lDepartments
        lGridLookupEdit.Properties.ValueMember = "PrimKey"
        lGridLookupEdit.Properties.DisplayMember = "Name"
        lGridLookupEdit.EditValue = New Guid("d0000000-0000-0000-0000-000000000003")
        Assert.Equal("Support", lGridLookupEdit.Text)

        Dim lCombo As New Braletix.Win.Controls.Utils.afComboBox.afComboBoxRepositoryItem
        lCombo.RecordSource.ViewName = "stbv_Example_Departments"
        lCombo.RecordSource.SelectColumns.Add("Name")
        lCombo.RecordSource.OrderByColumns.Add("Name")
        lCombo.LoadData()
        Assert.Equal({"Engineering", "Sales", "Support"}, lCombo.Items.Cast(Of Object).Select(Function(i) i.ToString()))

        Dim lGridLookup As New afGridLookup
        lForm.Controls.Add(lGridLookup)
        lGridLookup.Properties.RecordSource.ViewName = "stbv_Example_Departments"
        lGridLookup.Properties.RecordSource.SelectColumns.Add("Name")
        lGridLookup.Properties.ValueMember = "Name"
        ' ReloadContainer builds and loads the grid inside the lookup, which is named afGrid1.
        lGridLookup.Properties.ReloadContainer()
        Dim lPicked As Object = Nothing
        AddHandler lGridLookup.EditValueChangedAf, Sub(s, e) lPicked = e.Value
        Dim lView = CType(Find(Of DevExpress.XtraGrid.GridControl)(lGridLookup.Properties.LookupContainer, "afGrid1").MainView, DevExpress.XtraGrid.Views.Grid.GridView)
        Assert.Equal(3, lView.RowCount)
        lView.FocusedRowHandle = 1
        ' Return on key up picks the focused row: EditValue becomes its Name, and the event passes
        ' the DataRow itself.
        GetType(DevExpress.XtraGrid.Views.Base.BaseView).GetMethod("RaiseKeyUp", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(lView, {New KeyEventArgs(Keys.Return)})
        Assert.Equal(lView.GetRowCellValue(1, "Name"), lGridLookup.EditValue)
        Assert.Same(lView.GetDataRow(1), lPicked)
    End Sub

    <Fact>
    Public Sub DataFormMarksTheRecordDirtySavesItAndPromptsWhenSavingFails()
        Dim lForm = Persons()
        Dim lFirstName = Find(Of DevExpress.XtraEditors.TextEdit)(lForm, "cFirstName")
        Assert.False(lForm.gDirtyIndicator.IsDirty)
        Dim lSave = Find(Of Button)(lForm, "cDirtyIndicatorButton")
        ' Typing into the inner text box, Controls(0), is what the form's dirty tracking sees.
        lFirstName.Controls(0).Text = "Boris"
        Try
            Assert.True(lForm.gDirtyIndicator.IsDirty)
            Assert.True(lSave.Visible)
            ' ValidateChildren writes the typed text into the bound row before the save.
            lForm.ValidateChildren()
            lSave.PerformClick()
            Assert.False(lForm.gDirtyIndicator.IsDirty)
            Assert.Equal({"Boris"}, Read("LastName = 'Berg'", "FirstName"))

            ' A typed change the database refuses (Email is unique) asks whether to drop it;
            ' Yes drops it.
            Dim lRow = lForm.DataNavigator.DataSource.CurrentRow
            ' Another person already has this email, so the save must fail.
            Find(Of DevExpress.XtraEditors.TextEdit)(lForm, "cEmail").Controls(0).Text = "ada.lind@example.com"
            lForm.ValidateChildren()
            gAnswer = DialogResult.Yes
            ' The failed save asks whether to drop the change; Yes restores the stored email in
            ' the editor, the row and the database.
            lForm.SaveCurrentRecord()
            Pump()
            Assert.Single(gBoxes)
            Assert.Equal("bo.berg@example.com", Find(Of DevExpress.XtraEditors.TextEdit)(lForm, "cEmail").Text)
            Assert.Equal("bo.berg@example.com", lRow("Email"))
            Assert.Equal({"bo.berg@example.com"}, Read("LastName = 'Berg'", "Email"))
        Finally
            ' The first name is restored the same way, even if an assert failed.
            lFirstName.Controls(0).Text = "Bo"
            lForm.ValidateChildren()
            lForm.SaveCurrentRecord()
        End Try
        Assert.Equal({"Bo"}, Read("LastName = 'Berg'", "FirstName"))
    End Sub

    <Fact>
    Public Sub DataFormFieldMenuCopiesPastesAndFiltersFor()
        Dim lForm = Persons()
        Dim lItems = lForm.afContextMenu.Manager.Items
        ' A right mouse down and up open the field's menu; SelectAll lets Copy and Paste act on
        ' the whole text of the field.
        Dim lMenuOf = Function(pName As String) As DevExpress.XtraEditors.TextEdit
                          Dim lEdit = Find(Of DevExpress.XtraEditors.TextEdit)(lForm, pName)
                          For Each lEvent In {"OnMouseDown", "OnMouseUp"}
                              GetType(Control).GetMethod(lEvent, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(lEdit, {New MouseEventArgs(MouseButtons.Right, 1, 2, 2, 0)})
                          Next
                          Pump()
                          If TypeOf lEdit IsNot DevExpress.XtraEditors.LookUpEdit Then lEdit.SelectAll()
                          Return lEdit
                      End Function
        ' Copy and Paste act on the field whose menu it is.
        lMenuOf("cFirstName")
        lItems("cCMCopy").PerformClick()
        Dim lLastName = lMenuOf("cLastName")
        ' Paste acts on the field whose menu was opened last.
        lItems("cCMPaste").PerformClick()
        Assert.Equal("Bo", lLastName.Text)
        lLastName.Text = "Berg"

        ' Text typed into Filter For (in the third menu shown) filters the field when the menu closes.
        lMenuOf("cFirstName")
        ' The popup's private strip holds exactly one hosted control, the Filter For box; Single
        ' throws otherwise.
        Dim lMenu = CType(GetType(DevExpress.XtraBars.PopupMenu).GetField("menu", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(lForm.afContextMenu), ContextMenuStrip)
        Dim lFilterFor = CType(lMenu.Items.OfType(Of ToolStripControlHost)().Single().Control, DevExpress.XtraEditors.TextEdit)
        ' The box must have focus for the typed text to be applied when the menu hides.
        lFilterFor.Controls(0).Focus()
        lFilterFor.Controls(0).Text = "Ca"
        lForm.afContextMenu.HidePopup()
        Pump()
        Assert.Equal({"Cai"}, Column(CType(lForm.DataNavigator.DataSource.DataSource, DataTable), "FirstName"))
        ' Filter By Selection on a Guid field gives no term, so the filter stays.
        Dim lFilter = lForm.DataNavigator.DataSource.RecordSource.FilterString
        lMenuOf("cDepartment")
        ' The department field holds a Guid, so Filter By Selection adds no term.
        lItems("cCMFilterBy").PerformClick()
        Assert.Equal(lFilter, lForm.DataNavigator.DataSource.RecordSource.FilterString)
    End Sub

    Private Shared Function Rule(ByVal pName As String, ParamArray pArguments As Object()) As String
        ' Calls a private static rule of afGridView by name through reflection.
        Return CStr(GetType(afGridView).GetMethod(pName, BindingFlags.Static Or BindingFlags.NonPublic).Invoke(Nothing, pArguments))
    End Function

    <Fact>
    Public Sub RelativeDateFiltersBecomeDaysAndRanges()
        Dim lToday = Date.Today
        ' DayOfWeek counts from Sunday as 0, so on a Wednesday (3) this adds -2 and gives that
        ' week's Monday.
        Dim lMonday = lToday.AddDays(1 - lToday.DayOfWeek)
        Assert.Equal("[Born] = '" & lToday.AddDays(-1).ToString("yyyyMMdd") & "'", Rule("GetBinaryFunctionFilter", "Born", FunctionOperatorType.LocalDateTimeYesterday, BinaryOperatorType.Equal))
        Assert.Equal("[Born] >= '" & lToday.ToString("yyyy") & "0101'", Rule("GetBinaryFunctionFilter", "Born", FunctionOperatorType.LocalDateTimeThisYear, BinaryOperatorType.GreaterOrEqual))
        ' A function that is not a date function gives no term.
        Assert.Equal("", Rule("GetBinaryFunctionFilter", "Born", FunctionOperatorType.Upper, BinaryOperatorType.Equal))
        ' The range runs from the Monday before, inclusive, to this Monday, exclusive: if Monday
        ' is the 13th, it runs from the 6th to the 13th.
        Assert.Equal("(Born>='" & lMonday.AddDays(-7).ToString("yyyyMMdd") & "' and Born<'" & lMonday.ToString("yyyyMMdd") & "')", Rule("GetDateFilter", FunctionOperatorType.IsOutlookIntervalLastWeek, "Born"))
        Assert.Equal("Born<'" & lToday.ToString("yyyy") & "0101'", Rule("GetDateFilter", FunctionOperatorType.IsOutlookIntervalPriorThisYear, "Born"))
        ' A single condition on a date column keeps its operator.
        Dim lPersons = DataObject("stbv_Example_Persons", "Born", "Born")
        lPersons.RefreshDataSource()
        Dim lFilterQuery = GetType(afGridViewDataController).GetMethod("FilterQuery", BindingFlags.Static Or BindingFlags.NonPublic)
        Assert.Equal("Born>'20200101'", lFilterQuery.Invoke(Nothing, {New BinaryOperator("Born", New Date(2020, 1, 1), BinaryOperatorType.Greater), lPersons, ""}))
        ' Reflection wraps the thrown exception in a TargetInvocationException, so the real one is
        ' the inner exception.
        Dim lError = Assert.Throws(Of TargetInvocationException)(Function() Rule("GetDateFilter", FunctionOperatorType.Upper, "Born"))
        Assert.IsType(Of NotSupportedException)(lError.InnerException)
    End Sub

    <Fact>
    Public Sub FilterRowValuesBecomeSqlByColumnType()
        Dim lPersons = DataObject("stbv_Example_Persons", "LastName", "FirstName", "Born", "Salary", "IsActive")
        Dim lView = CType(Grid(lPersons).MainView, afGridView)
        lView.ActiveFilterString = "[Born] = #1991-11-03#"
        ' A date equality becomes a comparison with the day written as yyyyMMdd.
        Assert.Equal("Born='19911103'", lPersons.RecordSource.FilterString)
        lView.ActiveFilterString = "[Salary] > 50000.0 And [FirstName] Like 'Ad%'"
        ' The number keeps its operator and its dot, and Like becomes a contains match.
        Assert.Equal("Salary>50000.0 And [FirstName] Like '%Ad%'", lPersons.RecordSource.FilterString)
        Assert.Equal(1, lView.RowCount)
        lView.ActiveFilterString = "[SearchColumn] Like 'Lind'"
        Assert.Equal("[SearchColumn] Like '%Lind%'", lPersons.RecordSource.FilterString)
        Assert.Equal(1, lView.RowCount)
        ' In a nested group a numeric comparison keeps its operator and a date match is the day.
        lView.ActiveFilterString = "[FirstName] Like 'Ad%' And ([Salary] > 50000.0 Or [Born] Like '1991-11-03')"
        ' Inside a group, a Like on a date becomes one day: 19911103 inclusive to 19911104
        ' exclusive.
        Assert.Equal("[FirstName] Like '%Ad%' And (Salary>50000.0 Or (Born >= '19911103' AND Born < '19911104'))", lPersons.RecordSource.FilterString)
        ' The banded view keeps a single date condition's operator.
        Dim lBanded = CType(Grid(DataObject("stbv_Example_Persons", "LastName", "FirstName", "Born"), "afBandedGridView").MainView, Utils.afBandedGrid.afBandedGridView)
        lBanded.ActiveFilterString = "[Born] > #1991-01-01#"
        Assert.Equal("Born>'19910101'", CType(lBanded.DataSource, afDataObject).RecordSource.FilterString)

        ' Both views over a plain table leave the filter to the view.
        Dim lTable As New DataTable()
        lTable.Columns.Add("Name", GetType(String))
        lTable.Columns.Add("Born", GetType(Date))
        lTable.Rows.Add("Ada", Date.Today)
        lTable.Rows.Add("Bo", Date.Today.AddYears(-1))
        ' Over a plain DataTable the view filters in memory, and the date condition leaves one of
        ' the two rows.
        For Each lViewName In {"afGridView", "afBandedGridView"}
            Dim lPlain As New afGrid With {.Name = "cPlain", .Dock = DockStyle.Fill}
            lPlain.MainView = lPlain.CreateView(lViewName)
            lPlain.DataSource = lTable
            Shown(New Form).Controls.Add(lPlain)
            Dim lPlainView = CType(lPlain.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
            lPlainView.ActiveFilterString = "[Name] = 'Ada' And [Born] > #2000-01-01#"
            Assert.Equal(1, lPlainView.RowCount)
            ' The view must accept this interval function without throwing; its result is not
            ' checked.
            lPlainView.ActiveFilterString = "IsOutlookIntervalToday([Born])"
        Next
    End Sub

    <Fact>
    Public Sub FilterBySelectionAddsTheFocusedValue()
        Dim lPersons = DataObject("stbv_Example_Persons", "LastName", "LastName", "DepartmentRef")
        Dim lGrid = Grid(lPersons)
        Dim lView = CType(lGrid.MainView, afGridView)
        lView.FocusedColumn = lView.Columns("LastName")
        ' The term comes from the focused column's value in the focused row.
        lGrid.afGridPopupMenu.Manager.Items("FilterBySelection" & lGrid.Name).PerformClick()
        Dim lFilter = lPersons.RecordSource.FilterString
        Assert.Equal({"Berg"}, Column(CType(lPersons.DataSource, DataTable), "LastName"))
        ' A Guid value gives no term, so the filter stays as it is.
        lView.FocusedColumn = lView.Columns("DepartmentRef")
        lGrid.afGridPopupMenu.Manager.Items("FilterBySelection" & lGrid.Name).PerformClick()
        Assert.Equal(lFilter, lPersons.RecordSource.FilterString)
        Assert.Equal(1, lView.RowCount)
        ' A double is written with a dot whatever the culture.
        lPersons.RecordSource.SelectColumns.Add("Rate", Nothing, DbType.Double)
        Dim lCulture = Threading.Thread.CurrentThread.CurrentCulture
        Try
            ' nb-NO uses a comma for decimals, so this proves the value is written with a dot.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("nb-NO")
            Assert.Equal("Rate= 1.5", GetType(afGrid).GetMethod("BuildFilter", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(lGrid, {"Rate", 1.5, False}))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = lCulture
        End Try
    End Sub

    <Fact>
    Public Sub GridSortAndGroupBecomeTheOrderBy()
        Dim lPersons = DataObject("stbv_Example_Persons", "LastName", "FirstName", "LastName", "IsActive")
        Dim lView = CType(Grid(lPersons).MainView, afGridView)
        ' A column grouped after another is sorted leads the sort.
        lView.Columns("FirstName").SortOrder = DevExpress.Data.ColumnSortOrder.Descending
        ' Grouping puts IsActive first in the ORDER BY, ahead of the earlier FirstName sort.
        lView.Columns("IsActive").GroupIndex = 0
        Assert.Equal({"IsActive Asc", "FirstName Desc"}, lPersons.RecordSource.OrderByColumns.Select(Function(c) c.Name & If(c.Direction = eDescAsc.Desc, " Desc", " Asc")))
        Assert.Equal({"Cai", "Dina", "Bo", "Ada"}, Column(CType(lPersons.DataSource, DataTable), "FirstName"))

        ' With no grid sort the data object keeps the order it has.
        lView.SortInfo.Clear()
        Assert.Equal({"IsActive Asc", "FirstName Desc"}, lPersons.RecordSource.OrderByColumns.Select(Function(c) c.Name & If(c.Direction = eDescAsc.Desc, " Desc", " Asc")))
    End Sub

End Class
