' Draws a two-row time scale for a Gantt report header. BeforeReportPrint scans the report's rows
' for the earliest start and latest end date and turns that span into two label lists: a coarse
' major scale for the top row and the next finer scale for the bottom row. PutStateToBrick then
' fills the control's PanelBrick with text bricks. Bottom cells share one width, and each top bar
' is as wide as the bottom cells it covers, found by matching labels while a single position
' advances through the minor list. Without dates or labels from BeforeReportPrint, drawing stops
' after the base state is applied.
Imports System.ComponentModel
Imports System.Drawing
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UserDesigner

Imports Braletix.Reporting.Controls.Utils.afGantt

Namespace Controls.afGantt

    Public Class afGanttHeader : Inherits DevExpress.XtraReports.UI.XRControl

        Private components As System.ComponentModel.IContainer = Nothing

        ''' <summary>
        ''' Names of the columns holding each row's start and end date. BeforeReportPrint indexes
        ''' every data row with them, so they must name existing columns whose non-null values
        ''' convert to dates.
        ''' </summary>
        Private gStartField As String
        Private gEndField As String
        Private gTextColor As System.Drawing.Color

        ''' <summary>
        ''' Date.MinValue marks that nothing has been found yet. The row scan takes the first
        ''' non-null date as it is and only compares later ones, and drawing stops while the start
        ''' is still MinValue.
        ''' </summary>
        Private gStartDate As Date = Date.MinValue 'déterminée à partir de la liste de données du rapport, représente la date de début du chart
        Private gEndDate As Date = Date.MinValue  'déterminée à partir de la liste de données du rapport, représente la date de fin du chart

        ''' <summary>
        ''' Replaced on each PutStateToBrick call by the user session's culture. Its first weekday
        ''' decides where a month end splits a week cell in the Months layout.
        ''' </summary>
        Private gCultureInfo As System.Globalization.CultureInfo = Nothing
        Private vDataTable As DataTable

        ''' <summary>
        ''' Element 0 of each list names the scale ('Days', 'Weeks', 'Months', 'Quarters' or
        ''' 'Years'), and the drawing code branches on it. Labels start at index 1, which is why
        ''' widths divide by Count - 1.
        ''' </summary>
        Private gMajorTicks As ArrayList
        Private gMinorTicks As ArrayList
        ''' <summary>
        ''' Set in PutStateToBrick. One bottom cell is the panel width divided by the minor label
        ''' count, and each row is half the panel height less 2.
        ''' </summary>
        Private gMinorBarWidth As Single = 0
        Private gBarHeight As Single = 0

        ''' <summary>
        ''' Holds the first day of each month, added only when GetMonths builds the major scale.
        ''' Entry i - 1 belongs to major label i, so the Months layout reads entry i as the start of
        ''' the month after bar i.
        ''' </summary>
        Private gMajorTickDates As New ArrayList

        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso (Not (components) Is Nothing) Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private Sub InitializeComponent()
            components = New System.ComponentModel.Container
        End Sub

#Region "Properties"
        <Browsable(True), Category("Gantt Chart"), Description("Field name to find the start date of gantt chart"), EditorBrowsable(EditorBrowsableState.Never)> _
        Public Property StartField() As String
            Get
                Return gStartField
            End Get
            Set(ByVal Value As String)
                gStartField = Value
            End Set
        End Property
        <Browsable(True), Category("Gantt Chart"), Description("Field name to find the end date of gantt chart"), EditorBrowsable(EditorBrowsableState.Never)> _
        Public Property EndField() As String
            Get
                Return gEndField
            End Get
            Set(ByVal Value As String)
                gEndField = Value
            End Set
        End Property

        <Browsable(False), Category("Gantt Chart"), Description("Text Color"), EditorBrowsable(EditorBrowsableState.Never)> _
        Public Property TextColor() As System.Drawing.Color
            Get
                Return gTextColor
            End Get
            Set(ByVal Value As System.Drawing.Color)
                gTextColor = Value
            End Set
        End Property

        <Browsable(False), Category("Gantt Chart"), Description("Culture information for Gantt Chart"), EditorBrowsable(EditorBrowsableState.Never)> _
        Public Property GanttCultureInfo() As System.Globalization.CultureInfo
            Get
                Return gCultureInfo
            End Get
            Set(ByVal Value As System.Globalization.CultureInfo)
                gCultureInfo = Value
            End Set
        End Property

        '---------USER CANNOT CHANGE BY PROPERTY GRID---- START---
        <Browsable(False), Category("Gantt Chart")> _
        Public Property CalcStart() As Date
            Get
                Return gStartDate
            End Get
            Set(ByVal Value As Date)
                gStartDate = Value
            End Set
        End Property

        ''' <summary>
        ''' CalcStart and CalcEnd share the fields the row scan fills. A value set before printing
        ''' is kept unless the data holds an earlier start or a later end.
        ''' </summary>
        <Browsable(False), Category("Gantt Chart")> _
        Public Property CalcEnd() As Date
            Get
                Return gEndDate
            End Get
            Set(ByVal Value As Date)
                gEndDate = Value
            End Set
        End Property
        '---------USER CANNOT CHANGE BY PROPERTY GRID---- END---

#End Region

#Region "Private"
        Private Function DrawMajorTick(ByVal pDisplayText As String, ByVal pWidth As Single) As DevExpress.XtraPrinting.VisualBrick

            Dim lBrick As New DevExpress.XtraPrinting.VisualBrick

            Return lBrick

        End Function

        ''' <summary>
        ''' Picks the top-row scale from the whole days between start and end: 0–28 gives weeks,
        ''' 29–180 months, 181–550 quarters and 551–7000 years. Example: 1 March to 15 May is 75
        ''' days, so months. Any other span, including an end before the start, returns Nothing, and
        ''' PutStateToBrick then draws no labels.
        ''' </summary>
        Private Function GetMajorTimeSlice(ByVal pStartDate As Date, ByVal pEndDate As Date) As ArrayList
            Dim lDayDiff As Integer = pEndDate.Subtract(pStartDate).Days

            If lDayDiff >= 0 And lDayDiff <= 28 Then
                Return GetWeeks(pStartDate, pEndDate, True)
            ElseIf lDayDiff >= 29 And lDayDiff <= 180 Then
                Return GetMonths(pStartDate, pEndDate, True)
            ElseIf lDayDiff >= 181 And lDayDiff <= 550 Then
                Return GetQuarters(pStartDate, pEndDate, True)
            ElseIf lDayDiff >= 551 And lDayDiff <= 7000 Then
                Return GetYears(pStartDate, pEndDate)
            End If

        End Function

        ''' <summary>
        ''' Uses the same day bands as GetMajorTimeSlice, each one scale finer: days under weeks,
        ''' weeks under months, months under quarters and quarters under years. The width branches
        ''' in PutStateToBrick parse exactly these pairs.
        ''' </summary>
        Private Function GetMinorTimeSlice(ByVal pStartDate As Date, ByVal pEndDate As Date) As ArrayList
            Dim lDayDiff As Integer = pEndDate.Subtract(pStartDate).Days

            If lDayDiff >= 0 And lDayDiff <= 28 Then
                Return GetDays(pStartDate, pEndDate)

            ElseIf lDayDiff >= 29 And lDayDiff <= 180 Then
                Return GetWeeks(pStartDate, pEndDate, False)
            ElseIf lDayDiff >= 181 And lDayDiff <= 550 Then
                Return GetMonths(pStartDate, pEndDate, False)
            ElseIf lDayDiff >= 551 And lDayDiff <= 7000 Then
                Return GetQuarters(pStartDate, pEndDate, False)
            End If
        End Function

        ''' <summary>
        ''' Lists every calendar day from start to end as 'M-D' with no year, which PutStateToBrick
        ''' later rebuilds into dates. Example: 30 January to 2 February gives 1-30, 1-31, 2-1, 2-2.
        ''' The loop compares full date-times, so the end day is listed only if its time of day is
        ''' not earlier than the start's.
        ''' </summary>
        Private Function GetDays(ByVal pStartDate As Date, ByVal pEndDate As Date) As ArrayList
            Dim lStartDayOfWeek, lEndDayOfWeek, lFirstDayOfWeek As Integer
            Dim lReturn As ArrayList

            lReturn = New ArrayList
            lReturn.Add("Days")
            lFirstDayOfWeek = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek
            lStartDayOfWeek = pStartDate.DayOfWeek
            lEndDayOfWeek = pEndDate.DayOfWeek

            Do Until pStartDate > pEndDate
                lReturn.Add(pStartDate.Month.ToString + "-" + pStartDate.Day.ToString)
                pStartDate = pStartDate.AddDays(1)
            Loop

            Return lReturn

        End Function

        ''' <summary>
        ''' Steps one day at a time and adds a label whenever the private GetWeekNumber result
        ''' differs from the previous day's; starting the previous number at 0 makes the first day
        ''' always yield one. Major labels read 'Week-N'. Minor ones read 'YYYY-N' with the year of
        ''' the week's first listed day, and the Months layout parses N from after the dash. A day
        ''' whose lookup throws is skipped.
        ''' </summary>
        Private Function GetWeeks(ByVal pStartDate As Date, ByVal pEndDate As Date, ByVal pPrefix As Boolean) As ArrayList

            Dim lStartDayOfWeek, lEndDayOfWeek, lFirstDayOfWeek, lPreviousWeekNumber As Integer

            Dim lWeekNumber As Integer = 0
            Dim lReturn As ArrayList

            lPreviousWeekNumber = 0
            lReturn = New ArrayList
            lFirstDayOfWeek = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek
            lStartDayOfWeek = pStartDate.DayOfWeek
            lEndDayOfWeek = pEndDate.DayOfWeek
            lReturn.Add("Weeks")
            Do Until pStartDate > pEndDate
                Try
                    lWeekNumber = GetWeekNumber(pStartDate)
                    If lWeekNumber <> lPreviousWeekNumber Then
                        If pPrefix Then
                            lReturn.Add("Week-" + lWeekNumber.ToString)
                        Else
                            lReturn.Add(pStartDate.Year.ToString + "-" + lWeekNumber.ToString)
                        End If
                        lPreviousWeekNumber = lWeekNumber
                    End If
                Catch
                End Try
                pStartDate = pStartDate.AddDays(1)
            Loop
            Return lReturn

        End Function

        ''' <summary>
        ''' With pSuffix the labels form the major scale: one 'MMM-yy' label per month, formatted by
        ''' the current culture, with each month's first day stored in gMajorTickDates. Without it,
        ''' 'YYYY-M' minor labels are made, and the end moves to the last month of its quarter, with
        ''' the day clamped to that month's length, so the last quarter bar gets all its month
        ''' cells. Example: an end of 20 May becomes 20 June.
        ''' </summary>
        Private Function GetMonths(ByVal pStartDate As Date, ByVal pEndDate As Date, ByVal pSuffix As Boolean) As ArrayList

            Dim lReturn As ArrayList
            lReturn = New ArrayList

            lReturn.Add("Months")
            Dim lMonthNumber As Integer
            Dim lPreviousMonthNumber As Integer = 0

            ' Both branches start from the 1st of the month, so stepping with AddMonths cannot
            ' skip the end's month. From 31 January with an end of 15 April, steps of 28 February,
            ' 28 March and 28 April would miss April, while 1 April falls in range.
            If Not (pSuffix) Then
                Dim lStartMonth, lEndMonth As Integer

                lStartMonth = GetQuarter(pStartDate.Month)
                lEndMonth = GetQuarter(pEndDate.Month) * 3
                pStartDate = New Date(pStartDate.Year, pStartDate.Month, 1)
                pEndDate = New Date(pEndDate.Year, lEndMonth, Math.Min(pEndDate.Day, Date.DaysInMonth(pEndDate.Year, lEndMonth)))
            Else
                pStartDate = New Date(pStartDate.Year, pStartDate.Month, 1)
            End If

            Do Until pStartDate > pEndDate
                Try
                    lMonthNumber = pStartDate.Month
                    If lMonthNumber <> lPreviousMonthNumber Then
                        If pSuffix Then
                            lReturn.Add(pStartDate.ToString("MMM-yy"))
                            gMajorTickDates.Add(pStartDate.AddDays((pStartDate.Day * -1) + 1))

                        Else
                            lReturn.Add(pStartDate.Year.ToString + "-" + lMonthNumber.ToString)
                        End If
                        lPreviousMonthNumber = lMonthNumber
                    End If
                Catch
                End Try
                pStartDate = pStartDate.AddMonths(1)
            Loop
            Return lReturn

        End Function

        ''' <summary>
        ''' Maps months 1–3 to 1, 4–6 to 2 and 7–9 to 3, and every other value, out-of-range ones
        ''' included, to 4.
        ''' </summary>
        Private Function GetQuarter(ByVal pMonth As Integer) As Integer
            If pMonth >= 1 And pMonth <= 3 Then
                Return 1
            ElseIf pMonth >= 4 And pMonth <= 6 Then
                Return 2
            ElseIf pMonth >= 7 And pMonth <= 9 Then
                Return 3
            Else
                Return 4
            End If
        End Function

        ''' <summary>
        ''' Steps month by month and adds a label each time the year-and-quarter text changes. As
        ''' the major scale (pPrefix), labels read 'YYYY-Qn' from the 1st of the start month, so
        ''' March 2021 to May 2023 gives 2021-Q1 through 2023-Q2. As the minor scale, labels read
        ''' 'YYYY-n' and the end moves to December of its year, so the last year's bar runs through
        ''' Q4.
        ''' </summary>
        Public Function GetQuarters(ByVal pStartDate As Date, ByVal pEndDate As Date, ByVal pPrefix As Boolean) As ArrayList

            Dim lReturn As ArrayList
            lReturn = New ArrayList
            lReturn.Add("Quarters")

            Dim lQuarter, lQuarterTemp As String
            lQuarter = ""
            lQuarterTemp = ""
            If Not (pPrefix) Then
                pStartDate = New Date(pStartDate.Year, pStartDate.Month, pStartDate.Day)
                pEndDate = New Date(pEndDate.Year, 12, pEndDate.Day)
            Else
                pStartDate = New Date(pStartDate.Year, pStartDate.Month, 1)
            End If

            Dim lIntQuarter As Integer
            Do Until pStartDate > pEndDate
                Try
                    lIntQuarter = GetQuarter(pStartDate.Month)
                    If pPrefix Then
                        lQuarterTemp = pStartDate.Year.ToString + "-Q" + lIntQuarter.ToString
                    Else
                        lQuarterTemp = pStartDate.Year.ToString + "-" + lIntQuarter.ToString
                    End If
                    If Not (lQuarterTemp.Equals(lQuarter)) Then
                        lReturn.Add(lQuarterTemp)
                        lQuarter = lQuarterTemp
                    End If

                Catch
                End Try
                pStartDate = pStartDate.AddMonths(1)
            Loop

            Return lReturn

        End Function

        ''' <summary>
        ''' Steps month by month from the 1st of the start month and adds each new year once, as in
        ''' '2021', '2022'. The Years layout matches minor quarter labels against this text as a
        ''' prefix.
        ''' </summary>
        Public Function GetYears(ByVal pStartDate As Date, ByVal pEndDate As Date) As ArrayList
            Dim lReturn As ArrayList
            lReturn = New ArrayList

            lReturn.Add("Years")
            Dim lYear, lYearTemp As String
            lYear = ""
            lYearTemp = ""
            pStartDate = New Date(pStartDate.Year, pStartDate.Month, 1)

            Do Until pStartDate > pEndDate
                Try
                    lYearTemp = pStartDate.Year.ToString
                    If Not (lYearTemp.Equals(lYear)) Then
                        lReturn.Add(lYearTemp)
                        lYear = lYearTemp
                    End If

                Catch
                End Try
                pStartDate = pStartDate.AddMonths(1)
            Loop
            Return lReturn
        End Function

        '-------------Retourne le numéro de semaine-------------START-------
        Private Function GetWeekNumber(ByVal pDate As Date) As Integer
            Dim lWeekNumber As Integer

            ' A December date numbered 53 takes the number of the next 1 January, passed as the
            ' text 'YYYY.01.01'. Those December days therefore carry 1 January's number, and
            ' GetWeeks gives them a single label together with the adjacent January days that
            ' share it.
            lWeekNumber = Common.DateTimeUtilities.GetWeekOfYear(pDate)
            If lWeekNumber = 53 And pDate.Month = 12 Then 'ce monday est à cheval sur la semaine 1 de l'année suivante
                'C'est la semaine 1 de l'année suivante
                lWeekNumber = Common.DateTimeUtilities.GetWeekOfYear(pDate.Year + 1 & ".01.01")
            End If
            Return lWeekNumber
        End Function
#End Region

        Public Sub New()
            MyBase.New()
            'Cette procédure est requise par le Concepteur.
            InitializeComponent()

            'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        End Sub

        Public Sub New(ByVal container As System.ComponentModel.IContainer)
            MyBase.New()
            'Cette procédure est requise par le Concepteur.
            container.Add(Me)
            InitializeComponent()

            'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        End Sub

        ''' <summary>
        ''' Gives the control a PanelBrick. PutStateToBrick casts the brick back to it and adds the
        ''' label bricks as its children.
        ''' </summary>
        Protected Overloads Overrides Function CreateBrick(ByVal childrenBricks() As DevExpress.XtraPrinting.VisualBrick) As DevExpress.XtraPrinting.VisualBrick
            Return New PanelBrick(Me)
        End Function

        Protected Overloads Overrides Sub BeforeReportPrint()
            MyBase.BeforeReportPrint()
            ' Without a data source nothing is recalculated. On a first print this leaves the
            ' lists Nothing, so PutStateToBrick stops early.
            If Report.DataSource Is Nothing Then Exit Sub
            ' A DataTable, including a derived one, is used directly, and a DataView is read
            ' through a copy of its rows. Any other source is cast to DataSet and
            ' its first table is read, and a cast failure throws.
            If TypeOf Report.DataSource Is DataTable Then
                vDataTable = Report.DataSource
            ElseIf TypeOf Report.DataSource Is DataView Then
                vDataTable = CType(Report.DataSource, DataView).ToTable()
            Else
                vDataTable = CType(Report.DataSource, DataSet).Tables(0)
            End If

            'DÉTERMINER DATE DE DÉBUT ET DATE DE FIN DE LA STRUCTURE, STOCKÉ DANS LES PROPRIÉTÉS CalcEnd ET CalcStart
            'ex: à partir d'une liste de cellule de chart à rencontrer dans la réalité, représente plusieurs projet
            Dim lDbRow As DataRow
            For Each lDbRow In vDataTable.Rows    'permet de déterminer quelle est la date de début du chart.
                'Représente les évènement
                If Not lDbRow(gStartField) Is DBNull.Value Then
                    ' Null cells are skipped. The first non-null value replaces the MinValue
                    ' marker, and later ones can only lower the start. Convert.ToDateTime throws
                    ' on values it cannot convert.
                    If gStartDate = Date.MinValue Then
                        gStartDate = Convert.ToDateTime(lDbRow(gStartField))
                    Else
                        If gStartDate > Convert.ToDateTime(lDbRow(gStartField)) Then
                            gStartDate = Convert.ToDateTime(lDbRow(gStartField))
                        End If
                    End If
                End If
                If Not lDbRow(gEndField) Is DBNull.Value Then
                    ' The end follows the same steps but keeps the latest value.
                    If gEndDate = Date.MinValue Then
                        gEndDate = Convert.ToDateTime(lDbRow(gEndField))
                    Else
                        If gEndDate < Convert.ToDateTime(lDbRow(gEndField)) Then
                            gEndDate = Convert.ToDateTime(lDbRow(gEndField))
                        End If
                    End If
                End If
            Next
            ' If either bound is still MinValue, the lists are not rebuilt, and on a first print
            ' they stay Nothing.
            If gStartDate = Date.MinValue Then Exit Sub
            If gEndDate = Date.MinValue Then Exit Sub
            ' gMajorTickDates is cleared between the two calls because only the major GetMonths
            ' call appends to it. The Months layout expects one entry per major label of this run.
            gMinorTicks = GetMinorTimeSlice(gStartDate, gEndDate)
            gMajorTickDates.Clear()
            gMajorTicks = GetMajorTimeSlice(gStartDate, gEndDate)
        End Sub

        Protected Overloads Overrides Sub PutStateToBrick(ByVal brick As VisualBrick, ByVal ps As PrintingSystem)

            ' Uses the current culture when its name matches the user session's culture, ignoring
            ' case, and otherwise builds a CultureInfo from that name. This runs before the early
            ' exits, so it happens on every call.
            If Not (System.Globalization.CultureInfo.CurrentCulture.Name.Equals(Common.UserSession.User.Culture, StringComparison.OrdinalIgnoreCase)) Then
                GanttCultureInfo = New System.Globalization.CultureInfo(Common.UserSession.User.Culture)
            Else
                GanttCultureInfo = System.Globalization.CultureInfo.CurrentCulture
            End If

            MyBase.PutStateToBrick(brick, ps)
            ' These exits leave only the base state: either no dates were found, or a span outside
            ' 0–7000 days produced no lists.
            If gStartDate = Date.MinValue Then Exit Sub
            If gMinorTicks Is Nothing OrElse gMajorTicks Is Nothing Then Exit Sub

            Dim lPanelBrick As PanelBrick = TryCast(brick, PanelBrick)
            With Me
                ' Example: a 300-wide panel with 11 minor entries (the tag plus 10 days) gives
                ' cells 30 wide, and a 42-high panel gives two rows 20 high.
                gMinorBarWidth = lPanelBrick.Rect.Width / (gMinorTicks.Count - 1)
                gBarHeight = (lPanelBrick.Rect.Height - 2) / 2

                ' Index of the next unused minor cell. It starts at 1 to skip the tag and keeps
                ' its value across major labels, so each top bar takes its cells where the
                ' previous one stopped.
                Dim lMinorTickPosition As Integer = 1
                Dim lTickBrick As TextBrick
                Dim lStringDate As String()
                Dim lDate, lTempDate, lPreviousDate As DateTime

                Dim lMajorBarWidth As Single = lPanelBrick.Rect.Width / (gMajorTicks.Count - 1)
                Dim lCurrentMajorHeightPosition As Single = 0
                Dim lCurrentMajorXPosition As Single = 0
                ' In the Months layout, holds the part of a week cell that a month end splits off
                ' for the next month's bar.
                Dim lCurrentMinorXPosition As Single = 0

                Dim lCurrentLastDayOfWeek, lCurrentMinorFirstDayOfWeek As Integer

                Dim lCurrentMajorLastMinorPart As String()
                Dim lCurrentMinorFirstLastPart As String()

                ' Each major label becomes one top-row brick placed right after the previous one.
                ' Its width is rebuilt from zero by the branch that matches the scale tag.
                For lPtrMajorTick = 1 To gMajorTicks.Count - 1

                    lTickBrick = New TextBrick
                    lTickBrick.Style.TextAlignment = TextAlignment.MiddleCenter
                    lTickBrick.Font = lPanelBrick.Style.Font

                    If lPanelBrick.Style.Sides <> BorderSide.None Then
                        lTickBrick.Sides = lPanelBrick.Style.Sides
                    Else
                        lTickBrick.Sides = BorderSide.None
                    End If
                    lTickBrick.BackColor = Me.BackColor

                    lMajorBarWidth = 0
                    ' Weeks over days: the bar takes day cells while the major label starts with
                    ' 'Week-' followed by that day's week number.
                    If CStr(gMajorTicks.Item(0)).Equals("Weeks") Then
                        While (lMinorTickPosition < gMinorTicks.Count - 1)

                            lStringDate = CStr(gMinorTicks(lMinorTickPosition)).Split("-")
                            ' Minor labels are "M-D" (see GetDays). They are rebuilt as a date in
                            ' the start date's year, moved to the next year when that date falls
                            ' before the start.
                            lDate = New Date(gStartDate.Year, CInt(lStringDate(0)), CInt(lStringDate(1)))
                            ' Example: with a start of 28 December 2023, label '1-2' first gives 2
                            ' January 2023 and is then moved to 2 January 2024.
                            If lDate < gStartDate.Date Then lDate = lDate.AddYears(1)

                            lCurrentMinorFirstDayOfWeek = GetWeekNumber(lDate)

                            If CStr(gMajorTicks.Item(lPtrMajorTick)).ToString.StartsWith("Week-" & lCurrentMinorFirstDayOfWeek.ToString) Then
                                lMajorBarWidth += gMinorBarWidth
                            Else
                                Exit While
                            End If
                            lMinorTickPosition += 1
                        End While
                        ' The loop stops before the last minor cell, which is added here to the
                        ' last week bar. Example: 10 days over
                        ' weeks 5 (3 days) and 6 (7 days) give 3 and 6+1 cells.
                        If lMinorTickPosition + 1 = gMinorTicks.Count AndAlso lPtrMajorTick + 1 = gMajorTicks.Count Then
                            lMajorBarWidth += gMinorBarWidth
                        End If

                    ElseIf CStr(gMajorTicks.Item(0)).Equals("Months") Then
                        ' Months over weeks: the bar begins with the width carried over from the
                        ' previous month's split week cell.
                        lMajorBarWidth = lCurrentMinorXPosition

                        ' The last month takes the carry plus every week cell from the current
                        ' position to the end. Raising the position first makes the loop run Count
                        ' minus the old position times; for example, Count 6 and position 4 add
                        ' cells 4 and 5.
                        If lPtrMajorTick + 1 = gMajorTicks.Count Then
                            lMinorTickPosition += 1
                            While lMinorTickPosition <= gMinorTicks.Count
                                lMajorBarWidth += gMinorBarWidth
                                lMinorTickPosition += 1
                            End While
                        Else
                            ' The gMajorTickDates entry at this index is the 1st of the following
                            ' month, so lPreviousDate is the last day of this bar's month.
                            lTempDate = CDate(gMajorTickDates(lPtrMajorTick))
                            lPreviousDate = lTempDate.AddDays(-1)

                            Dim lCurrentMajorFirstDayOfWeek, lCurrentMinorLastDayOfWeek As Integer

                            lCurrentMajorFirstDayOfWeek = GetWeekNumber(lTempDate)
                            lCurrentLastDayOfWeek = GetWeekNumber(lPreviousDate)
                            ' Minor labels read 'YYYY-N', and the part after the dash is the week
                            ' number.
                            lCurrentMinorFirstDayOfWeek = CInt(CStr(gMinorTicks.Item(lMinorTickPosition)).Split("-")(1))

                            ' When the last day and the next month's first day have different week
                            ' numbers, the month ends with its week. Whole week cells up to the
                            ' last day's week are added and the carry is reset to 0.
                            If lCurrentMajorFirstDayOfWeek <> lCurrentLastDayOfWeek Then
                                While lCurrentMinorFirstDayOfWeek <= lCurrentLastDayOfWeek
                                    ' When the next month's first week number is below the last
                                    ' day's, as across New Year, reaching a cell numbered like
                                    ' that first week adds the cell and ends the loop.
                                    If lCurrentMajorFirstDayOfWeek < lCurrentLastDayOfWeek And lCurrentMinorFirstDayOfWeek = lCurrentMajorFirstDayOfWeek Then
                                        lMajorBarWidth += gMinorBarWidth
                                        Exit While
                                    End If
                                    lMajorBarWidth += gMinorBarWidth
                                    lMinorTickPosition += 1
                                    lCurrentMinorFirstDayOfWeek = CInt(CStr(gMinorTicks.Item(lMinorTickPosition)).Split("-")(1))
                                End While
                                lCurrentMinorXPosition = 0
                            Else
                                ' Otherwise the month ends inside a week. Whole cells before that
                                ' week are added; when that week is numbered 1, as in a New Year
                                ' straddle, cells are added until week 1 is reached. The split
                                ' cell is then shared below.
                                If lCurrentLastDayOfWeek <> 1 Then
                                    Do While lCurrentMinorFirstDayOfWeek < lCurrentLastDayOfWeek
                                        lMajorBarWidth += gMinorBarWidth
                                        lMinorTickPosition += 1
                                        lCurrentMinorFirstDayOfWeek = CInt(CStr(gMinorTicks.Item(lMinorTickPosition)).Split("-")(1))
                                    Loop
                                Else
                                    While lCurrentMinorFirstDayOfWeek <> 1
                                        lMajorBarWidth += gMinorBarWidth
                                        lMinorTickPosition += 1
                                        lCurrentMinorFirstDayOfWeek = CInt(CStr(gMinorTicks.Item(lMinorTickPosition)).Split("-")(1))
                                    End While
                                End If
                                ' Weekday returns the last day's position, 1–7, counted from the
                                ' culture's first weekday. The +1 turns the .NET DayOfWeek value
                                ' (Sunday is 0) into the Visual Basic FirstDayOfWeek value (Sunday
                                ' is 1). Example: a Monday-first culture and a Thursday give 4.
                                lCurrentMinorLastDayOfWeek = Weekday(lPreviousDate, CType(CInt(GanttCultureInfo.DateTimeFormat.FirstDayOfWeek) + 1, FirstDayOfWeek))
                                ' The current month keeps width * weekday / 7 of the split week
                                ' cell, and the rest carries into the next bar. Example: width 70
                                ' and a last day of weekday 4 give 40 here and 30 carried.
                                lCurrentMinorXPosition = gMinorBarWidth * lCurrentMinorLastDayOfWeek / 7
                                lMajorBarWidth += lCurrentMinorXPosition
                                lCurrentMinorXPosition = gMinorBarWidth - lCurrentMinorXPosition
                            End If

                            ' Moves past the split cell, whose remaining part is already in the
                            ' carry.
                            lMinorTickPosition += 1
                        End If

                    ElseIf CStr(gMajorTicks.Item(0)).StartsWith("Quarters") Then

                        ' Quarters over months: a label such as '2023-Q2' is split into year and
                        ' 'Q2'. Month cells are taken while a 'YYYY-M' label has the same year and
                        ' its month falls in that quarter, for example '2023-5'. This loop runs
                        ' through the last cell, so no extra cell is added afterwards.
                        lCurrentMajorLastMinorPart = CStr(gMajorTicks.Item(lPtrMajorTick)).Split("-")
                        Dim lQuarterNumber As String

                        While lMinorTickPosition < gMinorTicks.Count
                            lCurrentMinorFirstLastPart = CStr(gMinorTicks.Item(lMinorTickPosition)).Split("-")
                            lQuarterNumber = "Q" & GetQuarter(CInt(lCurrentMinorFirstLastPart(1).ToString))
                            If lCurrentMinorFirstLastPart(0) = lCurrentMajorLastMinorPart(0) And lQuarterNumber = lCurrentMajorLastMinorPart(1).ToString Then
                                lMajorBarWidth += gMinorBarWidth
                            Else
                                Exit While
                            End If
                            lMinorTickPosition += 1
                        End While

                    Else
                        ' Years over quarters: 'YYYY-n' cells are taken while they start with the
                        ' year label. The loop stops before the final cell, which is added once
                        ' the position reaches it.
                        While lMinorTickPosition < gMinorTicks.Count - 1 And CStr(gMinorTicks.Item(lMinorTickPosition)).StartsWith(CStr(gMajorTicks.Item(lPtrMajorTick)))
                            lMajorBarWidth += gMinorBarWidth
                            lMinorTickPosition += 1
                        End While
                        If lMinorTickPosition + 1 = gMinorTicks.Count Then
                            lMajorBarWidth += gMinorBarWidth
                        End If

                    End If
                    ' Top row: y stays 0 and x advances by each bar's width, so the bars follow
                    ' one another without gaps.
                    lTickBrick.Rect = New RectangleF(lCurrentMajorXPosition, lCurrentMajorHeightPosition, lMajorBarWidth, _
                                                     gBarHeight)
                    lTickBrick.BorderColor = Me.BorderColor

                    lTickBrick.ForeColor = lPanelBrick.Style.ForeColor
                    lTickBrick.Text = gMajorTicks.Item(lPtrMajorTick).ToString
                    lTickBrick.Font = lPanelBrick.Style.Font
                    lTickBrick.Style.Padding = New PaddingInfo(5)
                    lTickBrick.StringFormat = lPanelBrick.Style.StringFormat
                    lPanelBrick.Bricks.Add(lTickBrick)

                    lCurrentMajorXPosition += lMajorBarWidth
                Next
                'Ligne du bas
                gMinorBarWidth = lPanelBrick.Rect.Width / (gMinorTicks.Count - 1)
                gBarHeight = (lPanelBrick.Rect.Height - 2) / 2

                ' The bottom row reuses the same cell width and row height, starting at x 0 and
                ' one row height down.
                lCurrentMajorXPosition = 0
                lCurrentMajorHeightPosition = gBarHeight
                For lPtrBottomTick = 1 To gMinorTicks.Count - 1
                    lTickBrick = New TextBrick
                    lTickBrick.Style.TextAlignment = TextAlignment.MiddleCenter
                    lTickBrick.Font = lPanelBrick.Style.Font
                    lTickBrick.Sides = lPanelBrick.BorderStyle
                    lTickBrick.BackColor = Me.BackColor
                    lTickBrick.BorderColor = Color.Black
                    lTickBrick.Sides = BorderSide.Left + BorderSide.Right
                    lTickBrick.Rect = New RectangleF(lCurrentMajorXPosition, lCurrentMajorHeightPosition, gMinorBarWidth, gBarHeight)
                    lTickBrick.ForeColor = lPanelBrick.Style.ForeColor

                    ' Cell text is the part after the first dash: the day of 'M-D', the week of
                    ' 'YYYY-N', the month of 'YYYY-M' or the quarter of 'YYYY-n'. A quarter gets a
                    ' 'Q' prefix only when cells are at least 47 wide.
                    If gMinorTicks(0).ToString.Equals("Days", System.StringComparison.InvariantCultureIgnoreCase) Then
                        lTickBrick.Text = CStr(gMinorTicks.Item(lPtrBottomTick)).Split("-")(1)
                    ElseIf gMinorTicks(0).ToString.IndexOf("Quar") <> -1 Then 'it is a quarter
                        If gMinorBarWidth < 47 Then
                            lTickBrick.Text = CStr(gMinorTicks.Item(lPtrBottomTick)).Split("-")(1)
                        Else
                            lTickBrick.Text = "Q" + CStr(gMinorTicks.Item(lPtrBottomTick)).Split("-")(1)
                        End If

                    Else
                        lTickBrick.Text = CStr(gMinorTicks.Item(lPtrBottomTick)).Split("-")(1)
                    End If
                    lTickBrick.Font = lPanelBrick.Style.Font
                    lTickBrick.Style.Padding = New PaddingInfo(5)
                    lTickBrick.StringFormat = lPanelBrick.Style.StringFormat
                    lPanelBrick.Bricks.Add(lTickBrick)
                    lCurrentMajorXPosition += gMinorBarWidth
                Next
            End With

        End Sub

    End Class
End Namespace
