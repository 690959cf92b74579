' Draws one row of a Gantt chart inside a DevExpress report band. Each printed row gets a panel
' brick that holds bars, summary bars, milestone markers, time lines and shaded column
' backgrounds. Before printing, BeforeReportPrint finds the overall date range, from the header or
' by scanning the data, and turns it into two tick lists: a coarse major scale and a finer minor
' scale whose unit depends on how many days the range spans. For each row, PutStateToBrick
' dispatches on each series' type to the drawing methods. These convert dates to minor-tick
' strings with GetSymbolTimeSlice, find the matching slot index in the minor list, and turn that
' index plus the position inside the slot into X offsets with GetLeft and GetWidth. The range
' fields and tick lists are shared state, and BeforeReportPrint must build them before any row is
' drawn.
#Region "Imports"
Imports DevExpress.XtraReports.UI
Imports Braletix.Reporting.Controls.Utils
Imports DevExpress.XtraPrinting
Imports System.Drawing
Imports System.ComponentModel
Imports DevExpress.XtraPrinting.Shape
Imports Braletix.Reporting.Controls.Utils.afGantt
Imports Braletix.Common
Imports System.Globalization
Imports Braletix.Common.DateTimeUtilities
#End Region

Namespace Controls.afGantt
  ''' <summary>
  ''' afGantt Readonly Object
  ''' </summary>
  ''' <remarks></remarks>
  ''' 
  <ToolboxBitmap(GetType(afGanttDetail), "Gantt.jpg")> _
  Public Class afGanttDetail

    Inherits XRControl
    ''' <summary>
    ''' Created only by the container constructor through InitializeComponent; Dispose releases it
    ''' when it has been set.
    ''' </summary>
    Private components As IContainer = Nothing

    ''' <summary>
    ''' Start and finish field names taken from the first series in BeforeReportPrint. Bars, summary
    ''' bars and the null checks in PutStateToBrick read row dates through these names rather than
    ''' through each series' own fields.
    ''' </summary>
    Private gStartField As String
    Private gEndField As String
    Private gProgressField As String
    Private gTextColor As Color
    Private gFirstSeries As afGanttSeries
    ''' <summary>
    ''' The overall chart range. Date.MinValue in gStartDate means no range was computed, and
    ''' PutStateToBrick then draws nothing.
    ''' </summary>
    Private gStartDate As Date = Date.MinValue
    Private gEndDate As Date = Date.MinValue
    Private gCultureInfo As CultureInfo = Nothing
    ''' <summary>
    ''' Tick lists built by BeforeReportPrint. Element 0 is a label such as "Weeks" or "Months"
    ''' naming the unit, and the rest are tick strings, so the number of slots is Count - 1.
    ''' DrawGanttDividerBar reads the major label to choose how to group minor ticks under major
    ''' ones.
    ''' </summary>
    Private gMajorTicks, gMinorTicks As ArrayList
    ''' <summary>
    ''' Width of one minor tick slot in the panel; each drawing method recomputes it from the panel
    ''' width before use.
    ''' </summary>
    Private gMinorBarWidth As Single = 0.0
    Private vDataTable As System.Data.DataTable
    Private gSeries As SeriesCollection
    Private gShape As String
    ''' <summary>
    ''' First-of-month dates, one per major month tick in order. Only GetMonths fills this list, and
    ''' only when it builds major ticks.
    ''' </summary>
    Private gMajorTickDates As New ArrayList
    Private gMilestoneColor As Color = Color.Black
    ''' <summary>
    ''' Upper bound on milestone marker size; DrawGanttSymbol uses the smaller of this and the panel
    ''' height minus 4.
    ''' </summary>
    Private gMilestoneHeight As Integer = 25
    ''' <summary>
    ''' When set, supplies the chart range through CalcStart and CalcEnd instead of a scan of the
    ''' rows.
    ''' </summary>
    Private gHeader As afGanttHeader = Nothing
    Private gMonthLength As Single = 0.0

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      If disposing AndAlso Not components Is Nothing Then components.Dispose()
      MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
      components = New System.ComponentModel.Container()
    End Sub

    ''' <summary>
    ''' Series drawn in order for each row; the first one also supplies the field names that
    ''' determine the chart range.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    <Description("Series collection for gantt chart")> _
    <Browsable(True)> _
    <Category("Gantt Chart")> _
    Public Property GanttSeriesCollection() As SeriesCollection
      Get
        Return gSeries
      End Get
      Set(ByVal value As SeriesCollection)
        gSeries = value
      End Set
    End Property

    <Category("Gantt Chart")> _
    <Description("Culture information for Gantt Chart")> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    <Browsable(False)> _
    Public Property GanttCultureInfo() As CultureInfo
      Get
        'Return the culture of the build report
        If Not Globalization.CultureInfo.CurrentCulture.Name _
             .Equals(UserSession.User.Culture, StringComparison.OrdinalIgnoreCase) Then
          ' When the thread culture name differs from the session user's culture, compared
          ' ignoring case, a new CultureInfo for the session culture is built on each read.
          ' getDayNumberInWeek takes its first day of the week from this property.
          Return New Globalization.CultureInfo(UserSession.User.Culture)
        Else
          Return Globalization.CultureInfo.CurrentCulture
        End If
      End Get
      Set(ByVal Value As CultureInfo)
        gCultureInfo = Value
      End Set
    End Property

    <Category("Gantt Chart")> _
   <Browsable(True)> _
   <Description("Milestone drawing color")> _
   <EditorBrowsable(EditorBrowsableState.Never)> _
    Public Property MilestoneColor() As Color
      Get
        Return gMilestoneColor
      End Get
      Set(ByVal value As Color)
        gMilestoneColor = value
      End Set
    End Property

    <Category("Gantt Chart")> _
      <Description("Milestone height in pixels")> _
      <EditorBrowsable(EditorBrowsableState.Never)> _
    <Browsable(True)> _
      Public Property MilestoneHeight() As Integer
      Get
        Return gMilestoneHeight
      End Get
      Set(ByVal value As Integer)
        gMilestoneHeight = value

      End Set
    End Property

   <EditorBrowsable(EditorBrowsableState.Never)> _
  <Category("Gantt Chart")> _
  <Description("Milestone height in pixels")> _
  <Browsable(True)> _
    Public Property GanttHeader() As afGanttHeader
      Get
        Return gHeader
      End Get
      Set(ByVal value As afGanttHeader)
        gHeader = value
      End Set
    End Property

    Private Function DrawMajorTick(ByVal pDisplayText As String, _
                                   ByVal pWidth As Single) As DevExpress.XtraPrinting.VisualBrick
      Dim lBrick As New VisualBrick

      Return lBrick
    End Function

    ''' <summary>
    ''' Devide the date difference. This will be Month, week days etc.
    ''' </summary>
    ''' <param name="pStartDate">Start date</param>
    ''' <param name="pEndDate">End Date</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetMajorTimeSlice(ByVal pStartDate As DateTime, ByVal pEndDate As DateTime) As ArrayList
      ' Picks the major scale from the span in whole days: 0–28 gives weeks, 29–180 months,
      ' 181–550 quarters and 551–7000 years. A negative span, or one over 7000 days, returns
      ' Nothing, which stops PutStateToBrick from drawing. For example, 1 Jan to 15 Mar of a
      ' non-leap year is 73 days, so month ticks are used.
      Dim lDateDifference As Integer

      lDateDifference = pEndDate.Subtract(pStartDate).Days

      If lDateDifference >= 0 AndAlso lDateDifference <= 28 Then
        Return GetWeeks(pStartDate, pEndDate, True)
      ElseIf lDateDifference >= 29 AndAlso lDateDifference <= 180 Then
        Return GetMonths(pStartDate, pEndDate, True)
      ElseIf lDateDifference >= 181 AndAlso lDateDifference <= 550 Then
        Return GetQuarters(pStartDate, pEndDate, True)
      ElseIf lDateDifference >= 551 AndAlso lDateDifference <= 7000 Then
        Return GetYears(pStartDate, pEndDate)
      End If

      Return Nothing
    End Function

    ''' <summary>
    ''' Uses the same day thresholds as GetMajorTimeSlice but one unit finer (days, weeks, months,
    ''' quarters), so each major tick covers a run of consecutive minor ticks. GetSymbolTimeSlice,
    ''' GetLeft and GetWidth repeat these thresholds, and all of them must stay in step.
    ''' </summary>
    Private Function GetMinorTimeSlice(ByVal pStartDate As DateTime, ByVal pEndDate As DateTime) As ArrayList
      Dim lDateDifference As Integer

      lDateDifference = pEndDate.Subtract(pStartDate).Days

      If lDateDifference >= 0 AndAlso lDateDifference <= 28 Then
        Return GetDays(pStartDate, pEndDate)
      ElseIf lDateDifference >= 29 AndAlso lDateDifference <= 180 Then
        Return GetWeeks(pStartDate, pEndDate, False)
      ElseIf lDateDifference >= 181 AndAlso lDateDifference <= 550 Then
        Return GetMonths(pStartDate, pEndDate, False)
      ElseIf lDateDifference >= 551 AndAlso lDateDifference <= 7000 Then
        Return GetQuarters(pStartDate, pEndDate, False)
      End If

      Return Nothing
    End Function

    ''' <summary>
    ''' Lists every calendar day from start to end inclusive as "M-D" with no year, after the "Days"
    ''' label. For example, 30 Dec to 2 Jan gives 12-30, 12-31, 1-1 and 1-2. DrawGanttDividerBar
    ''' rebuilds the year from gStartDate when it parses these.
    ''' </summary>
    Private Function GetDays(ByVal pStartDate As DateTime, ByVal pEndDate As DateTime) As ArrayList
      Dim lStartWeekDayNumber, lEndWeekDayNumber, lFirstDayofWeek As Integer
      Dim lDayArray As New ArrayList

      lDayArray.Add("Days")
      lFirstDayofWeek = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek
      lStartWeekDayNumber = pStartDate.DayOfWeek
      lEndWeekDayNumber = pEndDate.DayOfWeek

      While pStartDate <= pEndDate
        lDayArray.Add(pStartDate.Month.ToString + "-" + pStartDate.Day.ToString)
        pStartDate = pStartDate.AddDays(1)
      End While

      Return lDayArray
    End Function

    ''' <summary>
    ''' Walks day by day and adds a tick each time GetWeekNumber changes, so a week is listed once
    ''' even when only part of it falls in range. Major ticks are "Week-N"; minor ticks are
    ''' "yyyy-N", which matches the format GetSymbolTimeSlice builds for the same range.
    ''' </summary>
    Private Function GetWeeks(ByVal pStartDate As DateTime, _
                              ByVal pEndDate As DateTime, _
                              ByVal pPrefix As Boolean) As ArrayList
      Dim lWeekNumber, lEndWeekNumber, lStartWeekNumber, lFirstDayofWeek As Integer
      Dim lWeekArray As New ArrayList
      Dim lThisWeekNumber As Integer = 0

      lWeekNumber = 0
      lThisWeekNumber = 0

      lFirstDayofWeek = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek
      lStartWeekNumber = pStartDate.DayOfWeek
      lEndWeekNumber = pEndDate.DayOfWeek

      ' Add "Weeks" then the list of weeks
      lWeekArray.Add("Weeks")

      ' Get the weeks
      While pStartDate <= pEndDate
        ' A failure for any day is ignored, and that day simply adds no tick.
        Try
          lThisWeekNumber = GetWeekNumber(pStartDate)
          If lThisWeekNumber <> lWeekNumber Then
            If pPrefix Then
              lWeekArray.Add("Week-" & lThisWeekNumber.ToString)
            Else
              ' A week 1 met in December belongs to the next year, because GetWeekNumber maps a
              ' December week 53 onto the next year's first week. The tick therefore carries the
              ' next year's number, as GetSymbolTimeSlice does.
              If pStartDate.Month = 12 AndAlso lThisWeekNumber = 1 Then
                lWeekArray.Add((pStartDate.Year + 1).ToString & "-" & lThisWeekNumber.ToString)
              Else
                lWeekArray.Add(pStartDate.Year.ToString & "-" & lThisWeekNumber.ToString)
              End If
            End If

            lWeekNumber = lThisWeekNumber
          End If


        Catch
          ' Ignore the error
        End Try

        pStartDate = pStartDate.AddDays(1)
      End While

      Return lWeekArray
    End Function

    ''' <summary>
    ''' Builds month ticks. With pSuffix the ticks are culture-formatted "MMM-yy" labels for the
    ''' major scale, and each month's first day is recorded in gMajorTickDates. Without it they are
    ''' "yyyy-m" minor ticks that match GetSymbolTimeSlice.
    ''' </summary>
    Private Function GetMonths(ByVal pStartDate As DateTime, _
                               ByVal pEndDate As DateTime, _
                               ByVal pSuffix As Boolean) As ArrayList
      Dim lThisMonthNumber, lLastMonthNumber, lQuarter, lEndMonth As Integer
      Dim lMonthArray As New ArrayList

      ' Add "Months" then the list of months
      lMonthArray.Add("Months")

      ' Get the months
      lLastMonthNumber = 0
      lThisMonthNumber = 0

      If Not pSuffix Then
        lQuarter = GetQuarter(pStartDate.Month)
        lEndMonth = GetQuarter(pEndDate.Month) * 3

        'Ensure the quarter ends with the last month for the quarter
        pStartDate = New Date(pStartDate.Year, pStartDate.Month, 1)
        ' For minor ticks the end moves to the last month of its quarter, so the month list fills
        ' the final quarter tick. The day is clamped to that month's length; for example, 31 May
        ' becomes 30 June.
        pEndDate = New Date(pEndDate.Year, lEndMonth, Math.Min(pEndDate.Day, Date.DaysInMonth(pEndDate.Year, lEndMonth)))
      Else
        pStartDate = New Date(pStartDate.Year, pStartDate.Month, 1)
      End If

      ' Both branches start on day 1, which keeps the end month in the loop even when its day is
      ' earlier than the start's. Without this, 20 Jan to 10 Mar would stop after 20 Feb.
      While pStartDate <= pEndDate
        Try
          lThisMonthNumber = pStartDate.Month

          If lThisMonthNumber <> lLastMonthNumber Then
            If pSuffix Then
              lMonthArray.Add(pStartDate.ToString("MMM-yy"))
              ' pStartDate is already the 1st here, so this adds that same date.
              gMajorTickDates.Add(pStartDate.AddDays(pStartDate.Day * -1 + 1))
            Else
              lMonthArray.Add(pStartDate.Year.ToString & "-" & lThisMonthNumber.ToString)
            End If

            lLastMonthNumber = lThisMonthNumber
          End If

        Catch
          ' Ignore the error
        End Try

        pStartDate = pStartDate.AddMonths(1)
      End While

      Return lMonthArray
    End Function

    ''' <summary>
    ''' Any month outside 1–9 falls to quarter 4, including values outside 1–12.
    ''' </summary>
    Private Function GetQuarter(ByVal pMonth As Integer) As Integer
      If pMonth >= 1 AndAlso pMonth <= 3 Then ' Quarter 1
        Return 1
      ElseIf pMonth >= 4 AndAlso pMonth <= 6 Then ' Quarter 2
        Return 2
      ElseIf pMonth >= 7 AndAlso pMonth <= 9 Then ' Quarter 3
        Return 3
      End If

      Return 4 ' Quarter 4
    End Function

    ''' <summary>
    ''' Builds quarter ticks by stepping one month at a time and adding the year-quarter string
    ''' whenever it changes. The string is "yyyy-Qn" for the major scale and "yyyy-n" for minor
    ''' ticks, which matches GetSymbolTimeSlice. For example, with pPrefix, 15 Nov 2020 to 10 Mar
    ''' 2021 gives 2020-Q4 and 2021-Q1.
    ''' </summary>
    Public Function GetQuarters(ByVal pStartDate As DateTime, _
                   ByVal pEndDate As DateTime, ByVal pPrefix As Boolean) As ArrayList
      Dim lQuarterNumberArray As New ArrayList
      Dim lThisQuarterNumber, lLastQuarterNumber As String
      lLastQuarterNumber = ""
      lThisQuarterNumber = ""

      lQuarterNumberArray.Add("Quarters")

      If Not pPrefix Then
        ' Rebuilding from year, month and day drops any time of day from the start.
        pStartDate = New Date(pStartDate.Year, pStartDate.Month, pStartDate.Day)
        ' For minor ticks the end moves to December of its year, so the quarter list runs to the
        ' end of the last year tick. Keeping the day is valid because December has 31 days.
        pEndDate = New Date(pEndDate.Year, 12, pEndDate.Day)
      Else
        pStartDate = New Date(pStartDate.Year, pStartDate.Month, 1)
      End If

      While pStartDate <= pEndDate
        Try
          Dim lThisQuarter As Int32 = GetQuarter(pStartDate.Month)
          If pPrefix Then
            lThisQuarterNumber = pStartDate.Year.ToString + "-Q" + lThisQuarter.ToString
          Else
            lThisQuarterNumber = pStartDate.Year.ToString + "-" + lThisQuarter.ToString
          End If
          If Not lThisQuarterNumber.Equals(lLastQuarterNumber) Then
            lQuarterNumberArray.Add(lThisQuarterNumber)
            lLastQuarterNumber = lThisQuarterNumber
          End If
        Catch
          ' Ignore the error
        End Try
        pStartDate = pStartDate.AddMonths(1)
      End While

      Return lQuarterNumberArray
    End Function

    ''' <summary>
    ''' Adds each distinct year reached by stepping monthly from the first of the start month to the
    ''' end. For example, 1 Jul 2019 to 1 Feb 2021 gives 2019, 2020 and 2021.
    ''' </summary>
    Public Function GetYears(ByVal pStartDate As DateTime, _
                ByVal pEndDate As DateTime) As ArrayList
      Dim lYearArray As New ArrayList
      Dim lThisYear, lLastYear As String
      lThisYear = ""
      lLastYear = ""

      lYearArray.Add("Years")
      pStartDate = New Date(pStartDate.Year, pStartDate.Month, 1)

      While pStartDate <= pEndDate
        Try
          lThisYear = pStartDate.Year.ToString

          If Not lThisYear.Equals(lLastYear) Then
            lYearArray.Add(lThisYear)
            lLastYear = lThisYear
          End If
        Catch

        End Try
        pStartDate = pStartDate.AddMonths(1)
      End While

      Return lYearArray

    End Function

    ''' <summary>
    ''' The week number comes from GetWeekOfYear. A December date in week 53 is given the week
    ''' number of 1 January of the next year, so the year's last days and the next year's first days
    ''' produce no tick change between them.
    ''' </summary>
    Private Function GetWeekNumber(ByVal pDate As DateTime) As Integer
      Dim lCal As Calendar = GanttCultureInfo.Calendar
      Dim lWeekNumber As Integer

      lWeekNumber = GetWeekOfYear(pDate)

      If lWeekNumber = 53 And pDate.Month = 12 Then
        ' Consider the week 53 to be first week of the next year.
        lWeekNumber = GetWeekOfYear(CDate(CStr(pDate.Year + 1) & ".01.01"))
      End If

      Return lWeekNumber
    End Function

    ''' <summary>
    ''' Both constructors create a new series collection, so BeforeReportPrint can read its Count
    ''' directly.
    ''' </summary>
    Public Sub New()
      MyBase.New()

      gSeries = New SeriesCollection
    End Sub

    ''' <summary>
    ''' Registers the control with the given container and creates the components container that
    ''' Dispose later releases.
    ''' </summary>
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
      MyBase.New()

      ' Required for Windows.Forms Class Composition Designer support
      container.Add(Me)

      'This call is required by the Windows.Forms Form Designer.
      InitializeComponent()

      gSeries = New SeriesCollection
    End Sub

    ''' <summary>
    ''' A PanelBrick is returned so PutStateToBrick can cast the brick and add child bricks to it
    ''' for each row.
    ''' </summary>
    Protected Overrides Function CreateBrick(ByVal childrenBricks As VisualBrick()) As VisualBrick
      Return New PanelBrick(Me)
    End Function

    ''' <summary>
    ''' Runs before printing. It resets the shared range, reads the first series' field names, finds
    ''' the date range and builds both tick lists. Any early exit leaves gStartDate at
    ''' Date.MinValue, which makes PutStateToBrick skip drawing.
    ''' </summary>
    Protected Overrides Sub BeforeReportPrint()
      MyBase.BeforeReportPrint()
      ' GetMonths appends to gMajorTickDates, so the list must be emptied before the tick lists
      ' are rebuilt, or dates from an earlier run would shift the month columns.
      gMajorTickDates.Clear()
      gStartDate = Date.MinValue
      gEndDate = Date.MinValue

      If Report.DataSource Is Nothing Then Exit Sub
      If gSeries.Count = 0 Then Exit Sub
      gFirstSeries = Me.GanttSeriesCollection(0)
      ' An empty field name passes these checks; the scan below then uses the other field for both
      ' ends of the range.
      If gFirstSeries.StartField Is Nothing Then Exit Sub
      If gFirstSeries.FinishField Is Nothing Then Exit Sub

      gStartField = gFirstSeries.StartField
      gEndField = gFirstSeries.FinishField

      ' A DataTable is used directly and a DataView through a copy of its rows. Any other source
      ' is treated as a DataSet, and its first table is used.
      If TypeOf Report.DataSource Is DataTable Then
        vDataTable = CType(Report.DataSource, DataTable)
      ElseIf TypeOf Report.DataSource Is DataView Then
        vDataTable = CType(Report.DataSource, DataView).ToTable()
      Else
        vDataTable = CType(Report.DataSource, DataSet).Tables(0)
      End If

      ' With a header and at least one row, the range comes from the header's CalcStart and
      ' CalcEnd; otherwise it is scanned from the rows.
      If Not gHeader Is Nothing And vDataTable.Rows.Count > 0 Then
        gStartDate = gHeader.CalcStart
        gEndDate = gHeader.CalcEnd
      Else
        ' The start is the smallest start value and the end is the largest finish value, skipping
        ' DBNull. When one field name is empty, the other field serves for both. For example, rows
        ' of 3–10 Mar and 1–20 Mar give 1 Mar to 20 Mar, a 19-day span, so days are the minor
        ' scale and weeks the major.
        For Each lDataRow As DataRow In vDataTable.Rows
          If gStartField.Length = 0 Then
            If Not lDataRow.Item(gEndField) Is DBNull.Value Then
              If gStartDate = Date.MinValue Then
                gStartDate = Convert.ToDateTime(lDataRow.Item(gEndField))
              ElseIf gStartDate > Convert.ToDateTime(lDataRow.Item(gEndField)) Then
                gStartDate = Convert.ToDateTime(lDataRow.Item(gEndField))
              End If
            End If
          ElseIf Not lDataRow.Item(gStartField) Is DBNull.Value Then
            If gStartDate = Date.MinValue Then
              gStartDate = Convert.ToDateTime(lDataRow.Item(gStartField))
            ElseIf gStartDate > Convert.ToDateTime(lDataRow.Item(gStartField)) Then
              gStartDate = Convert.ToDateTime(lDataRow.Item(gStartField))
            End If
          End If

          If gEndField.Length = 0 Then
            If Not lDataRow.Item(gStartField) Is DBNull.Value Then
              If gEndDate = Date.MinValue Then
                gEndDate = Convert.ToDateTime(lDataRow.Item(gStartField))
              ElseIf gEndDate < Convert.ToDateTime(lDataRow.Item(gStartField)) Then
                gEndDate = Convert.ToDateTime(lDataRow.Item(gStartField))
              End If
            End If
          ElseIf Not lDataRow.Item(gEndField) Is DBNull.Value Then
            If gEndDate = Date.MinValue Then
              gEndDate = Convert.ToDateTime(lDataRow.Item(gEndField))
            ElseIf gEndDate < Convert.ToDateTime(lDataRow.Item(gEndField)) Then
              gEndDate = Convert.ToDateTime(lDataRow.Item(gEndField))
            End If
          End If
        Next
      End If
      ' Both lists come from the same range, so a date's minor slot and the major groupings agree.
      ' Either list may be Nothing when the span is outside 0–7000 days.
      gMinorTicks = GetMinorTimeSlice(gStartDate, gEndDate)
      gMajorTicks = GetMajorTimeSlice(gStartDate, gEndDate)
    End Sub


    ''' <summary>
    ''' Called for each printed row. It draws every series, in collection order, into this row's
    ''' panel using the current data row, and draws nothing when no range or tick lists exist.
    ''' </summary>
    Protected Overrides Sub PutStateToBrick(ByVal brick As VisualBrick, ByVal ps As PrintingSystem)
      MyBase.PutStateToBrick(brick, ps)

      If gStartDate = Date.MinValue Then Exit Sub
      If gMinorTicks Is Nothing OrElse gMajorTicks Is Nothing Then Exit Sub

      Dim lPanelBrick As PanelBrick = CType(brick, PanelBrick)
      Dim lRowView As System.Data.DataRowView = CType(Report.GetCurrentRow(), System.Data.DataRowView)

      For Each lSeries As afGanttSeries In Me.GanttSeriesCollection

        ' Bar and progress-bar series first shade the major-tick columns. They then draw a bar
        ' when the row has both dates; with only one of the two they draw a milestone marker
        ' instead.
        If lSeries.SeriesType = afGanttSeriesType.Bar OrElse lSeries.SeriesType = afGanttSeriesType.ProgressBar Then
          DrawGanttDividerBar(lPanelBrick)
          ' The field names tested are the series' own, but the values tested come from the first
          ' series' start and finish fields.
          If Not String.IsNullOrEmpty(lSeries.StartField) AndAlso lRowView.Item(gStartField) IsNot DBNull.Value AndAlso _
              Not String.IsNullOrEmpty(lSeries.FinishField) AndAlso lRowView.Item(gEndField) IsNot DBNull.Value Then
            DrawGanttBar(lPanelBrick, lSeries, lRowView)
          Else
            Dim lHasStart As Integer = If(String.IsNullOrEmpty(lSeries.StartField) OrElse lRowView.Item(lSeries.StartField) Is DBNull.Value OrElse lRowView.Item(lSeries.StartField).ToString.Length = 0, 0, 1)
            Dim lHasFinish As Integer = If(String.IsNullOrEmpty(lSeries.FinishField) OrElse lRowView.Item(lSeries.FinishField) Is DBNull.Value OrElse lRowView.Item(lSeries.FinishField).ToString.Length = 0, 0, 1)
            ' lHasStart and lHasFinish are 0 or 1, so the bitwise Or is nonzero, and taken as
            ' True, when either date has text.
            If lHasStart Or lHasFinish Then
              DrawGanttSymbol(lPanelBrick, lSeries, lRowView)
            End If
          End If
        ElseIf lSeries.SeriesType = afGanttSeriesType.TimeNow Then
          ' A TimeNow series draws a line at today's date, but only on rows whose start value is
          ' present.
          If lRowView.Item(gStartField) IsNot Nothing AndAlso lRowView.Item(gStartField) IsNot DBNull.Value AndAlso lRowView.Item(gEndField) IsNot Nothing Then
            DrawGanttTimeLine(lPanelBrick, lSeries, Today)
          End If
        ElseIf lSeries.SeriesType = afGanttSeriesType.TimeLine Then
          ' A TimeLine series draws its line at the date held in its own start field, when that
          ' value parses as a date.
          If lRowView.Item(gStartField) IsNot Nothing AndAlso lRowView.Item(gStartField) IsNot DBNull.Value AndAlso lRowView.Item(gEndField) IsNot Nothing AndAlso IsDate(lRowView.Item(lSeries.StartField)) Then
            DrawGanttTimeLine(lPanelBrick, lSeries, CDate(lRowView.Item(lSeries.StartField)))
          End If
        ElseIf lSeries.SeriesType = afGanttSeriesType.SummaryBar Then
          ' Summary bars also shade the columns first, then need both range dates to be non-null
          ' before drawing.
          DrawGanttDividerBar(lPanelBrick)
          If lRowView.Item(gStartField) IsNot Nothing AndAlso lRowView.Item(gStartField) IsNot DBNull.Value AndAlso _
            lRowView.Item(gEndField) IsNot Nothing AndAlso lRowView.Item(gEndField) IsNot DBNull.Value Then
            DrawGanttSummaryBar(lPanelBrick, lSeries, lRowView)
          End If
        End If
      Next

    End Sub
    ''' <summary>
    ''' Draws a bar at half the normal height, centred vertically unless the series sets a top, with
    ''' an arrow shape under each end. Position and width come from the same slot search as
    ''' DrawGanttBar, but the end date is not clamped to the chart range.
    ''' </summary>
    Private Sub DrawGanttSummaryBar(ByVal pPanel As PanelBrick, ByVal pSeries As afGanttSeries, ByVal pDataRow As System.Data.DataRowView)
      Dim lStartDate As Date = CDate(pDataRow.Item(gStartField))
      Dim lEndDate As Date = CDate(pDataRow.Item(gEndField))
      Dim lStartPath As Boolean
      Dim lEndPath As Boolean
      Dim lBarWidth As Single
      Dim lBarHeight As Single
      Dim lLeft As Single = 0.0
      Dim lTop As Single
      Dim lStartSymbol As String = GetSymbolTimeSlice(gStartDate, gEndDate, lStartDate)
      Dim lEndSymbol As String = GetSymbolTimeSlice(gStartDate, gEndDate, lEndDate)
      lStartPath = False
      lEndPath = False

      ' The divisor is Count - 1 because element 0 of the tick list is its label.
      gMinorBarWidth = pPanel.Rect.Width / (gMinorTicks.Count - 1)
      Dim lcount As Integer = 0
      lBarWidth = 0

      ' For example, a panel height of 42 and no series height give a bar (42 - 2) * 0.5 = 20 high
      ' and a top of (42 - 20) / 2 = 11.
      lBarHeight = _
       IIf(pSeries.Height = 0, (pPanel.Rect.Height - 2) * 50 / 100, (pSeries.Height * 50 / 100))
      lTop = IIf(pSeries.Top = 0, (pPanel.Rect.Height - lBarHeight) / 2, pSeries.Top)

      ' lcount is the index in gMinorTicks, with the label at 0, so the first real tick is slot 1;
      ' GetLeft subtracts 1 to get the slot's offset from the panel's left edge.
      For Each lData As String In gMinorTicks
        If lData.Equals(lStartSymbol.Trim) Then
          lStartPath = True
          lLeft = GetLeft(gStartDate, gEndDate, lStartDate, lcount, lLeft, gMinorBarWidth)
        End If
        If lData.Equals(lEndSymbol.Trim) Then
          ' If the start date's tick was never found, for example because the start lies before
          ' the first tick, the bar starts at the panel's left edge.
          If lStartPath = False Then
            lLeft = 0.0
          End If
          lEndPath = True
          ' GetWidth measures from lLeft to the end date's position and adds one day's worth of
          ' the minor unit, so the end date itself is covered.
          lBarWidth = GetWidth(gStartDate, gEndDate, lEndDate, lcount, 0.0F, lLeft, gMinorBarWidth)

          Dim lBrick As New VisualBrick(pPanel.BorderStyle, 1, Color.Transparent, pSeries.SeriesColor)
          lBrick.Rect = New RectangleF(lLeft, lTop, lBarWidth, lBarHeight)

          Dim lStartArrowBrick As ShapeBrick
          lStartArrowBrick = New ShapeBrick
          Dim lStartArrow As ShapeArrow
          lStartArrow = New ShapeArrow
          lStartArrow.Fillet = 30
          lStartArrow.ArrowHeight = 90
          lStartArrow.ArrowWidth = 0
          lStartArrowBrick.Shape = lStartArrow
          lStartArrowBrick.LineWidth = 0
          lStartArrowBrick.FillColor = pSeries.SeriesColor
          lStartArrowBrick.Angle = 180
          lStartArrowBrick.BackColor = Color.Transparent
          lStartArrowBrick.BorderWidth = 0.0
          ' Each arrow is 32 by 30, rotated 180 degrees, and sits 13 units above the bar's bottom.
          ' The start arrow is shifted 7 left of the bar start and the end arrow 20 left of the
          ' bar end.
          lStartArrowBrick.Rect = New RectangleF(lLeft - 7, lBrick.Rect.Y + lBrick.Rect.Height - 13, 32, 30)

          Dim lEndArrowBrick As ShapeBrick
          lEndArrowBrick = New ShapeBrick
          Dim lEndArrow As ShapeArrow
          lEndArrow = New ShapeArrow
          lEndArrow.Fillet = 30
          lEndArrow.ArrowHeight = 90
          lEndArrow.ArrowWidth = 0
          lEndArrowBrick.Shape = lEndArrow
          lEndArrowBrick.LineWidth = 0
          lEndArrowBrick.FillColor = pSeries.SeriesColor
          lEndArrowBrick.Angle = 180
          lEndArrowBrick.BackColor = Color.Transparent
          lEndArrowBrick.BorderWidth = 0.0
          lEndArrowBrick.Rect = New RectangleF(lLeft + lBarWidth - 20, lBrick.Rect.Y + lBrick.Rect.Height - 13, 32, 30)


          pPanel.Bricks.Add(lStartArrowBrick)
          pPanel.Bricks.Add(lEndArrowBrick)
          pPanel.Bricks.Add(lBrick)

        End If

        lcount += 1
      Next
    End Sub

    ''' <summary>
    ''' Draws a vertical dashed line at pDate's position from near the panel top. The line is as
    ''' tall as the series height or, when that is 0, the whole panel. No line is drawn when pDate's
    ''' tick string is not in the minor list, as with a date outside the chart range.
    ''' </summary>
    Private Sub DrawGanttTimeLine(ByVal pPanel As PanelBrick, _
                                  ByVal pSeries As afGanttSeries, _
                                  ByVal pDate As Date)
      Dim lLeft, lHeight, lTop As Single
      Dim lLastLeft As Single = 0.0
      Dim lSymbol As String

      lTop = pSeries.Top

      lSymbol = GetSymbolTimeSlice(gStartDate, gEndDate, pDate)

      gMinorBarWidth = pPanel.Rect.Width / (gMinorTicks.Count - 1)
      Dim lcount As Integer = 0

      lHeight = _
       IIf(pSeries.Height = 0, pPanel.Rect.Height, pSeries.Height)

      For Each lData As String In gMinorTicks
        If lData.Equals(lSymbol.Trim) Then
          lLeft = GetLeft(gStartDate, gEndDate, pDate, lcount, lLastLeft, gMinorBarWidth)
          Dim lBrick As New LineBrick
          lBrick.Rect = New RectangleF(lLeft, 0.01, 1.5, lHeight)
          lBrick.BackColor = Color.Transparent
          lBrick.ForeColor = pSeries.SeriesColor
          lBrick.BorderWidth = 0
          lBrick.LineWidth = 1.0
          lBrick.LineDirection = DevExpress.XtraReports.UI.LineDirection.Vertical
          lBrick.LineStyle = Drawing2D.DashStyle.Dash
          pPanel.Bricks.Add(lBrick)
        End If
        lcount += 1
      Next


    End Sub
    ''' <summary>
    ''' Draws a four-sided milestone marker for a row that has only one of its dates. It uses the
    ''' finish date, and falls back to the start date when reading the finish value as a date
    ''' throws, as CDate does on DBNull.
    ''' </summary>
    Private Sub DrawGanttSymbol(ByVal pPanel As PanelBrick, _
                                 ByVal pSeries As afGanttSeries, _
                                 ByVal pDataRow As System.Data.DataRowView)
      Dim lLeft, lHeight, lTop As Single

      Dim lLastLeft As Single = 0.0
      Dim lDate As Date
      Dim lSymbol As String

      Dim lMilestoneDimension As Single

      Try
        lDate = CDate(pDataRow.Item(pSeries.FinishField))
      Catch Ex As Exception
        lDate = CDate(pDataRow.Item(pSeries.StartField))
      End Try
      lSymbol = GetSymbolTimeSlice(gStartDate, gEndDate, lDate)

      gMinorBarWidth = pPanel.Rect.Width / (gMinorTicks.Count - 1)
      Dim lcount As Integer = 0

      ' The marker is square, lHeight on each side, capped at the panel height minus 4 so that it
      ' fits with the default top of 2. For example, a panel of 20 and a MilestoneHeight of 25
      ' give a 16 by 16 marker.
      lHeight = If(pPanel.Rect.Height - 4 < gMilestoneHeight, pPanel.Rect.Height - 4, gMilestoneHeight)

      lMilestoneDimension = lHeight
      lTop = If(pSeries.Top = 0, 2, pSeries.Top)

      For Each lData As String In gMinorTicks

        If lData.Equals(lSymbol.Trim) Then

          lLeft = GetLeft(gStartDate, gEndDate, lDate, lcount, lLastLeft, gMinorBarWidth)

          Dim lBrick1 As New ShapeBrick
          Dim lShape1 As New ShapePolygon
          lShape1.NumberOfSides = 4
          lBrick1.Shape = lShape1

          ' The fill comes from the series' MilestoneColor, not from this control's MilestoneColor
          ' property.
          lBrick1.FillColor = pSeries.MilestoneColor
          lBrick1.BackColor = Color.Transparent
          lBrick1.BorderWidth = 0.0F
          ' The marker is centred horizontally on the date's position by shifting it left by half
          ' its width.
          lBrick1.Rect = New RectangleF(lLeft - (lMilestoneDimension / 2), lTop, lMilestoneDimension, lHeight)
          pPanel.Bricks.Add(lBrick1)

        End If
        lcount += 1
      Next

    End Sub

    ''' <summary>
    ''' Draws a plain or progress bar between the row's start and finish dates, found by matching
    ''' their minor-tick strings in gMinorTicks. A finish after the chart end is pulled back to the
    ''' end date so the bar stays inside the panel, and a start before the chart range is drawn from
    ''' the left edge.
    ''' </summary>
    Private Sub DrawGanttBar(ByVal pPanel As PanelBrick, _
                                 ByVal pSeries As afGanttSeries, _
                                 ByVal pDataRow As System.Data.DataRowView)
      Dim lStartDate As Date = CDate(pDataRow.Item(gStartField))
      Dim lEndDate As Date = CDate(pDataRow.Item(gEndField))
      Dim lStartPath As Boolean
      Dim lEndPath As Boolean
      Dim lBarWidth As Single
      Dim lBarHeight As Single
      Dim lLeft As Single = 0.0
      Dim lTop As Single
      Dim lStartSymbol As String = GetSymbolTimeSlice(gStartDate, gEndDate, lStartDate)
      Dim lEndSymbol As String = GetSymbolTimeSlice(gStartDate, gEndDate, lEndDate)

      'Set the bar end to the selected week start date
      If DateDiff(DateInterval.Day, lEndDate, gEndDate) < 0 Then
        lEndDate = gEndDate
        lEndSymbol = GetSymbolTimeSlice(gStartDate, gEndDate, lEndDate)
      End If

      Dim lBarProgress As Decimal = Nothing
      ' Calculating the progress bar
      If pSeries.SeriesType = afGanttSeriesType.ProgressBar Then
        ' A progress bar with equal start and finish draws nothing. Otherwise the progress field
        ' becomes a Decimal that later scales the full bar width, so a value of 0.4 draws 40% of
        ' the bar.
        If lStartDate = lEndDate Then Exit Sub
        lBarProgress = CDec(pDataRow.Item(pSeries.ProgressField))
      End If


      lStartPath = False
      lEndPath = False

      Dim lcount As Integer = 0
      lBarWidth = 0

      ' Plain bars default to the panel height minus 2 and to the series top, which is 0 when
      ' unset.
      lBarHeight = _
       IIf(pSeries.Height = 0, pPanel.Rect.Height - 2, pSeries.Height)

      lTop = pSeries.Top

      gMinorBarWidth = pPanel.Rect.Width / (gMinorTicks.Count - 1)

      For Each lData As String In gMinorTicks
        If lData.Equals(lStartSymbol.Trim) Then
          lStartPath = True
          lLeft = GetLeft(gStartDate, gEndDate, lStartDate, lcount, lLeft, gMinorBarWidth)
        End If
        If lData.Equals(lEndSymbol.Trim) Then
          If lStartPath = False Then
            lLeft = 0.0
          End If
          lEndPath = True
          lBarWidth = GetWidth(gStartDate, gEndDate, lEndDate, lcount, 0.0F, lLeft, gMinorBarWidth)
          If pSeries.SeriesType = afGanttSeriesType.ProgressBar Then
            lBarWidth = lBarWidth * lBarProgress

            ' Progress bars with no series height are 30% of the panel height and start at 35% of
            ' it, which centres them vertically. For example, a 40-high panel gives a 12-high bar
            ' at a top of 14.
            lBarHeight = IIf(pSeries.Height = 0, pPanel.Rect.Height * 30 / 100, pSeries.Height)
            lTop = If(pSeries.Height = 0, pPanel.Rect.Height * 35 / 100, pSeries.Top)

          End If

          Dim lBrick As New VisualBrick(pPanel.BorderStyle, 1, Color.Transparent, pSeries.SeriesColor)
          lBrick.Rect = New RectangleF(lLeft, lTop, lBarWidth, lBarHeight)
          pPanel.Bricks.Add(lBrick)

        End If
        lcount += 1
      Next
    End Sub


    ''' <summary>
    ''' Shades one column per major tick behind the row. Each column's width is the number of minor
    ''' ticks belonging to that major tick times the minor slot width. lBarIndex walks gMinorTicks
    ''' once across all major ticks, so the columns are laid out left to right from -3.
    ''' </summary>
    Private Sub DrawGanttDividerBar(ByVal pPanel As PanelBrick)
      Dim lBarLeft As Single
      Dim lBarWidth As Single
      Dim lBarIndex As Integer = 1
      Dim lMajorTicks As Integer
      Dim i As Integer
      Dim lBrick As VisualBrick
      Dim lTop As Single

      lBarWidth = (pPanel.Rect.Width) / (gMajorTicks.Count - 1)

      lBarLeft = -3
      lTop = 0.0F
      Dim lRollOverDay As Single = 0.0F


      lMajorTicks = pPanel.Rect.Height

      gMinorBarWidth = pPanel.Rect.Width / (gMinorTicks.Count - 1)

      Dim lCurrentYear As Integer


      For i = 1 To gMajorTicks.Count - 1
        lBarWidth = 0.0

        ' Weeks over days: each "M-D" day tick is counted toward the current "Week-N" tick while
        ' the week number of its rebuilt date matches.
        If gMajorTicks(0).ToString.Equals("Weeks") Then
          While lBarIndex < gMinorTicks.Count
            Dim lCurrentMinorTick() As String = gMinorTicks(lBarIndex).ToString.Split("-")
            ' Day ticks carry no year, so the date is rebuilt in gStartDate's year from its
            ' month and day, and moved to the next year when that date falls before the start.
            Dim lDateToCheck As Date = New Date(gStartDate.Year, CInt(lCurrentMinorTick(0)), CInt(lCurrentMinorTick(1)))
            If lDateToCheck < gStartDate.Date Then lDateToCheck = lDateToCheck.AddYears(1)
            Dim lThisDateWeekNumber As Integer = GetWeekNumber(lDateToCheck)

            If Not gMajorTicks(i).ToString.StartsWith("Week-" + lThisDateWeekNumber.ToString) Then
              Exit While
            End If

            lBarWidth += gMinorBarWidth
            lBarIndex += 1
          End While
        ElseIf gMajorTicks(0).ToString.Equals("Months") Then
          ' Months over weeks: for every month but the last, the boundary comes from
          ' gMajorTickDates(i), which is the first day of the following month because element 0 of
          ' gMajorTicks is the label. The last month gets one minor slot.
          If Not i + 1 = gMajorTicks.Count Then
            Dim lEndDate As Date = CDate(gMajorTickDates(i))
            Dim lStartDate As Date = lEndDate.AddDays(-1)
            ' lStartWeekNumber holds the week of the next month's first day, and lEndWeekNumber
            ' holds the week of this month's last day.
            Dim lStartWeekNumber As Integer = GetWeekNumber(lEndDate)
            Dim lEndWeekNumber As Integer = GetWeekNumber(lStartDate)
            Dim lCurrentWeek As Integer = gMinorTicks(lBarIndex).ToString.Split("-")(1)

            ' Different numbers mean the month ends on a week boundary, so week ticks are counted
            ' up to and including the month's last week.
            If Not lStartWeekNumber = lEndWeekNumber Then
              ' The first day of the month falls in a different week
              ' Find the number of days that remains
              While lCurrentWeek <= lEndWeekNumber
                'if lEndOfWeekNUmber falls in the same month add the bar length of that day
                If lStartWeekNumber < lEndWeekNumber AndAlso lCurrentWeek = lStartWeekNumber Then
                  lBarWidth += gMinorBarWidth
                  Exit While
                Else
                  lBarWidth += gMinorBarWidth
                End If
                lBarIndex += 1
                lCurrentWeek = gMinorTicks(lBarIndex).ToString.Split("-")(1)
              End While

              'Calculate the left position of the next bar
              lRollOverDay = 0.0F
            Else
              ' The same number means one week spans both months, and these loops stop at that
              ' shared week without adding it. When the shared week is week 1, the year turns
              ' inside it, so counting runs until week 1 is reached instead of comparing numbers.
              If lEndWeekNumber = 1 Then
                While lCurrentWeek <> 1
                  lBarWidth += gMinorBarWidth
                  lBarIndex += 1
                  lCurrentWeek = gMinorTicks(lBarIndex).ToString.Split("-")(1)
                End While
              Else
                While lCurrentWeek < lEndWeekNumber
                  lBarWidth += gMinorBarWidth
                  lBarIndex += 1
                  lCurrentWeek = gMinorTicks(lBarIndex).ToString.Split("-")(1)
                End While
              End If
            End If
            lBarIndex += 1
          Else
            lBarWidth += gMinorBarWidth
          End If
        ElseIf gMajorTicks(0).ToString.StartsWith("Quarters") Then
          ' Quarters over months: a "yyyy-m" month tick belongs to a "yyyy-Qn" tick when the years
          ' are equal and its month maps to the same quarter.
          Dim lMajorTickParts() As String = gMajorTicks(i).ToString.Split("-")
          While lBarIndex < gMinorTicks.Count
            Dim lMinorTickParts() As String = gMinorTicks(lBarIndex).ToString.Split("-")
            ' The month text is converted to an Integer implicitly for GetQuarter.
            Dim lQuarter As String = "Q" + GetQuarter(lMinorTickParts(1).ToString).ToString
            If (lMinorTickParts(0) = lMajorTickParts(0)) And (lQuarter = lMajorTickParts(1).ToString) Then
              lBarWidth += gMinorBarWidth
              lBarIndex += 1
            Else
              Exit While
            End If
          End While

        Else
          ' Years over quarters: "yyyy-q" ticks are counted while they begin with the year text.
          ' The loop stops one short of the last tick, which is then added on its own once the
          ' walk has reached it.
          While lBarIndex < gMinorTicks.Count - 1 And gMinorTicks(lBarIndex).ToString.StartsWith(gMajorTicks(i).ToString)
            lBarWidth += gMinorBarWidth
            lBarIndex += 1
          End While
          If lBarIndex + 1 = gMinorTicks.Count Then
            lBarWidth += gMinorBarWidth
          End If
        End If

        lBrick = New VisualBrick(pPanel.BorderStyle, 1, Color.LightGray, pPanel.Style.BackColor)
        ' Each column is 10 narrower than its step and 300 high, which leaves a gap between
        ' columns; the next column starts the full width further right.
        lBrick.Rect = New RectangleF(lBarLeft, lTop, lBarWidth - 10, 300)
        pPanel.Bricks.Add(lBrick)
        lBarLeft += lBarWidth
      Next

    End Sub

    ''' <summary>
    ''' Turns a date into the minor-tick string for the current range, using the same formats as the
    ''' tick builders: "M-D", year-week, year-month or year-quarter. Drawing methods search
    ''' gMinorTicks for this string to find the date's slot; for example, 15 Feb 2021 on a 400-day
    ''' range gives "2021-2". A span outside 0–7000 days returns an empty string, which matches no
    ''' tick.
    ''' </summary>
    Private Function GetSymbolTimeSlice(ByVal pStartDate As Date, _
                                        ByVal pEndDate As Date, _
                                        ByVal pSymbolDate As Date) As String
      Dim lDateDifference, lWeek As Integer
      Dim lStartDate, lEndDate As Date

      lStartDate = pStartDate
      lEndDate = pEndDate
      Dim lSymbolDate As Date = pSymbolDate
      Dim lSymbol As String = ""

      lDateDifference = lEndDate.Subtract(lStartDate).Days

      If lDateDifference >= 0 AndAlso lDateDifference <= 28 Then
        lSymbol = pSymbolDate.Month.ToString & "-" & pSymbolDate.Day.ToString
      ElseIf lDateDifference >= 29 AndAlso lDateDifference <= 180 Then
        ' Week
        lWeek = GetWeekNumber(pSymbolDate)
        If lWeek = 1 AndAlso pSymbolDate.Month = 12 Then ' The first day of the month belongs to the last week
          lSymbol = (pSymbolDate.Year + 1).ToString & "-" & lWeek.ToString
        Else
          lSymbol = pSymbolDate.Year.ToString & "-" & lWeek.ToString
        End If
      ElseIf lDateDifference >= 181 AndAlso lDateDifference <= 550 Then
        ' Month
        lSymbol = pSymbolDate.Year.ToString & "-" & pSymbolDate.Month.ToString
      ElseIf lDateDifference >= 551 AndAlso lDateDifference <= 7000 Then
        ' Quarter
        lSymbol = pSymbolDate.Year.ToString & "-" & GetQuarter(pSymbolDate.Month).ToString
      End If

      Return lSymbol
    End Function

    ''' <summary>
    ''' Returns the X position of pSymbolDate: the start of its slot, which is (count - 1) slot
    ''' widths plus 0.01 per slot from pLeft, plus how far into the slot the date falls. The share
    ''' within the slot is 0 for days, the weekday offset over 7 for weeks, (day - 1) over 30 for
    ''' months, and for quarters the whole months over 3 plus the day's share of its month.
    ''' </summary>
    Private Function GetLeft(ByVal pStartDate As Date, _
                             ByVal pEndDate As Date, _
                             ByVal pSymbolDate As Date, _
                             ByVal pTimeSliceCount As Integer, _
                             ByVal pLeft As Single, _
                             ByVal pWidth As Single) As Single

      Dim lDateDifference As Integer
      Dim lStartDate As Date = pStartDate
      Dim lEndDate As Date = pEndDate
      Dim lSymbolDate As Date = pSymbolDate
      Dim lLeft As Single = pLeft
      Dim lWidth As Single = pWidth
      Dim lTimeSliceCount As Integer = pTimeSliceCount
      Dim lXInc As Single = 0
      Dim lMonthLength As Single = 0.0

      ' For example, on the day scale with a slot width of 20 and a tick at index 3, the result is
      ' 0 + 2 * 20 + 0 + 0.02 = 40.02.
      lDateDifference = lEndDate.Subtract(lStartDate).Days

      If lDateDifference >= 0 AndAlso lDateDifference <= 28 Then
        ' Day.  This is done in the set symbol function and we need only to add the previous left value
      ElseIf lDateDifference >= 29 AndAlso lDateDifference <= 180 Then
        ' Week
        lMonthLength = lWidth / 7
        lXInc = lMonthLength * getDayNumberInWeek(lSymbolDate)
      ElseIf lDateDifference >= 181 AndAlso lDateDifference <= 550 Then
        ' Month
        lMonthLength = lWidth / 30

        lXInc = lMonthLength * (lSymbolDate.Day - 1)

      ElseIf lDateDifference >= 551 AndAlso lDateDifference <= 7000 Then
        ' Quarter
        lMonthLength = lWidth / 3
        ' Month Mod 3 gives 1, 2 or 0 for a quarter's first, second or third month. For example, a
        ' slot width of 90 and 15 Feb 2021 give 30 + 30 / 28 * 15 ≈ 46.07 into the slot.
        Select Case lSymbolDate.Month Mod 3
          Case 0
            lXInc = (lMonthLength * 2) + ((lMonthLength / Date.DaysInMonth(lSymbolDate.Year, lSymbolDate.Month)) * lSymbolDate.Day)
          Case 1
            lXInc = ((lMonthLength / Date.DaysInMonth(lSymbolDate.Year, lSymbolDate.Month)) * lSymbolDate.Day)
          Case 2
            lXInc = lMonthLength + ((lMonthLength / Date.DaysInMonth(lSymbolDate.Year, lSymbolDate.Month)) * lSymbolDate.Day)
        End Select
      End If
      ' The left of the line is moved by the X inc from the previous left

      Return lLeft + (lTimeSliceCount - 1) * (lWidth) + lXInc + ((lTimeSliceCount - 1) * (0.01F))

    End Function

    ''' <summary>
    ''' Returns the date's position within the week counted from the culture's first day, from 0 to
    ''' 6. For example, with Monday first, a Sunday gives 0 - 1 = -1, which wraps to 6.
    ''' </summary>
    Private Function getDayNumberInWeek(ByVal pDate As DateTime) As Integer
      Dim lFirstDayofWeek As Integer
      Dim lWeekDayNumber As Integer
      lFirstDayofWeek = CInt(GanttCultureInfo.DateTimeFormat.FirstDayOfWeek)
      lWeekDayNumber = CInt(pDate.DayOfWeek) - lFirstDayofWeek

      If lWeekDayNumber < 0 Then
        lWeekDayNumber = lWeekDayNumber + 7
      End If

      Return lWeekDayNumber
    End Function

    ''' <summary>
    ''' Returns the width from pStartLeft to the end date's position plus one unit of the date's
    ''' scale, so the end date itself is covered. That unit is a full slot for days, a seventh for
    ''' weeks, one day of the month for months and a ninetieth for quarters. For example, on the day
    ''' scale with a slot of 20, a start at slot 3 (left 40.02) and an end at slot 5 (left 80.04)
    ''' give 80.04 - 40.02 + 20 = 60.02, three days.
    ''' </summary>
    Private Function GetWidth(ByVal pStartDate As Date, _
                              ByVal pEndDate As Date, _
                              ByVal pSymbolDate As Date, _
                              ByVal pTimeSliceCount As Integer, _
                              ByVal pLeft As Single, _
                               ByVal pStartLeft As Single, _
                              ByVal pWidth As Single) As Single

      Dim lDateDifference As Integer
      Dim lStartDate As Date = (pStartDate)
      Dim lEndDate As Date = (pEndDate)
      Dim lSymbolDate As Date = (pSymbolDate)
      Dim lXInc As Single

      Dim lStartLeft As Single = pStartLeft
      ' Callers pass pLeft as 0, so lEndLeft is measured from the panel's left edge, as pStartLeft
      ' is.
      Dim lEndLeft As Single = GetLeft(pStartDate, pEndDate, pSymbolDate, pTimeSliceCount, pLeft, pWidth)
      Dim lWidth As Single = pWidth
      lDateDifference = lEndDate.Subtract(lStartDate).Days

      lXInc = 0

      If lDateDifference >= 0 AndAlso lDateDifference <= 28 Then
        ' Day
        lXInc = lWidth
      ElseIf lDateDifference >= 29 AndAlso lDateDifference <= 180 Then
        ' Week
        lXInc = lWidth / 7
      ElseIf lDateDifference >= 181 AndAlso lDateDifference <= 550 Then
        ' Month
        lXInc = lWidth / Date.DaysInMonth(pSymbolDate.Year, pSymbolDate.Month)
      ElseIf lDateDifference >= 551 AndAlso lDateDifference <= 7000 Then
        ' Quarter
        lXInc = lWidth / 90
      End If

      Return (lEndLeft) - (lStartLeft) + lXInc
    End Function


  End Class

End Namespace
