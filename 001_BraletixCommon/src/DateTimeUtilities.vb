Imports System.Globalization
Imports System.Threading
Imports System.Web

Imports Braletix.Common.Security

Public Class DateTimeUtilities

    ''' <summary>
    ''' Returns the week number for a date based on the language/country selected for this user (the current culture).
    ''' </summary>
    ''' <param name="pDate">Date</param>
    ''' <returns>Week number (f.ex. 47)</returns>
    Public Shared Function GetWeekOfYear(ByVal pDate As DateTime) As Integer
        If Not CultureInfo.CurrentCulture.Name.Equals(UserSession.User.Culture, StringComparison.OrdinalIgnoreCase) Then
            Thread.CurrentThread.CurrentCulture = New CultureInfo(UserSession.User.Culture)
        End If
        Return CultureInfo.CurrentCulture.Calendar.GetWeekOfYear(pDate, CultureInfo.CurrentCulture.DateTimeFormat.CalendarWeekRule, CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek)
    End Function

    Public Shared Function GetWeekCount(ByVal pFrom As DateTime, ByVal pTo As DateTime) As Integer
        Dim iDateFrom As DateTime = pFrom.Date
        Dim iDateTo As DateTime = pTo.Date

        ' Move toward the date "backwards" to the first day of the week
        While iDateFrom.DayOfWeek <> CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek
            iDateFrom = iDateFrom.AddDays(-1)
        End While

        While iDateTo.DayOfWeek <> CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek
            iDateTo = iDateTo.AddDays(-1)
        End While

        Return CInt(CInt(iDateTo.Subtract(iDateFrom).TotalDays) / 7)

    End Function

    Public Shared Function GetLocalTime(ByVal pUTCTime As DateTime) As DateTime
        Dim Offset As Integer = GetClientTimeZoneOffSet()
        Return pUTCTime.AddMinutes(-Offset)
    End Function

	''' <summary>
	''' Get client time zone offset from session
	''' </summary>
	''' <returns>Time zone offset</returns>
	Private Shared Function GetClientTimeZoneOffSet() As Integer
		'Try to get the offset from the session
		Dim Result As Integer = 0
		Try
			If HttpContext.Current.Session("ClientTimeZoneOffset") IsNot Nothing Then
				Result = Convert.ToInt32(HttpContext.Current.Session("ClientTimeZoneOffset"))
			End If
		Catch
		End Try

		Return Result
	End Function

	Public Shared Function GetUTCTime(ByVal pLocalTime As DateTime) As DateTime
		Dim Offset As Integer = GetClientTimeZoneOffSet()
		Return pLocalTime.AddMinutes(Offset)
	End Function

End Class
