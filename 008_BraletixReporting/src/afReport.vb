Imports DevExpress.XtraReports.UI
Imports System.IO
Imports DevExpress.XtraPrinting
Imports Braletix.Common.Data
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient
Imports Braletix.Common
Imports System.Text
Imports DevExpress.XtraReports.Parameters
Imports System.Xml.Serialization
Imports Braletix.Common.Data.Columns
Imports System.Data
Imports System.Deployment.Application
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Globalization
Imports System.Web

''' <summary>
''' Builds a DevExpress report whose layout, title, footer texts and record source definition are
''' read from the database by report ID, then binds data and renders, prints or exports it. A caller
''' sets the ID and optional filter, sort order, row limit, parameters or stored procedure through a
''' constructor or the properties, then calls LoadLayoutAndData (or LoadLayoutFromDesigner), and
''' finally OpenReport or SaveReport. LoadLayoutFromDB is shared by the main report and each
''' subreport found in its bands; subreports are filled lazily in their BeforePrint handler using
''' values from the current parent row. Each finished render or export writes a row to the activity
''' log, on a background thread outside a web request.
''' </summary>
Public Class afReport
    Inherits XtraReport

#Region "Globals"
    Private gReportID As String
    Private gConnectionString As String
    Private gFilter As String
    Private gHideFilterString As Boolean
    Private gFilterName As String
    Private gReportDataObject As afReportDataObject
    Private gSubReports As New afSubReportCollection
    Private gOrderByColumns As afOrderByColumnCollection
    ''' <summary>
    ''' -2 is the "not given" marker: only the constructors that take pMaxRecords change it, and the
    ''' load methods copy it to the record source only when it differs from -2.
    ''' </summary>
    Private gMaxRecords As Integer = -2
    ''' <summary>
    ''' Captured in the parameterless constructor, which every other constructor chains to, so the
    ''' logged TimeElapsed covers layout loading, querying and rendering together.
    ''' </summary>
    Private gStartTime As DateTime
    ''' <summary>
    ''' Set from the report's DisableActivityLog column for the main report only; OpenReport
    ''' consults it, while both SaveReport overloads log unconditionally.
    ''' </summary>
    Private gDisableActivityLog As Boolean = False
    Private gProcedureCall As afProcedureCall
    Private gHeaderText As String
    Private gReportFooterText As String
    Private gafParameters As Dictionary(Of String, Object)
    ''' <summary>
    ''' Expected to hold DevExpress Parameter objects; LoadLayoutAndData casts each item to
    ''' Parameter while filling placeholders in the first record source's where clause.
    ''' </summary>
    Private gDevExParameters As Collection

#End Region

#Region "Properties"
    Public Property ReportID() As String
        Get
            Return gReportID
        End Get
        Set(ByVal value As String)
            gReportID = value
        End Set
    End Property
    Public Property ConnectionString() As String
        Get
            ' Falls back to the session connection string on first read and caches it, so a value
            ' set before loading wins.
            If gConnectionString Is Nothing Then
                gConnectionString = UserSession.ConnectionString
            End If
            Return gConnectionString
        End Get
        Set(ByVal value As String)
            gConnectionString = value
        End Set
    End Property
    Public Property DevExParameters() As Collection
        Get
            Return gDevExParameters
        End Get
        Set(ByVal value As Collection)
            gDevExParameters = value
        End Set
    End Property
    Public Property Filter() As String
        Get
            ' Normalised to an empty string so callers can compare and concatenate without a null
            ' check.
            If gFilter Is Nothing Then gFilter = String.Empty
            Return gFilter
        End Get
        Set(ByVal value As String)
            gFilter = value
        End Set
    End Property
    Public Property HideFilterString() As Boolean
        Get
            Return gHideFilterString
        End Get
        Set(ByVal value As Boolean)
            gHideFilterString = value
        End Set
    End Property
    Public Property OrderByColumns() As afOrderByColumnCollection
        Get
            If gFilter Is Nothing Then gFilter = String.Empty
            Return gOrderByColumns
        End Get
        Set(ByVal value As afOrderByColumnCollection)
            gOrderByColumns = value
        End Set
    End Property

    Public Property FilterName() As String
        Get
            If gFilterName Is Nothing Then gFilterName = String.Empty
            Return gFilterName
        End Get
        Set(ByVal value As String)
            gFilterName = value
        End Set
    End Property
    Public Property HeaderText() As String
        Get
            Return gHeaderText
        End Get
        Set(ByVal value As String)
            gHeaderText = value
        End Set
    End Property
    Public Property ReportFooterText() As String
        Get
            Return gReportFooterText
        End Get
        Set(ByVal value As String)
            gReportFooterText = value
        End Set
    End Property
    Public Property ProcedureCall() As afProcedureCall
        Get
            Return gProcedureCall
        End Get
        Set(ByVal value As afProcedureCall)
            gProcedureCall = value
        End Set
    End Property

    Public Property afParameters() As Dictionary(Of String, Object)

        Get
            ' Created lazily so callers can add entries without assigning a dictionary first.
            If gafParameters Is Nothing Then
                gafParameters = New Dictionary(Of String, Object)
            End If
            Return gafParameters
        End Get
        Set(ByVal value As Dictionary(Of String, Object))
            gafParameters = value
        End Set
    End Property
