' Builds a report whose layout, titles and record-source definition are read from the database,
' then renders it and exports it to PDF or Excel. LoadLayoutAndData must run before SaveReport. It
' calls LoadLayoutFromDB, which fills named labels and the logo and loads each subreport
' recursively. Each section of the main report and its subreports gets a Format handler and an
' entry in gSectionReports. While the report runs, Section_Format re-filters each subreport from
' the current row's field values, using gFieldReport and ReplaceFieldValue. It also binds charts
' to child tables by gCurrentRowID.
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports System.Drawing
Imports System.IO
Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Export.Xls
Imports DataDynamics.ActiveReports.Export.Pdf
Imports Braletix.Common.Data.Columns
Imports Braletix.Common.Data
Imports Braletix.Common.Utilities
Imports Braletix.Common.Configuration
Imports Braletix.Common.Serialization

Public Class afReportAR
    Inherits ActiveReport

#Region "Private Decleration Variables"
    Private gReportID As String
    Private gFilter As String
    Private gHideFilterString As Boolean
    ''' <summary>
    ''' Applied to the first record source on load; -1 means unlimited, the same value the loader
    ''' uses for a stored 0.
    ''' </summary>
    Private gMaxRecords As Int32 = -1
    Private gReportDataObject As afReportDataObject
    ''' <summary>
    ''' Every subreport loaded at any depth, looked up by name when its host section formats.
    ''' </summary>
    Private gSubReports As New afSubReportARCollection
    Private gOrderByColumns As afOrderByColumnCollection
    Private gDisableActivityLog As Boolean = False
    Private gProcedureCall As afProcedureCall
    Private gHeaderText As String
    Private gFilterName As String
    ''' <summary>
    ''' Counts detail rows of the main report as they format, so charts can pick the child rows of
    ''' the current record; SaveReport resets it to 0.
    ''' </summary>
    Private gCurrentRowID As Integer = 0
    Private gReportFooterText As String
    Private gafParameters As Dictionary(Of String, Object)
    ''' <summary>
    ''' Maps every section, including subreport sections, to the report that owns it, so field
    ''' tokens resolve against the right report's current row.
    ''' </summary>
    Private gSectionReports As New Dictionary(Of Section, ActiveReport)
    ''' <summary>
    ''' Report whose current field values ReplaceFieldValue reads; set just before each token
    ''' replacement.
    ''' </summary>
    Private gFieldReport As ActiveReport
#End Region

#Region "Public Properties"
    Public Property ReportID() As String
        Get
            Return gReportID
        End Get
        Set(ByVal Value As String)
            gReportID = Value
        End Set
    End Property

    Public Property Filter() As String
        Get
            ' Normalises Nothing to an empty string, so callers can compare without a null check.
            If gFilter Is Nothing Then
                gFilter = String.Empty
            End If
            Return gFilter
        End Get
        Set(ByVal Value As String)
            gFilter = Value
        End Set
    End Property

    Public Property HideFilterString() As Boolean
        Get
            Return gHideFilterString
        End Get
        Set(ByVal Value As Boolean)
            gHideFilterString = Value
        End Set
    End Property

    ''' <summary>
    ''' When set, replaces the ordering of the first record source in LoadLayoutAndData; Nothing
    ''' leaves the stored ordering.
    ''' </summary>
    Public Property OrderByColumns() As afOrderByColumnCollection
        Get
            If gFilter Is Nothing Then
                gFilter = String.Empty
            End If
            Return gOrderByColumns
        End Get
        Set(ByVal Value As afOrderByColumnCollection)
            gOrderByColumns = Value
        End Set
    End Property

    Public Property HeaderText() As String
        Get
            Return gHeaderText
        End Get
        Set(ByVal Value As String)
            gHeaderText = Value
        End Set
    End Property

    Public Property ReportFooterText() As String
        Get
            Return gReportFooterText
        End Get
        Set(ByVal Value As String)
            gReportFooterText = Value
        End Set
    End Property

    Public Property ProcedureCall() As afProcedureCall
        Get
            Return gProcedureCall
        End Get
        Set(ByVal Value As afProcedureCall)
            gProcedureCall = Value
        End Set
    End Property

    Public Property FilterName() As String
        Get
            If gFilterName Is Nothing Then
                gFilterName = String.Empty
            End If
            Return gFilterName
        End Get
        Set(ByVal Value As String)
            gFilterName = Value
        End Set
    End Property


	Public Property afParameters() As Dictionary(Of String, Object)
		Get
			' Created lazily, so the getter never returns Nothing unless Nothing was assigned.
			If gafParameters Is Nothing Then
				gafParameters = New Dictionary(Of String, Object)
			End If
			Return gafParameters
		End Get
		Set(ByVal Value As Dictionary(Of String, Object))
			gafParameters = Value

		End Set
	End Property


#End Region

#Region "New"
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Report filtered by a filter string; the left header then shows the filter or the filter
    ''' name.
    ''' </summary>
    Public Sub New(ByVal pReportID As String, ByVal pFilter As String)
        Me.New()
        gReportID = pReportID
        gFilter = pFilter
    End Sub

    ''' <summary>
    ''' Report fed by a procedure call; the left header then shows only HeaderText.
    ''' </summary>
    Public Sub New(ByVal pReportID As String, ByVal pStoredProc As afProcedureCall)
        Me.New()
        gReportID = pReportID
        gProcedureCall = pStoredProc
    End Sub
