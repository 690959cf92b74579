Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports Braletix.Common.Data
Imports Braletix.Win
Imports Braletix.Win.Controls
Imports Braletix.Win.Data
Imports DevExpress.XtraEditors
Imports DevExpress.XtraPivotGrid

''' <summary>The filter builder, file handler, pivot, rich text box and design-time dialogs of 004 (W4, W6, W7, W8, W10) over the stand-in.</summary>
<Collection("Database")>
Public Class WinToolsTests
    Implements IDisposable

    ''' <summary>
    ''' Every form a test shows is added here so that Dispose closes it, even when an assertion
    ''' fails partway through the test.
    ''' </summary>
    Private ReadOnly gForms As New List(Of Form)

    Public Sub New()
        ' Each test gets a fresh instance, so the session is logged on before any test's database
        ' or control work runs.
        TestSession.LogOn()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each lForm In gForms
            lForm.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' Pumps messages in rounds of five DoEvents calls, checking pUntil after each round and
    ''' sleeping 20 ms between rounds, for at most 30 seconds. With no pUntil it returns after the
    ''' first round. Otherwise it returns once pUntil is true, or asserts on it after the deadline
    ''' so a stalled wait fails with "timed out".
    ''' </summary>
    Private Shared Sub Pump(Optional ByVal pUntil As Func(Of Boolean) = Nothing)
        Dim lEnd = DateTime.Now.AddSeconds(30)
        Do
            For i = 1 To 5
                Application.DoEvents()
            Next
            If pUntil Is Nothing OrElse pUntil() Then Return
            Threading.Thread.Sleep(20)
        Loop While DateTime.Now < lEnd
        Assert.True(pUntil(), "timed out")
    End Sub

    ''' <summary>A form holding the controls, shown as the program shows it.</summary>
    Private Function Shown(ParamArray pControls As Control()) As Form
        ' The form is made large enough for docked toolbars and grids to lay out and become
        ' visible.
        Dim lForm As New Form With {.Size = New System.Drawing.Size(900, 600)}
        lForm.Controls.AddRange(pControls)
        gForms.Add(lForm)
        lForm.Show()
        ' One pump lets the Load and layout messages run before the test touches the controls.
        Pump()
        Return lForm
    End Function

    ''' <summary>A Friend member of a designer class (its controls and components), as the class itself reads it.</summary>
    Private Shared Function Member(Of T)(ByVal pOwner As Object, ByVal pName As String) As T
        ' Looks the member up as a public or non-public instance property of the owner's runtime
        ' type. A name that is not such a property gives Nothing from GetProperty, and the call
        ' then throws.
        Return CType(pOwner.GetType().GetProperty(pName, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(pOwner), T)
    End Function

    ''' <summary>Acts once on the next modal window whose type name is pType (a dialog or a message box), from a timer.</summary>
    Private Shared Sub WhenShown(ByVal pType As String, ByVal pAction As Action(Of Form))
        ' A Windows Forms timer ticks on the UI thread and also runs inside a modal dialog's own
        ' message loop, so it can reach a dialog that ShowDialog is still blocking on.
        Dim lTimer As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler lTimer.Tick, Sub()
                                    ' Only a visible form whose type name matches exactly is
                                    ' taken. A hidden or already closed one of that type is
                                    ' skipped.
                                    Dim lForm = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = pType)
                                    If lForm Is Nothing Then Return
                                    ' The timer stops before the action runs, so it acts once. An
                                    ' action may start another WhenShown to handle the window that
                                    ' appears next.
                                    lTimer.Stop()
                                    pAction(lForm)
                                End Sub
        lTimer.Start()
    End Sub

    ''' <summary>Answers the next message box with the button that gives pResult.</summary>
    Private Shared Sub Answer(ByVal pResult As DialogResult)
        ' Setting DialogResult on a modal form closes it and makes ShowDialog return that value.
        WhenShown("MessageBoxForm", Sub(f) f.DialogResult = pResult)
    End Sub

    ''' <summary>
    ''' Queries the named view, filtered by pWhere, returning only the given columns.
    ''' </summary>
    Private Shared Function Rows(ByVal pView As String, ByVal pWhere As String, ParamArray pColumns As String()) As DataTable
        Dim lSource As New afRecordSource(pView) With {.WhereClause = pWhere}
        lSource.SelectColumns.AddRange(pColumns)
        Return afAccessLayer.GetData(lSource)
    End Function

    ''' <summary>An afDataObject as designer code makes it.</summary>
    Private Shared Function DataObject(ByVal pView As String, ParamArray pColumns As afSelectColumnSpec()) As afDataObject
        Dim lObject As New afDataObject
        ' The Begin/EndInit pair wraps the setup as the Windows Forms designer does, so the object
        ' applies its settings once at EndInit.
        CType(lObject, ComponentModel.ISupportInitialize).BeginInit()
        lObject.RecordSource.ViewName = pView
        ' The unique table is the view name with its prefix changed, e.g. "stbv_Example_Files"
        ' becomes "stbl_Example_Files".
        lObject.RecordSource.UniqueTable = pView.Replace("stbv_", "stbl_")
        For Each lColumn In pColumns
            lObject.RecordSource.SelectColumns.Add(lColumn.Name, Nothing, lColumn.Type)
        Next
        CType(lObject, ComponentModel.ISupportInitialize).EndInit()
        Return lObject
    End Function

    ''' <summary>
    ''' Pairs a column name with its DbType so DataObject can take any number of columns in one
    ''' ParamArray.
    ''' </summary>
    Private Structure afSelectColumnSpec
        Public Name As String
        Public Type As DbType
        Public Sub New(ByVal pName As String, ByVal pType As DbType)
            Name = pName
            Type = pType
        End Sub
    End Structure

    <Fact>
    Public Sub FilterBuilderSavesRenamesAndDeletesAFilterOverAliasNames()
        Dim lBuilder As New afFilterBuilder With {.Dock = DockStyle.Fill, .ViewName = "stbv_Example_Persons"}
        ' FilterString holds field names; the filter control shown to the user holds alias
        ' captions, as the two assertions below check.
        lBuilder.FilterString = "[LastName] = 'Berg'"
        Shown(lBuilder)
        Assert.Equal("[Last name] = 'Berg'", CType(lBuilder.Controls.Find("cFilterControl", True)(0), FilterControl).FilterString)
        Assert.Equal("[LastName] = 'Berg'", lBuilder.FilterString)

        ' A random suffix keeps this run's saved filter apart from filters left by other runs.
        Dim lName = "Bergs " & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' LIKE with the name as prefix still finds the filter after it is renamed to lName & "
        ' renamed".
        Dim lFilter = Function() Rows("sviw_Database_MyFilters", "DBObjectID = 'stbv_Example_Persons' AND FilterName LIKE '" & lName & "%'", "FilterName", "FilterCriteria")
        WhenShown("SaveFilterDlg", Sub(d)
                                       d.Controls.OfType(Of TextEdit).First().Text = lName
                                       CType(d.AcceptButton, Button).PerformClick()
                                   End Sub)
        CType(lBuilder.Controls.Find("cSaveAs", True)(0), Button).PerformClick()
        ' The saved criteria keep the alias captions, not the field names.
        Assert.Equal("[Last name] = 'Berg'", lFilter().Rows.Cast(Of DataRow).Single()("FilterCriteria"))

        ' A name that exists is refused with the localized text, and the name is asked again.
        Dim lRefused As String = Nothing, lAskedAgain = False
        ' The handlers chain: the save dialog submits the taken name, the refusal box is read and
        ' dismissed, and the dialog that opens again is closed, which ends the save.
        WhenShown("SaveFilterDlg", Sub(d)
                                       d.Controls.OfType(Of TextEdit).First().Text = lName
                                       CType(d.AcceptButton, Button).PerformClick()
                                       WhenShown("MessageBoxForm", Sub(f)
                                                                       ' The message text is read from a private field of
                                                                       ' the message box form.
                                                                       lRefused = CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
                                                                       f.DialogResult = DialogResult.OK
                                                                       WhenShown("SaveFilterDlg", Sub(d2)
                                                                                                      lAskedAgain = True
                                                                                                      d2.Close()
                                                                                                  End Sub)
                                                                   End Sub)
                                   End Sub)
        CType(lBuilder.Controls.Find("cSaveAs", True)(0), Button).PerformClick()
        Assert.Equal(String.Format(Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afFilterBuilder_SaveDialogAlreadyExistsText), lName), lRefused)
        Assert.True(lAskedAgain)

        Dim lList = CType(lBuilder.Controls.Find("cSavedFilters", True)(0), ListBoxControl)
        ' After saving, the new filter is the current item of the saved-filters list, so the
        ' context menu acts on it.
        Assert.Equal(lName, lList.Text)
        WhenShown("RenameBox", Sub(d)
                                   d.Controls.OfType(Of TextEdit).First().Text = lName & " renamed"
                                   CType(d.AcceptButton, Button).PerformClick()
                               End Sub)
        ' The second context menu item renames the current filter.
        lList.ContextMenuStrip.Items(1).PerformClick()
        Assert.Equal(lName & " renamed", lFilter().Rows.Cast(Of DataRow).Single()("FilterName"))

        ' The delete asks for confirmation, so Yes is queued before the first menu item is
        ' clicked.
        Answer(DialogResult.Yes)
        lList.ContextMenuStrip.Items(0).PerformClick()
        Assert.Equal(0, lFilter().Rows.Count)
    End Sub

    <Fact>
    Public Sub GridFilterEditorOffersTheGridsColumnsByAliasAndGivesFieldNames()
        ' GridColumns is a pipe-separated list, and only those columns are offered, each by its
        ' caption.
        Dim lDialog As New afGridFilterEditorDlg With {.ViewName = "stbv_Example_Persons", .GridColumns = "FirstName|LastName"}
        lDialog.FilterString = "[LastName] = 'Berg'"
        gForms.Add(lDialog)
        lDialog.Show()
        Pump()
        Dim lEditor = CType(lDialog.Controls.Find("cFilterControl", True)(0), FilterControl)
        Assert.Equal({"First name", "Last name"}, lEditor.FilterColumns.Select(Function(c) c.ColumnCaption).OrderBy(Function(c) c))
        ' The condition is appended by caption; the dialog's FilterString gives it back with field
        ' names.
        lEditor.FilterString &= " And [First name] = 'Bo'"
        Assert.Equal("[LastName] = 'Berg' And [FirstName] = 'Bo'", lDialog.FilterString)
    End Sub

    <Fact>
    Public Sub FileHandlerUploadsAFileThatComesBackIdentical()
        Dim lPersons = DataObject("stbv_Example_Persons", New afSelectColumnSpec("FirstName", DbType.String))
        Dim lFiles = DataObject("stbv_Example_Files", New afSelectColumnSpec("FileName", DbType.String), New afSelectColumnSpec("FileSize", DbType.Int64),
                                New afSelectColumnSpec("CheckedOutBy", DbType.String), New afSelectColumnSpec("PersonRef", DbType.Guid))
        ' The files object is a detail of persons, linked from the person's PrimKey to the file's
        ' PersonRef, so it follows the person at the current position.
        lFiles.MasterDataSource = lPersons
        lFiles.LinkFields = {New Data.Utils.MasterChild With {.Master = "PrimKey", .Child = "PersonRef"}}
        Dim lHandler As New afFileHandler With {.Dock = DockStyle.Fill, .BoundSource = lFiles}
        lHandler.Controls.Add(New DevExpress.XtraGrid.GridControl With {.Dock = DockStyle.Fill, .DataSource = lFiles})
        Shown(lHandler)
        lPersons.RefreshDataSource()
        ' Moving to the row found for "Dina" makes the upload belong to that person.
        lPersons.Position = lPersons.Find("FirstName", "Dina")
        Pump()

        Dim lFolder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(lFolder)
        ' The file name has no extension; the Save check further down depends on this.
        Dim lPath = Path.Combine(lFolder, "notes " & Guid.NewGuid().ToString("N").Substring(0, 6))
        ' A VB array bound of 300000 gives 300001 bytes. The fixed seed 7 makes the content the
        ' same on every run.
        Dim lBytes(300000) As Byte
        Call New Random(7).NextBytes(lBytes)
        File.WriteAllBytes(lPath, lBytes)
        Dim lUploaded As Boolean
        AddHandler lHandler.AllFilesUploaded, Sub() lUploaded = True
        lHandler.InsertFile(lPath)
        ' Uploading runs asynchronously, so messages are pumped until AllFilesUploaded fires.
        Pump(Function() lUploaded)

        Dim lRow = lFiles.Find("FileName", Path.GetFileName(lPath))
        Assert.True(lRow >= 0)
        Dim lKey = CType(lFiles(lRow), DataRowView)("PrimKey").ToString()
        Dim lCrc As New afProcedureCall("sstp_System_GetFileStoreFilesCRC")
        lCrc.Parameters.Add("PrimKey", lKey)
        Dim lStored = afAccessLayer.ExecProcedure(lCrc).Tables(0).Rows(0)
        ' The stored procedure's checksum of the uploaded file must match the CRC32 of the local
        ' file, and the stored size must match the byte count.
        Assert.Equal(New Braletix.Common.Data.Utils.CRC32().GetCrc32(lPath), CInt(lStored("CRC")))
        Assert.Equal(CLng(lBytes.Length), CLng(lStored("FileSize")))

        ' Downloaded as DownloadAndSave does into a chosen folder.
        Dim lDownloads = Path.Combine(lFolder, "down")
        Dim lDone As Boolean
        ' The download goes into a subfolder that does not exist yet, so the file lands where
        ' DownloadAndSave would put it.
        Dim lDownload As New afFileTransferDialog(lDownloads, Path.GetFileName(lPath), "stbv_Example_Files", lKey)
        AddHandler lDownload.AllFilesCompleted, Sub() lDone = True
        lDownload.ShowDialog()
        Pump(Function() lDone)
        Assert.Equal(lBytes, File.ReadAllBytes(Path.Combine(lDownloads, Path.GetFileName(lPath))))

        ' Download asks about the focused file when no row is selected; Save on a selected file
        ' whose name has no extension opens the save dialog.
        Dim lView = CType(lHandler.Controls.OfType(Of DevExpress.XtraGrid.GridControl)().First().MainView, DevExpress.XtraGrid.Views.Grid.GridView)
        lView.OptionsSelection.MultiSelect = True
        lView.FocusedRowHandle = lRow
        ' With multi-select on and the selection cleared, only the focused row is set, so the
        ' prompt must name the focused file.
        lView.ClearSelection()
        Dim lAsked As String = Nothing
        WhenShown("OpenSavePrompt", Sub(f)
                                        lAsked = Member(Of LabelControl)(f, "cFileName").Text
                                        f.DialogResult = DialogResult.Cancel
                                    End Sub)
        Member(Of DevExpress.XtraBars.BarButtonItem)(lHandler, "cDAndOButton").PerformClick()
        Assert.Equal("Name: " & Path.GetFileName(lPath), lAsked)
        lView.SelectRow(lRow)
        Dim lSaveShown As Boolean
        ' Two timers wait at once: No on the open/save prompt chooses Save, and the save dialog
        ' that follows is cancelled.
        WhenShown("OpenSavePrompt", Sub(f) f.DialogResult = DialogResult.No)
        WhenShown("DialogForm", Sub(f)
                                    lSaveShown = True
                                    f.DialogResult = DialogResult.Cancel
                                End Sub)
        Member(Of DevExpress.XtraBars.BarButtonItem)(lHandler, "cDAndOButton").PerformClick()
        Assert.True(lSaveShown)

        ' Yes is queued before DeleteFiles to answer its confirmation.
        Answer(DialogResult.Yes)
        lHandler.DeleteFiles()
        Assert.Equal(0, Rows("stbv_Example_Files", "PrimKey = '" & lKey & "'", "FileName").Rows.Count)
        ' Removing the temporary folder recursively also removes the downloaded copy.
        Directory.Delete(lFolder, True)

        ' In a designer, a plain grid dropped on the handler is bound to BoundSource.
        Dim lDesigned As New afFileHandler With {.BoundSource = lFiles, .Site = New DesignSite()}
        Dim lDropped As New DevExpress.XtraGrid.GridControl
        lDesigned.Controls.Add(lDropped)
        Assert.Same(lFiles, lDropped.DataSource)
    End Sub

    ''' <summary>The site a designer gives a component it holds.</summary>
    Private Class DesignSite
        Implements ComponentModel.ISite
        Public ReadOnly Property Component As ComponentModel.IComponent Implements ComponentModel.ISite.Component
        Public ReadOnly Property Container As ComponentModel.IContainer Implements ComponentModel.ISite.Container
        Public ReadOnly Property DesignMode As Boolean = True Implements ComponentModel.ISite.DesignMode
        Public Property Name As String Implements ComponentModel.ISite.Name
        Public Function GetService(ByVal pType As Type) As Object Implements IServiceProvider.GetService
            Return Nothing
        End Function
    End Class

    <Fact>
    Public Sub PivotToolbarSavesALayoutLoadsItBackAndDeletesIt()
        Dim lPersons = DataObject("stbv_Example_Persons", New afSelectColumnSpec("FirstName", DbType.String), New afSelectColumnSpec("IsActive", DbType.Boolean), New afSelectColumnSpec("Salary", DbType.Decimal))
        ' A random pivot name keeps this run's layouts apart, since saved layouts and columns are
        ' filtered by PivotName.
        Dim lPivot As New afPivot With {.Dock = DockStyle.Fill, .Name = "cPivot" & Guid.NewGuid().ToString("N")}
        lPivot.Fields.Add("FirstName", PivotArea.RowArea)
        lPivot.Fields.Add("IsActive", PivotArea.ColumnArea)
        lPivot.Fields.Add("Salary", PivotArea.DataArea)
        lPivot.DataSource = lPersons
        Dim lToolbar As New afPivotToolbar With {.Dock = DockStyle.Top, .afPivot = lPivot}
        Shown(lPivot, lToolbar)
        lPersons.RefreshDataSource()
        Pump()
        Assert.Equal(4, lPivot.Cells.RowCount)

        ' Fills the layout name in the save dialog from a timer and presses OK, after clicking
        ' "save as" on the toolbar.
        Dim lSaveAs = Sub(pName As String)
                          WhenShown("SaveLayoutDlg", Sub(d)
                                                         CType(d.Controls.Find("cLayoutName", True)(0), TextEdit).EditValue = pName
                                                         CType(d.Controls.Find("cButtonOk", True)(0), Button).PerformClick()
                                                     End Sub)
                          CType(lToolbar.Controls.Find("cButtonSaveLayoutAs", True)(0), Button).PerformClick()
                      End Sub
        lSaveAs("By status")
        Dim lWhere = "PivotName = '" & lPivot.Name & "'"
        ' A saved layout stores one row per pivot field, so three fields give three rows.
        Assert.Equal(3, Rows("sviw_WinClient_PivotsColumns", lWhere & " AND LayoutName = 'By status'", "FieldName").Rows.Count)
        lPivot.Fields("FirstName").Area = PivotArea.FilterArea
        lPivot.Fields("IsActive").Area = PivotArea.RowArea
        ' Moving FirstName to the filter area and IsActive to rows changes the row count, which
        ' proves the second layout differs.
        Assert.Equal(2, lPivot.Cells.RowCount)
        lSaveAs("Totals")
        Assert.Equal({"By status", "Totals"}, Rows("sviw_WinClient_PivotsLayouts", lWhere, "Name").Rows.Cast(Of DataRow).Select(Function(r) r("Name").ToString()).OrderBy(Function(n) n))

        ' Picking a layout restores it; the list's delete link removes the picked one.
        Dim lLookup = CType(lToolbar.Controls.Find("cLookupLayouts", True)(0), GridLookUpEdit)
        Dim lView = lLookup.Properties.View
        Dim lDelete = lView.Columns.Cast(Of DevExpress.XtraGrid.Columns.GridColumn).First(Function(c) c.Name = "colDelete")
        ' Picking a layout in the lookup restores its field areas and so its row count.
        lLookup.EditValue = "By status"
        Assert.Equal(PivotArea.RowArea, lPivot.Fields("FirstName").Area)
        Assert.Equal(PivotArea.ColumnArea, lPivot.Fields("IsActive").Area)
        Assert.Equal(4, lPivot.Cells.RowCount)
        Answer(DialogResult.Yes)
        ' Focusing the delete column deletes the picked layout after the confirmation, which
        ' Answer has queued.
        lView.FocusedColumn = lDelete
        Assert.Equal({"Totals"}, Rows("sviw_WinClient_PivotsLayouts", lWhere, "Name").Rows.Cast(Of DataRow).Select(Function(r) r("Name").ToString()))
        lLookup.EditValue = "Totals"
        Assert.Equal(2, lPivot.Cells.RowCount)
        Answer(DialogResult.Yes)
        lView.FocusedColumn = lDelete
        Assert.Equal(0, Rows("sviw_WinClient_PivotsLayouts", lWhere, "Name").Rows.Count)
        ' Deleting the last layout also removes its column rows.
        Assert.Equal(0, Rows("sviw_WinClient_PivotsColumns", lWhere, "FieldName").Rows.Count)
    End Sub

    <Fact>
    Public Sub RichTextBoxToolbarFormatsTheSelection()
        Dim lBox As New afRichTextBox With {.Dock = DockStyle.Fill}
        Shown(lBox)
        lBox.Rtf = "{\rtf1\ansi Hello rich world}"
        Dim lText = Member(Of RichTextBox)(lBox, "cRichTextBox")
        ' Offset 6, length 4 selects "rich" in "Hello rich world".
        lText.Select(6, 4)
        Member(Of DevExpress.XtraBars.BarButtonItem)(lBox, "cBoldEdit").PerformClick()
        Member(Of DevExpress.XtraBars.BarEditItem)(lBox, "cSizeEdit").EditValue = "14"
        ' The same range is selected again so that SelectionFont reflects it after the toolbar
        ' changes.
        lText.Select(6, 4)
        Assert.True(lText.SelectionFont.Bold)
        Assert.Equal(14.0F, lText.SelectionFont.Size)
        lText.Select(0, 5)
        ' Text outside the selection keeps its original weight.
        Assert.False(lText.SelectionFont.Bold)
        ' The bold formatting is written into the RTF as the \b control word.
        Assert.Contains("\b", lBox.Rtf)
    End Sub

    <Fact>
    Public Sub RecordSourceDesignerBuildsARecordSourceFromAViewsColumns()
        Dim lSource As New afRecordSource("stbv_Example_Persons")
        lSource.SelectColumns.AddRange({"FirstName", "LastName"})
        lSource.OrderByColumns.Add("LastName", Braletix.Common.Data.Utils.eDescAsc.Desc)
        Dim lEditor As New Data.Utils.afRecordSourceEditorForm With {.RecordSource = lSource}
        gForms.Add(lEditor)
        lEditor.Show()
        Pump()
        Dim lFields = CType(CType(lEditor.Controls.Find("cFieldsGrid", True)(0), DevExpress.XtraGrid.GridControl).DataSource, DataTable)
        ' The fields grid lists every column of the view in view order, not only the selected
        ' ones.
        Assert.Equal({"PrimKey", "FirstName", "LastName", "Email", "Born", "Salary", "IsActive", "Notes", "DepartmentRef"}, lFields.Rows.Cast(Of DataRow).Select(Function(r) r("name").ToString()))
        ' The descending sort order given on the record source shows as the field's SortType.
        Assert.Equal("Desc", lFields.Select("name = 'LastName'")(0)("SortType"))

        ' The user ticks Email.
        lFields.Select("name = 'Email'")(0)("Select") = True
        ' Reading RecordSource back rebuilds it from the grid. The newly ticked column comes after
        ' the earlier ones and takes its type and size from the view.
        Dim lResult = lEditor.RecordSource
        Assert.Equal({"FirstName", "LastName", "Email"}, Enumerable.Range(0, lResult.SelectColumns.Count).Select(Function(i) lResult.SelectColumns(i).Name))
        Assert.Equal(DbType.String, lResult.SelectColumns("Email").DataType)
        Assert.Equal(200.0, lResult.SelectColumns("Email").Size)

        ' Picking another view lists its columns and offers its base table as the unique table.
        CType(lEditor.Controls.Find("cSelectViewLookUp", True)(0), afGridLookup).EditValue = "stbv_Example_Files"
        lFields = CType(CType(lEditor.Controls.Find("cFieldsGrid", True)(0), DevExpress.XtraGrid.GridControl).DataSource, DataTable)
        Assert.Contains("FileData", lFields.Rows.Cast(Of DataRow).Select(Function(r) r("name").ToString()))
        ' The editor is held As Object so that Properties.Items is reached by late binding without
        ' naming its type.
        Dim lTables As Object = lEditor.Controls.Find("cUniqueTableName2", True)(0)
        Assert.Equal({"stbl_Example_Files"}, CType(lTables.Properties.Items, IEnumerable).Cast(Of Object).Select(Function(i) i.ToString()))
    End Sub

    <Fact>
    Public Sub StoredProcedureDesignerWritesTheCallFromTheCatalog()
        Answer(DialogResult.OK) ' the procedure lookup of the designer file asks to be converted
        Dim lDialog As New Data.Utils.afDataObjectSPDesignerDlg
        gForms.Add(lDialog)
        lDialog.Show()
        Pump()
        Dim lProcedures = afAccessLayer.GetData(New afRecordSource("sviw_System_Procedures") With {.WhereClause = "name = 'sstp_Database_Filters_Rename'"})
        ' The private conversion handler is called with the catalog row as a DataRowView, as the
        ' lookup would pass it, before the value is set.
        lDialog.GetType().GetMethod("cStoredProcedure_EditValueChangedAf", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(lDialog, {lDialog, New ConvertEventArgs(lProcedures.DefaultView(0), GetType(DataRowView))})
        Member(Of Controls.afGridLookup)(lDialog, "cStoredProcedure").EditValue = "sstp_Database_Filters_Rename"
        CType(lDialog.Controls.Find("cOk", True)(0), Button).PerformClick()
        Dim lCode = lDialog.Controls.Find("cGeneratedcode", True)(0).Text
        Assert.Contains("Dim sstp_Database_Filters_Rename As New Braletix.Common.Data.afProcedureCall(""sstp_Database_Filters_Rename"")", lCode)
        ' Each parameter line leaves an empty value slot between the comma and the closing
        ' parenthesis.
        Assert.Contains(".Parameters.Add(""PrimKey"",  )", lCode)
        Assert.Contains(".Parameters.Add(""FilterNewName"",  )", lCode)
    End Sub

    <Fact>
    Public Sub FileSizeFormatShowsBinarySizes()
        Dim lFormat As New FileSizeFormat
        Dim lCulture = Threading.Thread.CurrentThread.CurrentCulture
        ' The invariant culture fixes the decimal separator as "." for the expected strings, and
        ' the old culture is restored in Finally.
        Threading.Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
        Try
            ' Exactly 1024 still shows as bytes, while 1536 = 1.5 × 1024 shows as "1.50 KB".
            Assert.Equal("1024 B", String.Format(lFormat, "{0:FileSize}", 1024))
            Assert.Equal("1.50 KB", String.Format(lFormat, "{0:FileSize}", 1536))
            ' The L suffix keeps the product in Long. 5 × 1024³ = 5368709120 exceeds Integer and
            ' would overflow.
            Assert.Equal("5.00 GB", String.Format(lFormat, "{0:FileSize}", 5L * 1024 * 1024 * 1024))
            ' Format strings other than FileSize are formatted normally.
            Assert.Equal("1536", String.Format(lFormat, "{0:N0}", 1536))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = lCulture
        End Try
    End Sub
End Class