#End Region

#Region "Constructors"
    Public Sub New()
        MyBase.New()
        Me.gStartTime = DateTime.Now
        ' Only ClickOnce-installed copies take this path; a plain installation or a web host skips
        ' it.
        If ApplicationDeployment.IsNetworkDeployed Then
            Try
                ' The "Reporting" file group is downloaded again only when it is already present,
                ' refreshing it; any failure is swallowed so constructing the report never fails
                ' on an update problem.
                If ApplicationDeployment.CurrentDeployment.IsFileGroupDownloaded("Reporting") Then
                    ApplicationDeployment.CurrentDeployment.DownloadFileGroup("Reporting")
                End If
            Catch ex As Exception
                'We couldn't update Reporting
            End Try
        End If
    End Sub
    Public Sub New(ByVal pReportID As String, ByVal pFilter As String)
        ' Chaining to the parameterless constructor keeps the start time and the deployment
        ' refresh in every construction path.
        Me.New()
        Me.gReportID = pReportID
        Me.gFilter = pFilter
    End Sub

    Public Sub New(ByVal pReportID As String, ByVal pStoredProc As afProcedureCall)
        Me.New()
        Me.gReportID = pReportID
        Me.gProcedureCall = pStoredProc
    End Sub

    Public Sub New(ByVal pReportID As String, ByVal pFilter As String, ByVal pMaxRecords As Integer)
        Me.New()
        Me.gReportID = pReportID
        Me.gFilter = pFilter
        Me.gMaxRecords = pMaxRecords
    End Sub
    Public Sub New(ByVal pReportID As String, ByVal pFilter As String, ByVal pFilterName As String, ByVal pOrderByColumns As afOrderByColumnCollection)
        Me.New()
        Me.gReportID = pReportID
        Me.gFilter = pFilter
        Me.gFilterName = pFilterName
        Me.gOrderByColumns = pOrderByColumns
    End Sub

    Public Sub New(ByVal pReportID As String, ByVal pFilter As String, ByVal pFilterName As String, ByVal pMaxRecords As Integer, ByVal pOrderByColumns As afOrderByColumnCollection)
        Me.New()
        Me.gReportID = pReportID
        Me.gFilter = pFilter
        Me.gFilterName = pFilterName
        Me.gOrderByColumns = pOrderByColumns
        Me.gMaxRecords = pMaxRecords
    End Sub
#End Region