#End Region

#Region "Load Report"
    ''' <summary>
    ''' Loads layout and record sources, overrides the first source's filter, ordering and row
    ''' limit, then fetches data and binds the first table. Throws if ReportID is unset.
    ''' </summary>
    Public Sub LoadLayoutAndData()
        If gReportID Is Nothing Then
            Throw New Exception("ReportID not set")
        End If
        LoadLayoutFromDB(gReportID, Me, gReportDataObject, False, False)

        ' Only a non-empty filter replaces the stored one; the getter never yields Nothing.
        If Filter <> "" And Filter IsNot Nothing Then
            gReportDataObject.ReportRecordSources(0).FilterString = Filter
        End If
        If OrderByColumns IsNot Nothing Then
            gReportDataObject.ReportRecordSources(0).OrderByColumns = OrderByColumns
        End If
        gReportDataObject.ReportRecordSources(0).MaxRecords = gMaxRecords
        gReportDataObject.RefreshDataSource()

        Me.DataSource = gReportDataObject.DataSource
        Me.DataMember = gReportDataObject.DataSource.Tables(0).TableName
    End Sub

    ''' <summary>
    ''' Reads the report row (table 0) and domain settings (table 1) from the procedure, then fills
    ''' the layout. pFromDesign skips loading the layout, and pSubReport marks a recursive call.
    ''' pReportDataObject is ByRef, so the new data object reaches the caller's field or property
    ''' when the call returns.
    ''' </summary>
    Private Sub LoadLayoutFromDB(ByVal pReportID As String, ByRef pReport As ActiveReport, ByRef pReportDataObject As afReportDataObject, ByVal pFromDesign As Boolean, ByVal pSubReport As Boolean)
        Dim lPC As New afProcedureCall("sstp_WinClient_GetReport")
        lPC.Parameters.Add("ReportID", pReportID, SqlDbType.NVarChar)
        lPC.Parameters.Add("IncrementMenuUsage", 1, SqlDbType.Bit)
        Dim lDS As DataSet = afAccessLayer.ExecProcedure(lPC)
        ' An unknown ReportID yields an empty first table, and the load stops here.
        If lDS.Tables(0).Rows.Count = 0 Then Throw New Exception("Report '" + pReportID + "' was not found")

        Dim lReportSubReports As New ArrayList

        'Read Layout
        If Not pFromDesign Then
            pReport.LoadLayout(Xml.XmlReader.Create(New StringReader(lDS.Tables(0).Rows(0).Item("Layout").ToString)))
        End If

        'Load Subreports and replace variables and functions
        For Each lSection As Section In pReport.Sections
            For Each lControl As ARControl In lSection.Controls 'Labels
                If TypeOf lControl Is Label Then
                    Dim lLabel As Label = CType(lControl, Label)
                    Select Case lLabel.Name
                        Case "cDomainName"
                            lLabel.Text = lDS.Tables(1).Rows(0).Item("CurrentDomainName").ToString
                        Case "cReportTitle"
                            lLabel.Text = lDS.Tables(0).Rows(0).Item("Title").ToString
                        Case "cLeftHeader"
                            ' Example with no procedure call and the filter shown: HeaderText
                            ' "Sales" and Filter "X=1" give "Sales - Filter: X=1". FilterName
                            ' "Mine" alone gives "Mine: X=1", and the filter alone gives "Filter:
                            ' X=1".
                            Dim lText1 As String = String.Empty
                            Dim lText2 As String = String.Empty
                            Dim lText3 As String = String.Empty
                            If Not String.IsNullOrEmpty(gHeaderText) Then
                                lText1 = gHeaderText
                                lText2 = " - Filter: "
                            ElseIf gProcedureCall Is Nothing AndAlso Not String.IsNullOrEmpty(gFilterName) Then
                                lText1 = gFilterName
                                lText2 = ": "
                            ElseIf gProcedureCall Is Nothing AndAlso Not String.IsNullOrEmpty(gFilter) AndAlso Not gHideFilterString Then
                                lText1 = "Filter"
                                lText2 = ": "
                            End If
                            If gProcedureCall Is Nothing Then
                                If gHideFilterString Then
                                    lLabel.Text = lText1
                                    Continue For
                                ElseIf Not String.IsNullOrEmpty(gFilter) Then
                                    lLabel.Text = String.Format("{0}{1}{2}", lText1, lText2, gFilter)
                                    Continue For
                                End If
                            End If
                            lLabel.Text = lText1
                        Case "cFilterCriteria"
                            ' Square brackets around column names are stripped for display.
                            lLabel.Text = "Filter: " + Filter.Replace("[", "").Replace("]", "")
                        Case "cFilterName"
                            lLabel.Text = FilterName
                        Case "cRightHeader"
                            lLabel.Text = ""
                        Case "cLeftFooter"
                            lLabel.Text = lDS.Tables(1).Rows(0).Item("ReportLeftFooter").ToString + ", (ID=" + lDS.Tables(0).Rows(0).Item("ShortID").ToString + ")."
                        Case "cRightFooter"
                            lLabel.Text = "(to be implemented)"
                        Case "cReportFooter"
                            lLabel.Text = ReportFooterText
                    End Select
                ElseIf TypeOf lControl Is Picture AndAlso lControl.Name.Equals("cLogo", StringComparison.OrdinalIgnoreCase) Then
                    CType(lControl, Picture).Image = GetLogo()
                ElseIf TypeOf lControl Is SubReport Then 'Load subreports
                    ' The subreport control's ReportName serves as the subreport's ReportID, which
                    ' is also the key Find uses later.
                    Dim lAfSubReport As New afSubReportAR(CType(lControl, SubReport).ReportName)
                    ' The recursive call registers the subreport's sections too. It skips the
                    ' activity-log flag and the procedure call, which belong to the top-level
                    ' report only.
                    LoadLayoutFromDB(lAfSubReport.ReportID, lAfSubReport, lAfSubReport.ReportDataObject, False, True)
                    gSubReports.Add(lAfSubReport)
                End If
            Next
            'Auto hide report footer
            If lSection.Type = SectionType.ReportFooter AndAlso String.IsNullOrEmpty(ReportFooterText) _
                        AndAlso lSection.Controls.Count = 1 AndAlso lSection.Controls(0).Name.Equals("cReportFooter", StringComparison.OrdinalIgnoreCase) Then
                ' Hidden only when no footer text is given and the footer's sole control is the
                ' footer label.
                lSection.Visible = False
            End If
            AddHandler lSection.Format, New System.EventHandler(AddressOf Section_Format)
            ' Registers the owning report so Section_Format knows whose fields and row counter
            ' apply.
            gSectionReports(lSection) = pReport
        Next

        If Not pSubReport Then
            gDisableActivityLog = CBool(lDS.Tables(0).Rows(0).Item("DisableActivityLog"))
        End If

        'Create ReportDataObject
        pReportDataObject = New afReportDataObject
        Dim lRecordSource As String = lDS.Tables(0).Rows(0).Item("RecordSource").ToString
        ' The stored record-source definition is deserialised into the collection; index 0 is the
        ' source the rest of the class filters and binds.
        pReportDataObject.ReportRecordSources = CType(DeSerializeObject(lRecordSource, GetType(afReportRecordSourceCollection)), afReportRecordSourceCollection)
        'Set MaxRecords to unlimited if it is 0 (to maintain backward compatibility)
        For Each lReportRecordSource As afReportRecordSource In pReportDataObject.ReportRecordSources
            ' A stored 0 becomes -1, meaning no row limit.
            If lReportRecordSource.MaxRecords = 0 Then lReportRecordSource.MaxRecords = -1
        Next

        If Not pSubReport AndAlso gProcedureCall IsNot Nothing Then
            pReportDataObject.ProcedureCall = gProcedureCall
        End If

    End Sub

    ''' <summary>
    ''' Runs as each section formats. Each visible subreport is re-queried with tokens taken from
    ''' the current row, and each tagged chart is bound to a table.
    ''' </summary>
    Protected Sub Section_Format(ByVal sender As Object, ByVal e As System.EventArgs)
        For Each lControl As ARControl In CType(sender, Section).Controls
            If TypeOf lControl Is SubReport Then
                If Not lControl.Visible Then Continue For
                Dim lSubReport As SubReport = CType(lControl, SubReport)
                ' Find returns the first subreport with this name, so repeated uses of one
                ' subreport share one instance.
                Dim lAfSubReport As afSubReportAR = CType(gSubReports.Find(lSubReport.ReportName), afSubReportAR)

                'Replace FieldTokens
                Dim lFilterString As String
                '1. Test filterstring in lControl.Tag
                Dim lFilterStringDefault As String = lAfSubReport.ReportDataObject.ReportRecordSources(0).FilterString
                ' A non-empty control Tag overrides the subreport's stored filter as the token
                ' template.
                If Not String.IsNullOrEmpty(CStr(lControl.Tag)) Then
                    lFilterString = CStr(lControl.Tag)
                Else
                    lFilterString = lAfSubReport.ReportDataObject.ReportRecordSources(0).FilterString
                End If

                gFieldReport = gSectionReports(CType(sender, Section))
                ' Example: template "CustID = '<%ID%>'" with field ID "O'Neil" becomes "CustID =
                ' 'O''Neil'". Tokens allow only letters, digits and underscores.
                lAfSubReport.ReportDataObject.ReportRecordSources(0).FilterString = Regex.Replace(lFilterString, "<%(?<FieldName>[a-zA-Z0-9_]+)%>", AddressOf ReplaceFieldValue)

                lAfSubReport.ReportDataObject.RefreshDataSource()
                ' Cleared first so that the refreshed data is assigned as a new source.
                lAfSubReport.DataSource = Nothing
                lAfSubReport.DataSource = lAfSubReport.ReportDataObject.DataSource
                ' The template is restored so the next row starts again from the untouched tokens.
                lAfSubReport.ReportDataObject.ReportRecordSources(0).FilterString = lFilterStringDefault

                'Populate visible subreports
                lSubReport.Report = lAfSubReport
            ElseIf TypeOf lControl Is ChartControl Then
                Dim lChart As ChartControl = CType(lControl, ChartControl)
                If lChart.Tag IsNot Nothing Then
                    ' The Tag names a child table; rows related to the current main row are taken
                    ' first, otherwise the whole table by that name.
                    lChart.DataSource = Common.DataUtilities.GetChildTableFromDataSet(gReportDataObject.DataSource, CStr(lChart.Tag), gCurrentRowID)
                    If lChart.DataSource Is Nothing Then
                        lChart.DataSource = gReportDataObject.DataSource.Tables(lChart.Tag)
                    End If
                End If
            End If
        Next
        ' Only main-report detail sections advance the counter; subreport details, also mapped
        ' here, must not.
        If CType(sender, Section).Type = SectionType.Detail AndAlso gSectionReports(CType(sender, Section)) Is Me Then
            gCurrentRowID += 1
        End If
    End Sub

    ''' <summary>
    ''' Regex callback: returns the field's value with single quotes doubled for use inside quoted
    ''' filter text; a Nothing value gives an empty string.
    ''' </summary>
    Private Function ReplaceFieldValue(ByVal m As Match) As String
        Dim lFieldName As String = m.Groups("FieldName").Value
        If gFieldReport.Fields(lFieldName).Value IsNot Nothing Then
            Return CStr(gFieldReport.Fields(lFieldName).Value).Replace("'", "''")
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Resets the row counter, runs the report, then writes it to a file; formats other than Pdf
    ''' and Excel throw after the run.
    ''' </summary>
    Public Overloads Sub SaveReport(ByVal pPath As String, ByVal pReportFormat As ReportFormat)
        gCurrentRowID = 0
        Run()
        Select Case pReportFormat
            Case ReportFormat.Pdf
                Dim export As New PdfExport
                export.Export(Document, pPath)
            Case ReportFormat.Excel
                Dim export As New XlsExport
                ' Excel output uses the Xls97Plus file format.
                export.FileFormat = FileFormat.Xls97Plus
                export.Export(Document, pPath)
            Case Else
                Throw New Exception("Invalid Export format")
        End Select
    End Sub

    ''' <summary>
    ''' Same as the path overload but writes to the given stream, which the caller keeps.
    ''' </summary>
    Public Overloads Sub SaveReport(ByVal pStream As Stream, ByVal pReportFormat As ReportFormat)
        gCurrentRowID = 0
        Run()
        Select Case pReportFormat
            Case ReportFormat.Pdf
                Dim export As New PdfExport
                export.Export(Document, pStream)
            Case ReportFormat.Excel
                Dim export As New XlsExport
                export.FileFormat = FileFormat.Xls97Plus
                export.Export(Document, pStream)
            Case Else
                Throw New Exception("Invalid Export format")
        End Select
    End Sub

    ''' <summary>
    ''' Reads one binary logo value from the view. No row or a DBNull value gives a blank 100 by 30
    ''' bitmap, and any failure gives a blank 16 by 16 one, so report loading continues.
    ''' </summary>
    Private Function GetLogo() As Image
        Try
            Dim lRecordSource As New afRecordSource("stbv_WinClient_ReportsLogo")
            lRecordSource.SelectColumns.Add("Logo", "Logo", DbType.Binary)
            Dim lValue As Object = afAccessLayer.GetDataScalar(lRecordSource)
            If lValue Is Nothing OrElse lValue Is DBNull.Value Then
                'No Logo found
                Return New Bitmap(100, 30)
            Else
                ' The stream stays open because a Bitmap built from a stream needs it for the
                ' image's lifetime.
                Dim lMemoryStream As New MemoryStream(CType(lValue, Byte()))
                Return New Bitmap(lMemoryStream)
            End If
        Catch ex As Exception
            'Return empty logo
            Return New Bitmap(New Bitmap(16, 16))
        End Try
    End Function

#End Region

End Class

#Region "SubReport AR Collection Class"
Public Class afSubReportARCollection
    Inherits List(Of afSubReportAR)

    ''' <summary>
    ''' Linear search by ReportID; returns the first match or Nothing, typed as Object, so callers
    ''' cast.
    ''' </summary>
    Public Function Find(ByVal ReportID As String) As Object
        For Each lSubReport As afSubReportAR In Me
            If lSubReport.ReportID = ReportID Then
                Return lSubReport
            End If
        Next
        Return Nothing
    End Function

End Class
#End Region

#Region "SubReport Class"
''' <summary>
''' Subreport that carries its own ID and data object; LoadLayoutFromDB replaces the data object
''' when it loads the subreport's record sources.
''' </summary>
Public Class afSubReportAR
    Inherits ActiveReport

#Region "Private Variables"
    Private gReportDataObject As New afReportDataObject
    Private gReportID As String
#End Region

#Region "Public Properties"
    Public Property ReportDataObject() As afReportDataObject
        Get
            Return gReportDataObject
        End Get
        Set(ByVal Value As afReportDataObject)
            gReportDataObject = Value
        End Set
    End Property

    Public Property ReportID() As String
        Get
            Return gReportID
        End Get
        Set(ByVal Value As String)
            gReportID = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Only sets the ID; layout and data come later from LoadLayoutFromDB.
    ''' </summary>
    Public Sub New(ByVal ReportID As String)
        MyBase.New()
        Me.ReportID = ReportID
    End Sub

End Class
#End Region
