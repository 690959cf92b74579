' Lets a user choose a filter and parameter values for a stored report, then preview, print or
' export it through CR3. On Load the report ID is handed to the filter builder control, the
' "return to dialog" choice is restored from the current user's registry, and, when no filter
' string was supplied, a default one is read from the newest stored version of the report. Shown
' then decides which filter the builder starts with. Preview, print and save each collect header,
' comment, filter name and parameter values from the builder before calling CR3.OpenReport or
' CR3.SaveReport. The return-to-dialog choice is written back to the registry when the form
' closes.
Imports DevExpress
Imports DevExpress.XtraGrid
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraCharts
Imports DevExpress.XtraReports
Imports System.IO
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraReports.Parameters
Imports DevExpress.XtraVerticalGrid.Rows
Imports Braletix.Common.Data
Imports Braletix.Reporting

Namespace Common.Reports
Public Class ReportLauncher

    Private gReportID As String
    Private gIsAR As Boolean
    Private gFilterString As String
    Private gReportTitle As String
    ''' <summary>
    ''' Set by a return-to-dialog preview and read back through ReturnsFromPreview; nothing in this
    ''' class resets it.
    ''' </summary>
    Private gHide As Boolean = False
    ''' <summary>
    ''' Filter text captured at the moment of a return-to-dialog preview, so Shown can put it back
    ''' into the builder when the form is displayed again.
    ''' </summary>
    Private gTempFilter As String
    ''' <summary>
    ''' Guards LoadReportParameters so it runs only on the first Load of this instance, even if the
    ''' form is loaded again after a preview.
    ''' </summary>
    Private gIsLoaded As Boolean = False

    Public Property ReportID() As String
        Get
            Return gReportID
        End Get
        Set(ByVal value As String)
            gReportID = value
        End Set
    End Property

    Public Property IsAR() As Boolean
        Get
            Return gIsAR
        End Get
        Set(ByVal value As Boolean)
            gIsAR = value
        End Set
    End Property

    Public Property ReportTitle() As String
        Get
            Return gReportTitle
        End Get
        Set(ByVal value As String)
            gReportTitle = value
        End Set
    End Property

    ''' <summary>
    ''' ViewName, ShowCommentsPanel and ShowHeaderPanel keep no state of their own; they read and
    ''' write the filter builder directly, so the builder must exist before they are used.
    ''' </summary>
    Public Property ViewName() As String
        Get
            Return cFilterBuilder.ViewName
        End Get
        Set(ByVal value As String)
            cFilterBuilder.ViewName = value
        End Set
    End Property

    ''' <summary>
    ''' A value set before Load makes Load skip reading the stored default filter; Shown copies it
    ''' into the builder unless a stashed preview filter takes priority.
    ''' </summary>
    Public Property FilterString() As String
        Get
            Return gFilterString
        End Get
        Set(ByVal value As String)
            gFilterString = value
        End Set
    End Property

    Public Property ShowCommentsPanel() As Boolean
        Get
            Return cFilterBuilder.ShowCommentsPanel
        End Get
        Set(ByVal value As Boolean)
            cFilterBuilder.ShowCommentsPanel = value
        End Set
    End Property

    Public Property ShowHeaderPanel() As Boolean
        Get
            Return cFilterBuilder.ShowHeaderPanel
        End Get
        Set(ByVal value As Boolean)
            cFilterBuilder.ShowHeaderPanel = value
        End Set
    End Property

    ''' <summary>
    ''' True once Preview handed this launcher to a report preview, which shows it again when it
    ''' closes.
    ''' </summary>
    Friend ReadOnly Property ReturnsFromPreview() As Boolean
        Get
            Return gHide
        End Get
    End Property

    Private Sub cPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cPreview.Click
        Dim lFilterName As String
        Dim lHeader As String = Nothing
        Dim lParameterCollection As New Collection
        Dim lComment As String = Nothing
        Dim lFilterString As String
        Dim lParameterControl As BaseEdit
        Dim lParameter As Parameter

        ' Empty header or comment text is turned into Nothing, so OpenReport receives Nothing
        ' rather than an empty string.
        If Not String.IsNullOrEmpty(Me.cFilterBuilder.OptionalHeaderText) Then
            lHeader = Me.cFilterBuilder.OptionalHeaderText
        End If

        If Not String.IsNullOrEmpty(Me.cFilterBuilder.OptionalComment) Then
            lComment = Me.cFilterBuilder.OptionalComment
        End If

        lFilterName = Nothing
        If Not (String.IsNullOrEmpty(cFilterBuilder.FilterName)) Then lFilterName = cFilterBuilder.FilterName

        ' Each parameter editor becomes a report Parameter named after the control and holding its
        ' current EditValue; the control's Tag picks the type, and a Tag outside the five listed
        ' names leaves ParameterType unset.
        If Me.cFilterBuilder.ParametersControlCollection.Count > 0 Then
            For Each lParameterControl In Me.cFilterBuilder.ParametersControlCollection
                lParameter = New Parameter
                lParameter.Name = lParameterControl.Name
                lParameter.Value = lParameterControl.EditValue
                lParameter.Visible = True
                Select Case lParameterControl.Tag
                    Case "String"
                        lParameter.ParameterType = ParameterType.String
                    Case "Integer"
                        lParameter.ParameterType = ParameterType.Int32
                    Case "Date"
                        lParameter.ParameterType = ParameterType.DateTime
                    Case "Double"
                        lParameter.ParameterType = ParameterType.Double
                    Case "Boolean"
                        lParameter.ParameterType = ParameterType.Boolean
                End Select
                lParameterCollection.Add(lParameter)
            Next
        End If

        ' With the box checked, the form itself is passed as the tenth argument to OpenReport and
        ' gHide is raised, so the preview can find this launcher; the current filter is kept in
        ' gTempFilter for Shown.
        If (cReturnToDialog.Checked = True) Then
            gHide = True
            gTempFilter = cFilterBuilder.FilterString
            ' A non-empty filter is wrapped in parentheses, e.g. "A = 1 Or B = 2" reaches
            ' OpenReport as "(A = 1 Or B = 2)"; an empty one is passed unchanged.
            If cFilterBuilder.FilterString.Length > 0 Then
                CR3.OpenReport(ReportID, "(" & cFilterBuilder.FilterString & ")", cFilterBuilder.HideFilterString, lFilterName, lHeader, lComment, Nothing, Nothing, Nothing, Me, , lParameterCollection)
            Else
                CR3.OpenReport(ReportID, cFilterBuilder.FilterString, cFilterBuilder.HideFilterString, lFilterName, lHeader, lComment, Nothing, Nothing, Nothing, Me, , lParameterCollection)
            End If
            Me.Close()
        Else
            ' Without return-to-dialog the form is closed first and Nothing is passed where the
            ' launcher would otherwise go.
            Me.Close()
            If cFilterBuilder.FilterString.Length > 0 Then
                CR3.OpenReport(ReportID, "(" & cFilterBuilder.FilterString & ")", cFilterBuilder.HideFilterString, lFilterName, lHeader, lComment, Nothing, Nothing, Nothing, Nothing, , lParameterCollection)
            Else
                CR3.OpenReport(ReportID, cFilterBuilder.FilterString, cFilterBuilder.HideFilterString, lFilterName, lHeader, lComment, Nothing, Nothing, Nothing, Nothing, , lParameterCollection)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Collects the same values as Preview, but passes the filter without parentheses, always
    ''' passes Nothing for the launcher, supplies True as the eleventh argument, and leaves the form
    ''' open.
    ''' </summary>
    Private Sub cPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cPrint.Click
        Dim lFilterName As String
        Dim lHeader As String = Nothing
        Dim lParameterCollection As New Collection
        Dim lComment As String = Nothing
        Dim lParameterControl As BaseEdit
        Dim lParameter As Parameter

        If Not String.IsNullOrEmpty(Me.cFilterBuilder.OptionalHeaderText) Then
            lHeader = Me.cFilterBuilder.OptionalHeaderText
        End If

        If Not String.IsNullOrEmpty(Me.cFilterBuilder.OptionalComment) Then
            lComment = Me.cFilterBuilder.OptionalComment
        End If

        lFilterName = Nothing
        If Not (String.IsNullOrEmpty(cFilterBuilder.FilterName)) Then lFilterName = cFilterBuilder.FilterName

        If Me.cFilterBuilder.ParametersControlCollection.Count > 0 Then
            For Each lParameterControl In Me.cFilterBuilder.ParametersControlCollection
                lParameter = New Parameter
                lParameter.Name = lParameterControl.Name
                lParameter.Value = lParameterControl.EditValue
                lParameter.Visible = True
                lParameter.Description = "Test"
                Select Case lParameterControl.Tag
                    Case "String"
                        lParameter.ParameterType = ParameterType.String
                    Case "Integer"
                        lParameter.ParameterType = ParameterType.Int32
                    Case "Date"
                        lParameter.ParameterType = ParameterType.DateTime
                    Case "Double"
                        lParameter.ParameterType = ParameterType.Double
                    Case "Boolean"
                        lParameter.ParameterType = ParameterType.Boolean
                End Select
                lParameterCollection.Add(lParameter)
            Next
        End If

        CR3.OpenReport(ReportID, cFilterBuilder.FilterString, cFilterBuilder.HideFilterString, lFilterName, lHeader, lComment, Nothing, Nothing, Nothing, Nothing, True, lParameterCollection)

    End Sub

    ''' <summary>
    ''' Clears the stored "Prevfilter" value under the launcher's registry key before closing;
    ''' FormClosing then also writes ReturnToDialog under the same key.
    ''' </summary>
    Private Sub cClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cClose.Click
        Using lRegKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Sample Vendor\VelrevanR3\ObjectProperties\CR3.ReportLauncher")
            lRegKey.SetValue("Prevfilter", "")
        End Using
        Me.Close()
    End Sub

    ''' <summary>
    ''' The export menu items all close the form and then call SaveReport with the format name it
    ''' recognises.
    ''' </summary>
    Private Sub cSavePDF_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cSavePDF.ItemClick
        Me.Close()
        SaveReport("PDF")
    End Sub

    Private Sub cSaveXLS_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cSaveXLS.ItemClick
        Me.Close()
        SaveReport("XLS")
    End Sub

    Private Sub cSaveHTML_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cSaveHTML.ItemClick
        Me.Close()
        SaveReport("HTML")
    End Sub

    ''' <summary>
    ''' Builds a default file name from the title, or from the report ID when there is no title,
    ''' with "arpt_" removed: ID "arpt_Sales" and no title gives "Sales.pdf" for PDF.
    ''' </summary>
    Private Sub SaveReport(ByVal pFormat As String)
        Dim lSaveFileDialog As New SaveFileDialog
        Dim lReportFileName As String
        Dim lFilterName As String
        Dim lFilterString As String
        Dim lHeader As String = Nothing
        Dim lParameterCollection As Collection
        Dim lComment As String = Nothing
        Dim lReportFormat As ReportFormat = Nothing
        Dim lParameterControl As BaseEdit
        Dim lParameter As Parameter
        Try

            If String.IsNullOrEmpty(gReportTitle) Then
                lReportFileName = gReportID.Replace("arpt_", String.Empty)
            Else
                lReportFileName = gReportTitle.Replace("arpt_", String.Empty)
            End If

            ' Only "PDF", "XLS" and "HTML" are handled; any other value leaves the dialog without
            ' a filter and lReportFormat as Nothing.
            Select Case pFormat
                Case "PDF"
                    lSaveFileDialog.FileName = lReportFileName & ".pdf"
                    lSaveFileDialog.Filter = "Adobe PDF files (*.pdf)|*.pdf|All files (*.*)|*.*"
                    lSaveFileDialog.DefaultExt = "pdf"
                    lSaveFileDialog.AddExtension = True
                    lReportFormat = ReportFormat.PDF
                Case "XLS"
                    lSaveFileDialog.FileName = lReportFileName & ".xls"
                    lSaveFileDialog.Filter = "Excel files (*.xls)|*.xls|All files (*.*)|*.*"
                    lSaveFileDialog.DefaultExt = "xls"
                    lSaveFileDialog.AddExtension = True
                    lReportFormat = ReportFormat.XLS
                Case "HTML"
                    lSaveFileDialog.FileName = lReportFileName & ".html"
                    lSaveFileDialog.Filter = "HTML files (*.html)|*.html|All files (*.*)|*.*"
                    lSaveFileDialog.DefaultExt = "html"
                    lSaveFileDialog.AddExtension = True
                    lReportFormat = ReportFormat.HTML
            End Select

            ' Cancelling the dialog ends the method without saving anything.
            If lSaveFileDialog.ShowDialog() = DialogResult.OK Then
                If Not String.IsNullOrEmpty(Me.cFilterBuilder.OptionalHeaderText) Then
                    lHeader = Me.cFilterBuilder.OptionalHeaderText
                End If

                If Not String.IsNullOrEmpty(Me.cFilterBuilder.OptionalComment) Then
                    lComment = Me.cFilterBuilder.OptionalComment
                End If

                lFilterName = Nothing
                If Not (String.IsNullOrEmpty(cFilterBuilder.FilterName)) Then lFilterName = cFilterBuilder.FilterName

                lParameterCollection = New Collection
                If Me.cFilterBuilder.ParametersControlCollection.Count > 0 Then
                    For Each lParameterControl In Me.cFilterBuilder.ParametersControlCollection
                        lParameter = New Parameter
                        lParameter.Name = lParameterControl.Name
                        lParameter.Value = lParameterControl.EditValue
                        lParameter.Visible = True
                        Select Case lParameterControl.Tag
                            Case "String"
                                lParameter.ParameterType = ParameterType.String
                            Case "Integer"
                                lParameter.ParameterType = ParameterType.Int32
                            Case "Date"
                                lParameter.ParameterType = ParameterType.DateTime
                            Case "Double"
                                lParameter.ParameterType = ParameterType.Double
                            Case "Boolean"
                                lParameter.ParameterType = ParameterType.Boolean
                        End Select
                        lParameterCollection.Add(lParameter)
                    Next
                End If
                ' The filter goes to SaveReport without the parentheses Preview adds, and
                ' HideFilterString is passed after the skipped optional argument.
                CR3.SaveReport(ReportID, cFilterBuilder.FilterString, lFilterName, lHeader, lComment, Nothing, lSaveFileDialog.FileName, lReportFormat, lParameterCollection, , cFilterBuilder.HideFilterString)

                ' Process.Start opens the saved file with whatever program the shell associates
                ' with its extension; if that fails the user gets a viewer message and the method
                ' returns.
                Try
                    If XtraMessageBox.Show("Do you want to open the report?", "Open", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                        System.Diagnostics.Process.Start(lSaveFileDialog.FileName)
                    End If
                Catch ex As Exception
                    CR3.HandleException("System is unable to locate a compatible file viewer on this machine", "Open Report")
                    Exit Sub
                End Try

            End If


        Catch ex As Exception
            ' Failures in the dialog, the parameter loop or SaveReport all end up here.
            CR3.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The plain Save button always exports as PDF.
    ''' </summary>
    Private Sub cSaveReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cSaveReport.Click
        Me.Close()
        SaveReport("PDF")
    End Sub

    Private Sub ReportBrowserFilters_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lSQLResult As DataTable
        Dim lStrDoc As System.Xml.XmlDocument
        Dim lRecordSource As afRecordSource


        If Not gIsLoaded Then
            Me.cFilterBuilder.ReportId = ReportID

            Me.cFilterBuilder.LoadReportParameters()

        End If
        gIsLoaded = True
        Me.Text = "Report: " & gReportTitle

        ' For reports flagged IsAR the HTML export item is hidden, leaving PDF and XLS.
        If IsAR Then
            cSaveHTML.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        End If

        Using lRegKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Sample Vendor\VelrevanR3\ObjectProperties\CR3.ReportLauncher")
            ' A missing ReturnToDialog value defaults to 1, so the box starts checked for a
            ' first-time user; FormClosing stores 1 or 0 to match this comparison.
            cReturnToDialog.Checked = lRegKey.GetValue("ReturnToDialog", 1) = 1
        End Using

        ' When no filter was supplied, the stored default is read from the "recordsource" column
        ' of the report's rows, ordered by version descending so row 0 is the newest.
        If String.IsNullOrEmpty(gFilterString) Then
            lRecordSource = New afRecordSource("stbv_WinClient_ReportsVersions")
            lRecordSource.SelectColumns.Add("recordsource")
            ' ReportID is null-safe and has single quotes doubled before being put in the SQL
            ' text, e.g. O'Brien becomes O''Brien.
            lRecordSource.WhereClause = "ReportId = '" & If(ReportID, String.Empty).Replace("'", "''") & "'"
            lRecordSource.OrderByColumns.Add("version", Braletix.Common.Data.Utils.eDescAsc.Desc)

            lSQLResult = Nothing
            Try

                lSQLResult = afAccessLayer.GetData(lRecordSource)

                lStrDoc = New System.Xml.XmlDocument
                ' With no resolver, LoadXml resolves no external DTDs or entities.
                lStrDoc.XmlResolver = Nothing

                ' The record source is parsed as XML and the text of the first FilterString
                ' element becomes gFilterString.
                lStrDoc.LoadXml(CStr(lSQLResult.Rows(0).Item("recordsource")))
                gFilterString = lStrDoc.GetElementsByTagName("FilterString")(0).InnerText

            Catch ex As Exception
                CR3.HandleException(ex)
            End Try
        End If

        Me.BringToFront()

    End Sub

    ''' <summary>
    ''' Saves the checkbox as a DWord of 1 or 0 on every close, whichever button closed the form.
    ''' </summary>
    Private Sub ReportBrowserFilters_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Using lRegKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Sample Vendor\VelrevanR3\ObjectProperties\CR3.ReportLauncher")
            lRegKey.SetValue("ReturnToDialog", If(cReturnToDialog.Checked, 1, 0), Microsoft.Win32.RegistryValueKind.DWord)
        End Using

    End Sub

    ''' <summary>
    ''' Chooses the starting filter in order: a stashed preview filter, but only while the builder
    ''' shows "No Filter"; then the FilterString property; otherwise focus moves to the saved-filter
    ''' list.
    ''' </summary>
    Private Sub ReportLauncher_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        If Not String.IsNullOrEmpty(gTempFilter) And cFilterBuilder.FilterName = "No Filter" Then
            ' Clearing the saved-filter selection first stops a named filter from replacing the
            ' restored filter text.
            cFilterBuilder.SetSelectedFilter(Nothing)
            cFilterBuilder.FilterString = gTempFilter
        ElseIf Not String.IsNullOrEmpty(Me.FilterString) Then
            cFilterBuilder.FilterString = Me.FilterString
        Else
            cFilterBuilder.cSavedFilters.Select()
        End If

        ' Stores and restores position, size and window state under the "CR3.ReportLauncher" key,
        ' the same name used for the registry settings above.
        Helpers.FormLayoutHelper.PreserveLayout(Me, "CR3.ReportLauncher", Helpers.FormLayoutHelper.LayoutOptions.PositionSizeAndWindowState)
        Me.BringToFront()
    End Sub

End Class
End Namespace