#Region "Load Layout and Data"
    Public Sub LoadLayoutAndData()

        ' ReportID is the only mandatory input; LoadLayoutFromDB cannot look the report up without
        ' it.
        If gReportID Is Nothing Then
            Throw New Exception("ReportID not set")
        End If

        ' Loads the stored layout into this report and creates gReportDataObject through the ByRef
        ' argument, so every step below works on that new object.
        LoadLayoutFromDB(gReportID, Me, gReportDataObject, False, False)

        ' Filter never returns Nothing, so this applies the filter only when it is non-empty;
        ' otherwise the filter stored with the record source is kept.
        If Filter <> "" And Filter Is Nothing = False Then
            gReportDataObject.ReportRecordSources(0).FilterString = Filter
        End If

        If Not (Me.OrderByColumns Is Nothing) Then
            gReportDataObject.ReportRecordSources(0).OrderByColumns = Me.OrderByColumns
        End If

        ' Placeholders are written in the where clause as a quoted token, e.g. '?Region', and are
        ' swapped for a SQL literal by type: strings are quoted with single quotes doubled
        ' (O'Brien becomes 'O''Brien'), numbers use invariant formatting, dates the sortable
        ' yyyy-MM-ddTHH:mm:ss form, booleans 1 or 0, and an empty value becomes null; other
        ' parameter types leave their token untouched.
        If Not gDevExParameters Is Nothing Then
            For Each Parameter As Parameter In gDevExParameters
                Select Case Parameter.ParameterType
                    Case ParameterType.String
                        gReportDataObject.ReportRecordSources(0).WhereClause = gReportDataObject.ReportRecordSources(0).WhereClause.Replace("'?" & Parameter.Name & "'", IIf(Not String.IsNullOrEmpty(Parameter.Value), "'" & Replace(CStr(Parameter.Value), "'", "''") & "'", "null"))
                    Case ParameterType.Int32
                        gReportDataObject.ReportRecordSources(0).WhereClause = gReportDataObject.ReportRecordSources(0).WhereClause.Replace("'?" & Parameter.Name & "'", If(Not String.IsNullOrEmpty(Parameter.Value), Convert.ToInt32(Parameter.Value).ToString(CultureInfo.InvariantCulture), "null"))
                    Case ParameterType.DateTime
                        gReportDataObject.ReportRecordSources(0).WhereClause = gReportDataObject.ReportRecordSources(0).WhereClause.Replace("'?" & Parameter.Name & "'", If(Not String.IsNullOrEmpty(Parameter.Value), "'" & Date.Parse(Parameter.Value).ToString("s") & "'", "null"))
                    Case ParameterType.Float
                        gReportDataObject.ReportRecordSources(0).WhereClause = gReportDataObject.ReportRecordSources(0).WhereClause.Replace("'?" & Parameter.Name & "'", If(Not String.IsNullOrEmpty(Parameter.Value), Convert.ToDouble(Parameter.Value).ToString("R", CultureInfo.InvariantCulture), "null"))
                    Case ParameterType.Boolean
                        gReportDataObject.ReportRecordSources(0).WhereClause = gReportDataObject.ReportRecordSources(0).WhereClause.Replace("'?" & Parameter.Name & "'", If(Not String.IsNullOrEmpty(Parameter.Value), If(CBool(Parameter.Value), "1", "0"), "null"))
                End Select
            Next
        ElseIf Me.Parameters.Count > 0 AndAlso gReportDataObject.ReportRecordSources(0).WhereClause.Contains("'?") Then

            Dim ParameterRecordSource As New afRecordSource("sviw_WinClient_ReportsParameters")
            ParameterRecordSource.SelectColumns.AddRange("Name,DataType,DefaultValue".Split(","))
            ParameterRecordSource.WhereClause = "ReportID = '" & ReportID.Replace("'", "''") & "'"
            Dim dt As DataTable = afSqlAccessLayer.SqlGetData(ParameterRecordSource, ConnectionString)
            For Each row As DataRow In dt.Rows
                If IsDBNull(row.Item("DefaultValue")) Then
                    gReportDataObject.ReportRecordSources(0).WhereClause = gReportDataObject.ReportRecordSources(0).WhereClause _
                                                                            .Replace("'?" & row.Item("Name") & "'", "NULL")
                Else
                    gReportDataObject.ReportRecordSources(0).WhereClause = gReportDataObject.ReportRecordSources(0).WhereClause _
                                                                            .Replace("'?" & row.Item("Name") & "'", "'" & Replace(CStr(row.Item("DefaultValue")), "'", "''") & "'")

                End If

            Next

        End If

        ' A row limit from the constructor wins; otherwise a stored zero is turned into -1.
        If gMaxRecords <> -2 Then
            gReportDataObject.ReportRecordSources(0).MaxRecords = Me.gMaxRecords
        ElseIf gReportDataObject.ReportRecordSources(0).MaxRecords = 0 Then
            gReportDataObject.ReportRecordSources(0).MaxRecords = -1
        End If

        ' The data is fetched here, after filter, order, placeholders and limit are all set, and
        ' the result becomes this report's data source.
        gReportDataObject.RefreshDataSource()
        Me.DataSource = gReportDataObject.DataSource

        ' Subreports are only registered here; their queries run later, in SubReport_BeforePrint.
        LoadSubReports()
    End Sub

    Public Sub LoadLayoutFromDesigner(ByVal pXtraReport As XtraReport)

        If gReportID Is Nothing Then
            Throw New Exception("ReportID not set")
        End If

        ' The designer's current layout is copied through a memory stream, so LoadLayoutFromDB is
        ' told not to overwrite it with the stored one (pFromDesign True) but still sets labels,
        ' logo, references and the record source.
        Dim ms As New MemoryStream
        pXtraReport.SaveLayout(ms)
        Me.LoadLayout(ms)
        LoadLayoutFromDB(gReportID, Me, gReportDataObject, True, False)

        ' Unlike LoadLayoutAndData, the filter is assigned even when empty, replacing the stored
        ' one, and no '? placeholders are substituted.
        gReportDataObject.ReportRecordSources(0).FilterString = Filter

        If Not (Me.OrderByColumns Is Nothing) Then
            gReportDataObject.ReportRecordSources(0).OrderByColumns = Me.OrderByColumns
        End If


        If gMaxRecords <> -2 Then
            gReportDataObject.ReportRecordSources(0).MaxRecords = Me.gMaxRecords
        ElseIf gReportDataObject.ReportRecordSources(0).MaxRecords = 0 Then
            gReportDataObject.ReportRecordSources(0).MaxRecords = -1
        End If

        gReportDataObject.RefreshDataSource()
        Me.DataSource = gReportDataObject.DataSource

        LoadSubReports()

    End Sub

    ''' <summary>
    ''' Shared by the main report and subreports: pReport receives the layout and label texts,
    ''' pReportDataObject is replaced with a new object, and pSubReport limits which settings are
    ''' taken from the database row.
    ''' </summary>
    Private Sub LoadLayoutFromDB(ByVal pReportID As String, ByRef pReport As XtraReport, ByRef pReportDataObject As afReportDataObject, ByVal pFromDesign As Boolean, ByVal pSubReport As Boolean)

        'Load Report Definition

        Dim cmd As afProcedureCall = New afProcedureCall("sstp_WinClient_GetReport")
        cmd.Parameters.Add("ReportID", pReportID, SqlDbType.NVarChar)
        ' The bit asks the procedure to count this load as a use of the report.
        cmd.Parameters.Add("IncrementMenuUsage", 1, SqlDbType.Bit)
        ' Table 0 holds the report row (Layout, Title, ShortID, RecordSource, DisableActivityLog);
        ' table 1 holds values shared by all reports, such as CurrentDomainName and
        ' ReportLeftFooter.
        Dim dsXtraReport As DataSet = afSqlAccessLayer.SqlExecProcedure(cmd, Me.ConnectionString())

        If dsXtraReport.Tables(0).Rows.Count = 0 Then
            Throw New Exception("Report '" & pReportID & "' was not found")
        End If

        If pFromDesign = False Then
            ' The stored layout text is written into a memory stream; Flush pushes the buffered
            ' characters into it before LoadLayout reads the base stream.
            Dim xtraReportLayout As String = dsXtraReport.Tables(0).Rows(0).Item("Layout").ToString
            Using sw As New StreamWriter(New MemoryStream)
                sw.Write(xtraReportLayout)
                sw.Flush()
                pReport.LoadLayout(sw.BaseStream)
                sw.Close()
            End Using
        End If

        'Set report title
        For Each band As Band In pReport.Bands
            ' Only direct children of each band are inspected, so labels nested inside other
            ' controls are not filled.
            For Each ctrl As XRControl In band.Controls
                If TypeOf ctrl Is XRLabel Then


                    Select Case ctrl.Name
                        Case "cDomainName"
                            ctrl.Text = dsXtraReport.Tables(1).Rows(0).Item("CurrentDomainName").ToString
                        Case "cReportTitle"
                            ctrl.Text = dsXtraReport.Tables(0).Rows(0).Item("Title").ToString
                        ' The header picks its first text from HeaderText, then FilterName, then
                        ' the word Filter. Example: HeaderText "Sales", filter "[Region]='North'",
                        ' no procedure call and filter shown gives "Sales - Filter:
                        ' [Region]='North'"; with a procedure call, a hidden filter or an empty
                        ' filter only "Sales" is shown.
                        Case "cLeftHeader"

                            Dim FilterText As String = String.Empty
                            Dim SeparatorText As String = String.Empty
                            Dim FilterString As String = String.Empty
                            If Not String.IsNullOrEmpty(Me.gHeaderText) Then
                                FilterText = Me.gHeaderText
                                SeparatorText = " - Filter: "
                            ElseIf Me.gProcedureCall Is Nothing AndAlso Not String.IsNullOrEmpty(Me.gFilterName) Then
                                FilterText = Me.gFilterName
                                SeparatorText = ": "
                            ElseIf Me.gProcedureCall Is Nothing AndAlso Not String.IsNullOrEmpty(Me.gFilter) AndAlso Me.gHideFilterString = False Then
                                FilterText = "Filter"
                                SeparatorText = ": "
                            End If

                            If Me.gProcedureCall IsNot Nothing OrElse Me.gHideFilterString OrElse String.IsNullOrEmpty(Me.gFilter) Then
                                ctrl.Text = FilterText
                            Else
                                ctrl.Text = String.Format("{0}{1}{2}", FilterText, SeparatorText, Me.gFilter)
                            End If
                        Case "cFilterCriteria"
                            ' Square brackets around field names are removed for display, so
                            ' "[Region]='North'" shows as "Filter: Region='North'".
                            ctrl.Text = "Filter: " & Filter.Replace("[", "").Replace("]", "")
                        Case "cFilterName"
                            ctrl.Text = FilterName
                        Case "cRightHeader"
                            ctrl.Text = ""
                        Case "cLeftFooter"
                            ctrl.Text = dsXtraReport.Tables(1).Rows(0).Item("ReportLeftFooter").ToString & ", (ID=" & dsXtraReport.Tables(0).Rows(0).Item("ShortID").ToString & ")."
                        Case "cRightFooter"
                            Dim lbl As XRLabel = CType(ctrl, XRLabel)
                            ' The page total is known only once the document is laid out, so the
                            ' text is set per page while printing instead of here.
                            AddHandler lbl.PrintOnPage, New PrintOnPageEventHandler(AddressOf Me.RightFooter_OnPrintOnPage)
                        Case "cReportFooter"
                            ctrl.Text = Me.ReportFooterText
                    End Select

                ElseIf TypeOf ctrl Is XRPictureBox Then
                    If ctrl.Name.Equals("cLogo", StringComparison.InvariantCultureIgnoreCase) Then
                        DirectCast(ctrl, XRPictureBox).Image = GetLogo()
                    End If
                End If
            Next

            ' A report footer holding nothing but the empty cReportFooter label is hidden so it
            ' takes no space.
            If TypeOf band Is ReportFooterBand AndAlso String.IsNullOrEmpty(Me.ReportFooterText) AndAlso band.Controls.Count = 1 AndAlso band.Controls(0).Name.Equals("cReportFooter", StringComparison.OrdinalIgnoreCase) Then
                band.Visible = False
            End If

        Next

        ' add script references
        If pSubReport AndAlso Me.ScriptReferences IsNot Nothing Then
            Dim parentRefs As New List(Of String)(Me.ScriptReferences)
            AddScriptReferences(pReportID)
            For Each ref As String In Me.ScriptReferences
                If Not parentRefs.Contains(ref) Then parentRefs.Add(ref)
            Next
            Me.ScriptReferences = parentRefs.ToArray
        Else
            AddScriptReferences(pReportID)
        End If

        If Not pSubReport Then
            ' Only the main report's row decides whether activity is logged.
            Me.gDisableActivityLog = dsXtraReport.Tables(0).Rows(0).Item("DisableActivityLog")
        End If
        'Load Report Recordsource
        pReportDataObject = New afReportDataObject()
        Dim serRecordSource As String = dsXtraReport.Tables(0).Rows(0).Item("RecordSource").ToString

        Try
            ' The record source is stored as XML for a collection of record sources; if that
            ' fails, it is read as a single afRecordSource and wrapped as the only entry.
            pReportDataObject.ReportRecordSources = Serialization.DeSerializeObject(serRecordSource, GetType(afReportRecordSourceCollection))
        Catch ex As Exception
            Dim oldRecordsource As afRecordSource = Serialization.DeSerializeObject(serRecordSource, GetType(afRecordSource))
            Dim rpt As New afReportRecordSource(oldRecordsource)
            pReportDataObject.ReportRecordSources.Add(rpt)
        End Try

        'There was an issue in 1.4.5 and earlier where setting MaxRecords to zero in Report Designer would stick in the layout
        For Each rpt As afReportRecordSource In pReportDataObject.ReportRecordSources
            ' A stored limit of zero is turned into -1 for each record source.
            If rpt.MaxRecords = 0 Then rpt.MaxRecords = -1
        Next

        If Not pSubReport AndAlso Not gProcedureCall Is Nothing Then
            ' A stored procedure call applies to the main report's data only; subreports keep
            ' their own record sources.
            pReportDataObject.ProcedureCall = gProcedureCall
        End If

    End Sub

    Private Sub LoadSubReports()

        'Load subreports and add import references
        For Each Band As Band In MyBase.Bands
            For Each ctrl As XRControl In Band.Controls
                If TypeOf ctrl Is XRSubreport Then
                    ' The subreport control's Name is given to afSubReport, and the ReportID that
                    ' object exposes selects the definition loaded from the database.
                    Dim subreport As New afSubReport(CType(ctrl, XRSubreport).Name)

                    LoadLayoutFromDB(subreport.ReportID, subreport, subreport.ReportDataObject, False, True)
                    Me.gSubReports.Add(subreport)
                    ' Registering the handler defers each subreport's query until the control is
                    ' about to print for the current parent row.
                    AddHandler CType(ctrl, XRSubreport).BeforePrint, AddressOf Me.SubReport_BeforePrint
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Used as the regex match evaluator for subreport filters: returns the current parent row's
    ''' value of the named column with single quotes doubled, or an empty string when the value is
    ''' Nothing.
    ''' </summary>
    Private Function ReplaceFieldValue(ByVal m As Match) As String

        Dim FieldName As String = m.Groups("FieldName").Value

        If Me.GetCurrentColumnValue(FieldName) IsNot Nothing Then
            Return Me.GetCurrentColumnValue(FieldName).ToString.Replace("'", "''")
        Else
            Return String.Empty
        End If

    End Function

    ''' <summary>
    ''' Reads the logo from the logo view as a single binary value; a missing or null logo gives a
    ''' blank 100 x 30 bitmap, and any exception gives a blank 16 x 16 one, so the caller always
    ''' gets an image.
    ''' </summary>
    Private Function GetLogo() As Image
        Dim img As Image
        Dim byteL As Object
        Dim ms As MemoryStream
        Try
            'Get current logo
            Dim rs As New afRecordSource("stbv_WinClient_ReportsLogo")
            rs.SelectColumns.Add("Logo", "Logo", DbType.Binary)
            byteL = afSqlAccessLayer.SqlGetDataScalar(rs, Me.ConnectionString)

            If byteL Is Nothing OrElse byteL Is DBNull.Value Then
                Dim retValue As Image
                retValue = New Bitmap(100, 30)
                Return retValue
            End If

            ' The stream stays open, since a GDI+ bitmap keeps reading from the stream it was
            ' created from.
            ms = New MemoryStream(CType(byteL, Byte()))
            img = New Bitmap(ms)
            Return img
        Catch ex As Exception
            Dim bm As Bitmap = New Bitmap(16, 16)
            Dim outImage As Image
            outImage = New Bitmap(bm)
            Return outImage
        End Try
    End Function

    ''' <summary>
    ''' Uses an XmlSerializer that also knows String() so array-typed members of afRecordSource can
    ''' be written.
    ''' </summary>
    Private Function Serialize(ByVal pObject As afRecordSource) As String

        Using writer As New StringWriter
            Dim type As Type = GetType(afRecordSource)
            Dim serializer As New XmlSerializer(type, New Type() {GetType(String())})

            serializer.Serialize(writer, pObject)

            Return writer.ToString()
        End Using

    End Function

    ''' <summary>
    ''' Mirrors Serialize with the same serializer setup and casts the result to afRecordSource.
    ''' </summary>
    Private Function DeSerialize(ByVal pSerializedString As String) As afRecordSource

        Dim type As Type = GetType(afRecordSource)
        Dim serializer As New XmlSerializer(type, New Type() {GetType(String())})
        Dim data As afRecordSource
        data = CType(serializer.Deserialize(New StringReader(pSerializedString)), afRecordSource)

        Return data
    End Function

    Private Sub AddScriptReferences(ByVal pReportID As String)

        ' do not modify the references if running in a web context

        Dim appDir As String

        ' On the desktop the entry assembly's path is used; under a web request the shared library
        ' in the site's bin folder is mapped to a physical path.
        If HttpContext.Current Is Nothing Then
            appDir = System.Reflection.Assembly.GetEntryAssembly().Location
        Else
            appDir = HttpContext.Current.Server.MapPath("~/bin/Braletix.Common.DLL")
        End If

        ' When a shared bin path is configured, the loader's private bin path is used instead.
        If Not String.IsNullOrEmpty(UserSession.SharedBinPath) Then
            appDir = Win.AssemblyLoader.AssemblyStore.PrivateBinPath
        End If

        Dim refs As New List(Of String)

        ' The parent directory of appDir is scanned, top level only, and libraries whose names
        ' start with either prefix are added as references for report scripts.
        For Each fi In IO.Directory.GetParent(appDir).GetFiles("*.dll", SearchOption.TopDirectoryOnly)
            If fi.Name.StartsWith("Braletix", StringComparison.OrdinalIgnoreCase) OrElse fi.Name.StartsWith("Aspose.Words", StringComparison.OrdinalIgnoreCase) Then
                refs.Add(fi.FullName)
            End If
        Next

        If HttpContext.Current Is Nothing Then
            ' Report-specific dependencies come from the assembly loader outside a web request
            ' only.
            refs.AddRange(Win.AssemblyLoader.AssemblyStore.VerifyReportDependencies(pReportID))
        End If

        ' The list replaces any existing references; LoadLayoutFromDB merges them back for
        ' subreports.
        Me.ScriptReferences = refs.ToArray

    End Sub
