Imports System.ComponentModel

Namespace Controls.Utils.afGantt

    ''' <summary>How afGanttDetail draws a series in each row.</summary>
    Public Enum afGanttSeriesType
        Bar
        ProgressBar
        TimeNow
        TimeLine
        SummaryBar
    End Enum

    ''' <summary>
    ''' One series of afGanttDetail: the fields it reads from the current row and how it is drawn.
    ''' Height and Top of 0 let the row's height decide.
    ''' </summary>
    Public Class afGanttSeries
        Public Property StartField As String
        Public Property FinishField As String
        Public Property ProgressField As String
        Public Property SeriesType As afGanttSeriesType
        Public Property SeriesColor As Color
        Public Property MilestoneColor As Color
        Public Property MilestoneHeight As Integer
        Public Property Height As Single
        Public Property Top As Single
    End Class

    Public Class SeriesCollection
        Inherits List(Of afGanttSeries)
    End Class

End Namespace
