Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Xml.Linq
Imports Braletix.Common
Imports Braletix.Common.Data
Imports Braletix.Reporting
Imports Braletix.Reporting.Controls.afBubbleChart
Imports Braletix.Reporting.Controls.afChartSheet
Imports Braletix.Reporting.Controls.afGantt
Imports Braletix.Reporting.Controls.Utils.afGantt
Imports Braletix.Win
Imports Braletix.Win.Common.Reports
Imports DevExpress.XtraCharts
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI

''' <summary>The report jobs against the reports in db/070: the launcher, afReport, afReportAR and the report controls.</summary>
<Collection("Database")>
Public Class ReportingTests

    ''' <summary>
    ''' As a shared constructor this runs once, before the first test instance is built, and
    ''' executes the console program only when the host has no entry assembly of its own.
    ''' </summary>
    Shared Sub New()
        ' afReport looks for its script libraries beside the program's exe (Assembly.GetEntryAssembly), which the
        ' tests' host lacks: the console program of the tests' folder, run once without arguments, stands in for it.
        If Assembly.GetEntryAssembly() Is Nothing Then AppDomain.CurrentDomain.ExecuteAssembly(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SqlServer.exe"))
    End Sub

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts with a logged-on session.
    ''' </summary>
    Public Sub New()
        TestSession.LogOn()
    End Sub

    ''' <summary>
    ''' A GUID in "N" form gives 32 hex digits without hyphens, so repeated or parallel runs never
    ''' share a path; each caller deletes the file after reading it.
    ''' </summary>
    Private Shared Function TempFile(ByVal pExtension As String) As String
        Return Path.Combine(Path.GetTempPath(), "report-" & Guid.NewGuid().ToString("N") & pExtension)
    End Function

    ''' <summary>
    ''' Depth-first and pre-order: each child is yielded before its own descendants, and pParent
    ''' itself is never yielded, so the First lookups below take the earliest match in this order.
    ''' </summary>
    Private Shared Iterator Function AllControls(ByVal pParent As Windows.Forms.Control) As IEnumerable(Of Windows.Forms.Control)
        For Each lChild As Windows.Forms.Control In pParent.Controls
            Yield lChild
            For Each lGrandChild In AllControls(lChild)
                Yield lGrandChild
            Next
        Next
    End Function

    ''' <summary>
    ''' Plays the user while the launcher runs modal: enters MinSalary, clicks the save item, types the path into the
    ''' save dialog and answers message boxes with No (their texts go to Boxes).
    ''' </summary>
    Private Class LauncherUser : Inherits Windows.Forms.Timer
        ''' <summary>
        ''' Set through the object initializer before the timer is enabled; SaveItem names a
        ''' non-public instance property of the launcher that returns the bar item to click.
        ''' </summary>
        Public MinSalary, SaveItem, Path As String
        Public ReadOnly Boxes As New List(Of String)
        ''' <summary>
        ''' The timer keeps ticking while forms stay open, so these flags make the launcher step and
        ''' the save-dialog step happen once each; message boxes are guarded instead by their
        ''' DialogResult still being None.
        ''' </summary>
        Private mSaved, mTyped As Boolean

        Protected Overrides Sub OnTick(ByVal e As EventArgs)
            ' ToArray snapshots the visible forms because setting a DialogResult closes a modal
            ' form and changes Application.OpenForms while the loop is running.
            For Each lForm As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible).ToArray()
                ' A form is treated as a message box when its type has a private instance field
                ' named msgbox_text; that field's value is the text recorded in Boxes.
                Dim lText = lForm.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                If lText IsNot Nothing AndAlso lForm.DialogResult = DialogResult.None Then
                    Boxes.Add(CStr(lText.GetValue(lForm)))
                    lForm.DialogResult = DialogResult.No
                ElseIf TypeOf lForm Is ReportLauncher AndAlso Not mSaved Then
                    mSaved = True
                    CType(AllControls(lForm).First(Function(c) c.Name = "MinSalary"), DevExpress.XtraEditors.BaseEdit).EditValue = MinSalary
                    ' The click is posted with BeginInvoke so this tick returns first; the click
                    ' may open the modal save dialog, whose message loop keeps the timer ticking
                    ' so a later tick reaches the next branch.
                    Dim lItem = CType(lForm.GetType().GetProperty(SaveItem, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(lForm, Nothing), DevExpress.XtraBars.BarButtonItem)
                    lForm.BeginInvoke(New MethodInvoker(AddressOf lItem.PerformClick))
                ElseIf lForm.Text = "Save As" AndAlso Not mTyped Then
                    mTyped = True
                    ' The file-name box is found by its suggested name starting with "Persons."
                    ' and overwritten with the full temp path, then Save is posted the same
                    ' deferred way.
                    AllControls(lForm).OfType(Of ComboBox).First(Function(c) c.Text.StartsWith("Persons.")).Text = Path
                    lForm.BeginInvoke(New MethodInvoker(AddressOf AllControls(lForm).OfType(Of Button).First(Function(b) b.Text = "Save").PerformClick))
                End If
            Next
        End Sub
    End Class

    <Fact>
    Public Sub LauncherListsTheReportsTakesTheParameterAndSavesPdfAndXls()
        ' The view yields one row per launchable report; ToDictionary throws if a ReportID
        ' repeats, and the subreport must not be listed.
        Dim lReports As New afRecordSource("stbv_WinClient_Reports")
        lReports.SelectColumns.Add("ReportID")
        lReports.SelectColumns.Add("IsAR")
        Dim lIsAR = afAccessLayer.GetData(lReports).Rows.Cast(Of DataRow).ToDictionary(Function(r) CStr(r("ReportID")), Function(r) CBool(r("IsAR")))
        Assert.False(lIsAR("rpt_ExamplePersons"))
        Assert.True(lIsAR("arpt_ExampleDepartments"))
        Assert.False(lIsAR.ContainsKey("rpt_ExampleDepartmentSub"))

        ' Each pass runs a whole launcher round trip with a fresh LauncherUser, because its flags
        ' allow only one save per instance.
        For Each lSave In {"cSavePDF", "cSaveXLS"}
            Dim lPath = TempFile(If(lSave = "cSavePDF", ".pdf", ".xls"))
            Using lUser As New LauncherUser With {.MinSalary = "50000", .SaveItem = lSave, .Path = lPath, .Interval = 50, .Enabled = True}
                ' The launcher runs modal, so this returns after it closes; by then exactly one
                ' box must have been answered, the question about opening the report, with No.
                CR3.OpenReportLauncher("rpt_ExamplePersons", Nothing)
                Assert.Equal({"Do you want to open the report?"}, lUser.Boxes)
            End Using
            Dim lText = File.ReadAllText(lPath)
            File.Delete(lPath)
            ' MinSalary 50000 leaves Cai (61000) and Ada (52000), ordered by last name; Bo earns 47500.50.
            Dim lCell = If(lSave = "cSavePDF", "({0})", ">{0}<")
            Dim lCai = lText.IndexOf(String.Format(lCell, "Cai")), lAda = lText.IndexOf(String.Format(lCell, "Ada"))
            ' Passing lText as the message shows the whole export when the order check fails.
            Assert.True(lCai > 0 AndAlso lAda > lCai, lText)
            Assert.DoesNotContain(String.Format(lCell, "Bo"), lText)
            ' A PDF file begins with the "%PDF-" header, and the XLS export here is an XML
            ' spreadsheet, so it begins with the XML declaration.
            Assert.StartsWith(If(lSave = "cSavePDF", "%PDF-", "<?xml"), lText)
        Next
    End Sub

    <Fact>
    Public Sub LauncherComesBackAfterEachPreview()
        ' The user previews twice with "return to this dialog" ticked, closing each preview, then closes the launcher.
        Dim lShowings = 0, lWaiting = False, lLauncherForm As Form = Nothing
        Using lTimer As New Windows.Forms.Timer With {.Interval = 50}
            ' Each 50 ms tick runs this small state machine: lWaiting is set when a launcher
            ' button is posted and cleared only when a preview is closed, so one showing of the
            ' launcher is counted once however many ticks see it.
            AddHandler lTimer.Tick, Sub()
                                        Dim lPreview = Application.OpenForms.OfType(Of ReportPreview)().FirstOrDefault(Function(f) f.Visible)
                                        Dim lLauncher = Application.OpenForms.OfType(Of ReportLauncher)().FirstOrDefault(Function(f) f.Visible)
                                        ' lLauncherForm is already set when a preview is visible,
                                        ' because a preview only appears after a launcher click
                                        ' recorded it.
                                        If lPreview IsNot Nothing AndAlso Not lLauncherForm.Modal Then
                                            lWaiting = False
                                            lPreview.BeginInvoke(New MethodInvoker(AddressOf lPreview.Close))
                                        ElseIf lLauncher IsNot Nothing AndAlso Not lWaiting Then
                                            lLauncherForm = lLauncher
                                            lShowings += 1
                                            lWaiting = True
                                            ' Showings 1 and 2 click Preview and the third clicks
                                            ' Close, so a final count of exactly 3 means the
                                            ' launcher came back after both previews.
                                            Dim lButton = AllControls(lLauncher).OfType(Of Button).First(Function(b) b.Name = If(lShowings < 3, "cPreview", "cClose"))
                                            lLauncher.BeginInvoke(New MethodInvoker(AddressOf lButton.PerformClick))
                                        End If
                                    End Sub
            lTimer.Start()
            CR3.OpenReportLauncher("rpt_ExamplePersons", Nothing)
            Dim lWait = Stopwatch.StartNew()
            ' Pumping messages here keeps the timer ticking after OpenReportLauncher returns; the
            ' loop ends once the third showing happened and no launcher is visible, or after 20
            ' seconds so a stuck dialog fails the assert instead of hanging.
            While (lShowings < 3 OrElse Application.OpenForms.OfType(Of ReportLauncher)().Any(Function(f) f.Visible)) AndAlso lWait.ElapsedMilliseconds < 20000
                Application.DoEvents()
                Thread.Sleep(20)
            End While
        End Using
        Assert.Equal(3, lShowings)
    End Sub

    <Fact>
    Public Sub XtraReportLoadsFilteredLinkedDataExportsEachFormatAndLogsTheOpening()
        ' The same filter string is reused below to find the log rows written for these saves.
        Dim lFilter = "[FirstName] <> 'Bo'"
        Dim lReport As New afReport("rpt_ExamplePersons", lFilter)
        lReport.LoadLayoutAndData()
        Dim lData = CType(lReport.DataSource, DataSet)
        ' The filter drops Bo, the parameter's default (Salary >= 0) drops Dina, who has no salary.
        Assert.Equal({"Cai", "Ada"}, lData.Tables("Persons").Rows.Cast(Of DataRow).Select(Function(r) r("FirstName").ToString()))
        ' Select returns a DataRow array; through Relation_Persons only the persons of that
        ' department come back as its child rows.
        Dim lEngineering = lData.Tables("Departments").Select("Name = 'Engineering'")(0)
        Assert.Equal({"Cai"}, lEngineering.GetChildRows("Relation_Persons").Select(Function(r) r("FirstName").ToString()))
        Assert.Equal(New Size(120, 36), CType(lReport.Bands("ReportHeader").Controls("cLogo"), XRPictureBox).Image.Size)

        ' Each format maps to text its saved file must contain: a signature for the binary-looking
        ' formats, a data cell for the tabular ones, proving the rows reached the export.
        Dim lMarks As New Dictionary(Of ReportFormat, String) From {
            {ReportFormat.PDF, "%PDF-1.4"}, {ReportFormat.XLS, "<Data ss:Type=""String"">Cai</Data>"}, {ReportFormat.HTML, "<td>Cai</td>"},
            {ReportFormat.CSV, "Cai,Dahl"}, {ReportFormat.IMAGE, "PNG"}, {ReportFormat.MHT, "multipart/related"}, {ReportFormat.RTF, "{\rtf1"},
            {ReportFormat.TEXT, "Cai" & vbTab & "Dahl"}}
        For Each lFormat In lMarks.Keys
            ' The enum name becomes the extension, for example ".IMAGE", which only this test
            ' reads back.
            Dim lPath = TempFile("." & lFormat.ToString())
            lReport.SaveReport(lPath, lFormat)
            ' Reading every format as text works because each mark is plain ASCII, including the
            ' PNG signature's letters.
            Dim lText = File.ReadAllText(lPath)
            File.Delete(lPath)
            Assert.Contains(lMarks(lFormat), lText)
            ' The TEXT export separates cells with tabs and ends lines with CRLF, so the pattern
            ' requires each person's line to be followed directly by that person's department
            ' line, in report order.
            If lFormat = ReportFormat.TEXT Then
                ' Each person's subreport prints the department linked by <%DepartmentRef%>.
                Assert.Matches("\nCai\t[^\r]*\r\nDepartment:\tEngineering\r\nAda\t[^\r]*\r\nDepartment:\tSales\r\n", lText)
            End If
        Next

        ' Each save logs the opening from a background thread.
        Dim lLog As New afRecordSource("stbv_System_ActivityLog")
        ' Single quotes in the filter are doubled so it fits inside a SQL string literal; Value2
        ' holds the filter the report was opened with.
        lLog.WhereClause = "Action = 'OpenReport' AND [Object] = 'rpt_ExamplePersons' AND Value2 = '" & lFilter.Replace("'", "''") & "'"
        Dim lWait = Stopwatch.StartNew()
        ' Polls every 100 ms for up to 10 seconds because the log rows are written on background
        ' threads after SaveReport returns; the final count must equal the number of formats, one
        ' row per save.
        While afAccessLayer.GetData(lLog).Rows.Count < lMarks.Count AndAlso lWait.ElapsedMilliseconds < 10000
            Thread.Sleep(100)
        End While
        Assert.Equal(lMarks.Count, afAccessLayer.GetData(lLog).Rows.Count)
    End Sub

    <Fact>
    Public Sub ActiveReportFillsSubreportsFromFieldTokensAndSavesPdfAndExcel()
        Dim lReport As New afReportAR("arpt_ExampleDepartments", "[Name] <> 'Sales'")
        lReport.LoadLayoutAndData()
        Dim lPdf = TempFile(".pdf"), lXls = TempFile(".xls")
        lReport.SaveReport(lPdf, ReportFormat.PDF)
        lReport.SaveReport(lXls, ReportFormat.XLS)
        Assert.StartsWith("%PDF-", File.ReadAllText(lPdf))
        ' Matching on LocalName ignores the spreadsheet's XML namespaces, and taking each Row's
        ' first Data element gives one text per row, its first cell.
        Dim lRows = XDocument.Load(lXls).Descendants().Where(Function(e) e.Name.LocalName = "Row").Select(Function(r) r.Descendants().First(Function(e) e.Name.LocalName = "Data").Value).ToList()
        File.Delete(lPdf)
        File.Delete(lXls)
        ' Each department's detail fills its subreport with DepartmentName = '<%Name%>'; the footer charts every salary.
        Assert.Equal({"Departments", "Filter: [Name] <> 'Sales'", "Department", "Engineering", "Bo", "Cai", "Support", "Dina", "Salaries", "Ada", "Example Ltd., (ID=3)."}, lRows)
        ' This report type accepts PDF and XLS here; asking for HTML throws, and the message text
        ' is compared exactly.
        Assert.Equal("Invalid Export format", Assert.ThrowsAny(Of Exception)(Sub() lReport.SaveReport(lPdf, ReportFormat.HTML)).Message)
    End Sub

    ''' <summary>Keep the bricks that the controls print.</summary>
    Private Class HeaderProbe : Inherits afGanttHeader
        Public Brick As PanelBrick
        ''' <summary>
        ''' PutStateToBrick runs when CreateDocument prints the control; the base fills the brick
        ''' first, then the probe keeps it, the last one printed.
        ''' </summary>
        Protected Overrides Sub PutStateToBrick(ByVal brick As VisualBrick, ByVal ps As PrintingSystem)
            MyBase.PutStateToBrick(brick, ps) : Me.Brick = CType(brick, PanelBrick)
        End Sub
    End Class

    Private Class DetailProbe : Inherits afGanttDetail
        ''' <summary>
        ''' One brick is added per printed detail row, so Bricks(i) belongs to task row i.
        ''' </summary>
        Public ReadOnly Bricks As New List(Of PanelBrick)
        Protected Overrides Sub PutStateToBrick(ByVal brick As VisualBrick, ByVal ps As PrintingSystem)
            MyBase.PutStateToBrick(brick, ps) : Bricks.Add(CType(brick, PanelBrick))
        End Sub
    End Class

    Private Class SheetProbe : Inherits afChartDataSheet
        Public Brick As PanelBrick
        Protected Overrides Sub PutStateToBrick(ByVal brick As VisualBrick, ByVal ps As PrintingSystem)
            MyBase.PutStateToBrick(brick, ps) : Me.Brick = CType(brick, PanelBrick)
        End Sub
    End Class

    <Fact>
    Public Sub GanttHeaderScalesDaysUnderWeeksAndDetailPlacesTheBars()
        ' Both the user's culture setting and the thread culture switch to Norwegian, so week
        ' labels and the day a week starts follow that culture; both are restored in Finally so
        ' other tests keep theirs.
        Dim lCulture = Thread.CurrentThread.CurrentCulture, lUserCulture = UserSession.User.Culture
        Try
            UserSession.User.Culture = "nb-NO"
            Thread.CurrentThread.CurrentCulture = New CultureInfo("nb-NO")
            Dim lTasks As New DataTable
            lTasks.Columns.Add("Start", GetType(Date)) : lTasks.Columns.Add("Finish", GetType(Date))
            lTasks.Rows.Add(#3/3/2025#, #3/5/2025#)
            lTasks.Rows.Add(#3/5/2025#, #3/12/2025#)
            Dim lHeader As New HeaderProbe With {.StartField = "Start", .EndField = "Finish", .Size = New Size(500, 40)}
            ' Tying the detail to the header makes its bars use the header's date span and day
            ' cells.
            Dim lDetail As New DetailProbe With {.GanttHeader = lHeader, .Size = New Size(500, 20)}
            lDetail.GanttSeriesCollection.Add(New afGanttSeries With {.StartField = "Start", .FinishField = "Finish", .SeriesType = afGanttSeriesType.Bar, .SeriesColor = Color.SteelBlue})
            Dim lReport As New XtraReport With {.DataSource = lTasks}
            lReport.Bands.Add(New PageHeaderBand With {.Height = 40})
            lReport.Bands(0).Controls.Add(lHeader)
            lReport.Bands.Add(New DetailBand With {.Height = 20})
            lReport.Bands(1).Controls.Add(lDetail)
            ' Printing calls the probes' overrides, filling lHeader.Brick and one detail brick per
            ' task row.
            lReport.CreateDocument()

            ' 3 to 12 March (9 days) is a day scale under weeks: ten day cells of 1500 / 10 document units,
            ' Monday 3 March starting week 10 (seven days) and week 11 taking the last three.
            Dim lTicks = lHeader.Brick.Bricks.Cast(Of TextBrick).ToList()
            Assert.Equal({"Week-10", "Week-11", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12"}, lTicks.Select(Function(b) b.Text))
            ' Each day cell is 150 wide, so a full seven-day week is 7 × 150 = 1050, the trailing
            ' three-day week is 450, and the tenth day cell starts at 9 × 150 = 1350.
            Assert.Equal({1050.0F, 450.0F}, lTicks.Take(2).Select(Function(b) b.Rect.Width))
            Assert.Equal(1350.0F, lTicks.Last().Rect.X)

            ' A bar starts at its start day's cell and ends with its finish day's cell.
            Dim lBars = lDetail.Bricks.Select(Function(p) p.Bricks.Single(Function(b) b.BackColor = Color.SteelBlue).Rect).ToList()
            ' The first task covers cells 0 to 2, giving X 0 and width 3 × 150 = 450; the second
            ' starts in cell 2 at 300 and runs through the last cell, 8 × 150 = 1200; rounding
            ' absorbs float error.
            Assert.Equal({0.0, 450.0, 300.0, 1200.0}, {lBars(0).X, lBars(0).Width, lBars(1).X, lBars(1).Width}.Select(Function(v) Math.Round(v)))
        Finally
            UserSession.User.Culture = lUserCulture
            Thread.CurrentThread.CurrentCulture = lCulture
        End Try
    End Sub

    <Fact>
    Public Sub ChartDataSheetTabulatesEachSeriesUnderTheBars()
        Dim lCulture = Thread.CurrentThread.CurrentCulture
        Try
            ' The invariant culture fixes the decimal point, so values print as "15.5" whatever
            ' the machine's culture is.
            Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
            Dim lSales As New DataTable
            lSales.Columns.Add("Month") : lSales.Columns.Add("Actual", GetType(Double)) : lSales.Columns.Add("Budget", GetType(Double))
            lSales.Rows.Add("Jan", 10, 12) : lSales.Rows.Add("Feb", 20, 18) : lSales.Rows.Add("Mar", 15.5, 16)
            Dim lChart As New XRChart With {.Size = New Size(600, 250)}
            lChart.Series.Add(New Series("Actual") With {.ArgumentDataMember = "Month", .ValueDataMembersSerializable = "Actual"})
            ' With two value members the sheet prints the second minus the first, for example 10 −
            ' 12 = −2.0 and 15.5 − 16 = −0.5.
            lChart.Series.Add(New Series("Over budget") With {.ArgumentDataMember = "Month", .ValueDataMembersSerializable = "Budget;Actual"})
            For Each lSeries As Series In lChart.Series
                ' FixedPoint with precision 1 gives every value one decimal, so 10 prints as
                ' "10.0".
                lSeries.PointOptions.ValueNumericOptions.Format = NumericFormat.FixedPoint
                lSeries.PointOptions.ValueNumericOptions.Precision = 1
            Next
            Dim lSheet As New SheetProbe With {.ShowSeriesColor = True}
            lSheet.Chart = lChart
            Dim lReport As New XtraReport With {.DataSource = lSales}
            lReport.Bands.Add(New DetailBand With {.Height = 400})
            lReport.Bands(0).Controls.Add(lChart)
            lReport.Bands(0).Controls.Add(lSheet)
            lReport.CreateDocument()

            ' A row per series: its name, then a cell a point from where the plot starts; two values show their span.
            Dim lTexts = lSheet.Brick.Bricks.OfType(Of TextBrick).ToList()
            Assert.Equal({"Actual", "10.0", "20.0", "15.5", "Over budget", "-2.0", "2.0", "-0.5"}, lTexts.Select(Function(b) b.Text))
            ' The first value cell must start where the chart's diagram starts, compared to one
            ' decimal place.
            Assert.Equal(lSheet.DiagramBounds.X, lTexts(1).Rect.X, 1)
            ' Only bricks of exactly VisualBrick type count as swatches, which excludes text
            ' bricks; with ShowSeriesColor each series gets one, coloured in order from the
            ' chart's Default palette.
            Dim lSwatches = lSheet.Brick.Bricks.Where(Function(b) b.GetType() Is GetType(VisualBrick)).Select(Function(b) b.BackColor).Distinct()
            Assert.Equal({lChart.PaletteRepository("Default")(0).Color, lChart.PaletteRepository("Default")(1).Color}, lSwatches)
        Finally
            Thread.CurrentThread.CurrentCulture = lCulture
        End Try
    End Sub

    <Fact>
    Public Sub BubbleChartPlacesBubblesInSlotsOrAtTheirOffsets()
        ' One row 200 high holds two 200-wide columns, so the right column's cell starts at x 200.
        Dim lChart As New Chart(400, 200)
        Dim lRow As New Row(200)
        Dim lLeft As New Column(Color.Black, Brushes.White, 200), lRight As New Column(Color.Black, Brushes.White, 200)
        ' Bubbles without their own position fill slots in turn: centre, then the four corners;
        ' the sixth lands on the centre point again.
        For Each lId In {"centre", "top left", "top right", "bottom left", "bottom right", "sixth"}
            lLeft.Bubbles.Add(New Bubble(lId, Color.Red, Color.Orange, Color.Black, lId, 40, 20))
        Next
        ' The last two numbers are this bubble's own offsets; from its cell corner at x 200 they
        ' give (210, 20).
        lRight.Bubbles.Add(New Bubble("placed", Color.Blue, Color.White, Color.Black, New Font("Arial", 6), Brushes.Black, "placed", 30, 30, 10, 20))
        lRow.Columns.Add(lLeft)
        lRow.Columns.Add(lRight)
        lChart.Rows.Add(lRow)
        ' DrawChart sets each bubble's X and Y, which the asserts read back.
        lChart.DrawChart()

        Dim lPlaces = Enumerable.Range(0, 6).Select(Function(i) New Point(lLeft.Bubbles(i).X, lLeft.Bubbles(i).Y))
        Assert.Equal({New Point(80, 90), New Point(30, 40), New Point(130, 40), New Point(30, 140), New Point(130, 140), New Point(80, 90)}, lPlaces)
        ' A bubble with its own X and Y is placed at that offset from its cell's corner.
        Assert.Equal(New Point(210, 20), New Point(lRight.Bubbles(0).X, lRight.Bubbles(0).Y))
    End Sub

End Class