#End Region

#Region "Open and Save"
    Public Sub OpenReport(ByVal pPrintControl As DevExpress.XtraPrinting.Control.PrintControl)
        ' The thread's culture is switched to the user's settings while the document is built, so
        ' numbers and dates format for the user, then the previous cultures are set back.
        Dim originalCulture As CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        Dim origianlUICulture As CultureInfo = System.Threading.Thread.CurrentThread.CurrentUICulture

        System.Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo(UserSession.User.Culture)
        System.Threading.Thread.CurrentThread.CurrentUICulture = New CultureInfo(UserSession.User.UICulture)

        ' The print control is attached to this report's printing system before the document is
        ' created so it shows the pages it builds.
        pPrintControl.PrintingSystem = Me.PrintingSystem
        MyBase.CreateDocument()
        ' The elapsed time logged runs from construction to the end of document creation.
        If gDisableActivityLog = False Then LogToActivityLog(ReportID, gStartTime)

        System.Threading.Thread.CurrentThread.CurrentCulture = originalCulture
        System.Threading.Thread.CurrentThread.CurrentUICulture = origianlUICulture
    End Sub
    Public Sub SaveReport(ByVal Path As String, ByVal ReportFormat As ReportFormat)
        ' The document must exist before exporting; a format not listed in the Select writes
        ' nothing but is still logged.
        MyBase.CreateDocument()


        Select Case ReportFormat
            Case ReportFormat.CSV
                ExportToCsv(Path)
            Case ReportFormat.HTML
                ExportToHtml(Path)
            Case ReportFormat.IMAGE
                ExportToImage(Path)
            Case ReportFormat.MHT
                ExportToMht(Path)
            Case ReportFormat.PDF
                ExportToPdf(Path)
            Case ReportFormat.RTF
                ExportToRtf(Path)
            Case ReportFormat.TEXT
                ExportToText(Path)
            Case ReportFormat.XLS
                ExportToXls(Path)
        End Select

        LogToActivityLog(ReportID, gStartTime)
    End Sub

    ''' <summary>
    ''' Same as the path overload but writes to the caller's stream, which is left open.
    ''' </summary>
    Public Sub SaveReport(ByVal Stream As Stream, ByVal ReportFormat As ReportFormat)
        MyBase.CreateDocument()

        Select Case ReportFormat
            Case ReportFormat.CSV
                ExportToCsv(Stream)
            Case ReportFormat.HTML
                ExportToHtml(Stream)
            Case ReportFormat.IMAGE
                ExportToImage(Stream)
            Case ReportFormat.MHT
                ExportToMht(Stream)
            Case ReportFormat.PDF
                ExportToPdf(Stream)
            Case ReportFormat.RTF
                ExportToRtf(Stream)
            Case ReportFormat.TEXT
                ExportToText(Stream)
            Case ReportFormat.XLS
                ExportToXls(Stream)
        End Select

        LogToActivityLog(ReportID, gStartTime)
    End Sub
#End Region

    Private Sub SubReport_BeforePrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)

        Dim ctrl As XRSubreport = CType(sender, XRSubreport)
        Dim currentFilter As String

        'Only execute query if the subreport control is visible
        If ctrl.Visible = False Then
            ' A hidden subreport control runs no query.
            Exit Sub
        End If

        ' Subreports are matched to their controls by name, as registered in LoadSubReports.
        Dim subreport As afSubReport = CType(gSubReports.Find(ctrl.Name), afSubReport)

        'Save current filter without replacing
        Dim originalFilter As String = subreport.ReportDataObject.ReportRecordSources(0).FilterString
        'Make sure the subreport has same importreferences as parent report
        subreport.ScriptReferences = ScriptReferences
        'Set filter with replaced values
        If Not String.IsNullOrEmpty(CType(ctrl.Tag, String)) Then
            currentFilter = CType(ctrl.Tag, String)
        Else
            currentFilter = subreport.ReportDataObject.ReportRecordSources(0).FilterString
        End If
        ' Each <%Field%> token is replaced with the parent's current row value. Example: template
        ' "OrderID = <%OrderID%>" while the parent row has OrderID 1001 gives "OrderID = 1001".
        subreport.ReportDataObject.ReportRecordSources(0).FilterString = System.Text.RegularExpressions.Regex.Replace(currentFilter, "<%(?<FieldName>[a-zA-Z0-9_]+)%>", AddressOf Me.ReplaceFieldValue)

        subreport.ReportDataObject.RefreshDataSource()
        ' Clearing the data source first makes the subreport bind again to the newly fetched data.
        subreport.DataSource = Nothing
        subreport.DataSource = subreport.ReportDataObject.DataSource
        ' The template is restored after the query so the next parent row substitutes its own
        ' values again.
        subreport.ReportDataObject.ReportRecordSources(0).FilterString = originalFilter

        'Generate subreport document
        subreport.CreateDocument()
        ' The control shows the already generated subreport document.
        ctrl.ReportSource = subreport

    End Sub

    Protected Sub RightFooter_OnPrintOnPage(ByVal sender As Object, ByVal e As DevExpress.XtraReports.UI.PrintOnPageEventArgs)
        Dim l As XRLabel = CType(sender, XRLabel)
        ' PageIndex is zero-based, so the first of five pages reads "Page 1 of 5".
        l.Text = "Page " & (e.PageIndex + 1).ToString & " of " & e.PageCount.ToString
    End Sub

    Protected Overrides Sub BeforeReportPrint()
        MyBase.BeforeReportPrint()
    End Sub

#Region "Activity log"

    Private Sub LogToActivityLog(ByVal ObjectID As String, ByVal StartTime As DateTime)

        ' Each pair becomes a column and value of the activity log row; Value2 records the filter
        ' in effect.
        Dim ht As New List(Of KeyValuePair(Of String, Object))
        ht.Add(New KeyValuePair(Of String, Object)("ClientType", "Windows"))
        ht.Add(New KeyValuePair(Of String, Object)("ClientName", "VelrevanCR3"))
        ht.Add(New KeyValuePair(Of String, Object)("ClientVersion", "3"))
        ht.Add(New KeyValuePair(Of String, Object)("Login", UserSession.User.Username))
        ht.Add(New KeyValuePair(Of String, Object)("Action", "OpenReport"))
        ht.Add(New KeyValuePair(Of String, Object)("Object", ObjectID))
        ht.Add(New KeyValuePair(Of String, Object)("Value2", Me.Filter))
        ' Seconds elapsed since the report was constructed.
        ht.Add(New KeyValuePair(Of String, Object)("TimeElapsed", DateTime.Now.Subtract(StartTime).TotalSeconds))

        ' Under a web request the row is written synchronously; on the desktop a separate thread
        ' writes it so the caller is not held up by the insert.
        If HttpContext.Current IsNot Nothing Then
            Me.LogActivity(New Object() {ht})
        Else
            Dim thread As New Threading.Thread(AddressOf LogActivity)
            thread.Start(New Object() {ht})
        End If

    End Sub

    ''' <summary>
    ''' Receives the pair list wrapped in an object array, so the same method serves the direct call
    ''' and Thread.Start.
    ''' </summary>
    Private Sub LogActivity(ByVal Parameters() As Object)
        Dim ht As List(Of KeyValuePair(Of String, Object)) = CType(Parameters(0), List(Of KeyValuePair(Of String, Object)))
        Try
            ' The row is inserted into the activity log view using this report's connection
            ' string.
            afSqlAccessLayer.SqlAddData(Nothing, ht, Nothing, "stbv_System_ActivityLog", ConnectionString)
        Catch ex As Exception
            'If activity log could not be logged, don't allow it to crash the application
        End Try
    End Sub
#End Region

End Class
