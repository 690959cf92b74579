' Computes a date's week number from a culture's calendar, week rule and first weekday, and finds
' the first and last day of that week by stepping one day at a time until the number changes.
Namespace Controls.Utils.afGantt

    Public Class afGanttGeneral

        Public Shared Function GetStartDateOfWeek(ByVal pStartDate As Date, ByVal pCultureInfo As System.Globalization.CultureInfo) As Date

            Dim lWeekNumber As Integer = GetWeekNumber(pStartDate, pCultureInfo)
            GetStartDateOfWeek = pStartDate
            ' Walking back stops on the first day of another week, so one day is added back. When
            ' numbering changes at 1 January, as under the FirstDay rule, a week spanning New Year
            ' ends here at 1 January.
            Do Until lWeekNumber <> GetWeekNumber(GetStartDateOfWeek, pCultureInfo)
                GetStartDateOfWeek = GetStartDateOfWeek.AddDays(-1)
            Loop
            GetStartDateOfWeek = GetStartDateOfWeek.AddDays(1)

        End Function

        Public Shared Function GetEndDateOfWeek(ByVal pDate As Date, ByVal pCultureInfo As System.Globalization.CultureInfo) As Date
            Dim lWeekNumber As Integer = GetWeekNumber(pDate, pCultureInfo)
            GetEndDateOfWeek = pDate
            Do Until lWeekNumber <> GetWeekNumber(GetEndDateOfWeek, pCultureInfo)
                GetEndDateOfWeek = GetEndDateOfWeek.AddDays(1)
            Loop
            GetEndDateOfWeek = GetEndDateOfWeek.AddDays(-1)
        End Function

        Public Shared Function GetWeekNumber(ByVal pDate As Date, ByVal pCultureInfo As System.Globalization.CultureInfo) As Integer
            Dim lCalendar As System.Globalization.Calendar = pCultureInfo.Calendar
            Dim lWeekNumber = lCalendar.GetWeekOfYear(pDate, pCultureInfo.DateTimeFormat.CalendarWeekRule, pCultureInfo.DateTimeFormat.FirstDayOfWeek)
            Return lWeekNumber
        End Function
    End Class

End Namespace
