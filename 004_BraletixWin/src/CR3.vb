' Static entry point for the Windows client. It opens forms, projects and web pages into the
' host's tabbed MDI area. It builds reports with either the DevExpress or the ActiveReports
' engine, chosen by each report's stored IsAR flag, and then previews, prints or saves them. It
' also switches the session domain, routes exceptions to a scoped handler and applies the user's
' UI culture. The host must assign MainInstance, MainMDIManager and MainBarManager before calling
' the methods that read them. OpenForm, OpenProject, OpenReport and SaveReport bracket their work
' with SetInternalStatus and a Finally that calls ClearInternalStatus, and they turn failures into
' a HandleException call plus a Nothing result, while a status set through SetStatus blocks those
' internal updates through the shared gInternalProgress flag until ClearStatus runs.
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports System.Globalization
Imports System.Threading

Imports DevExpress.XtraPrinting
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors

Imports Braletix.Common
Imports Braletix.Common.Data
Imports Braletix.Common.Data.Columns
Imports Braletix.Reporting
Imports Braletix.Win.Forms
Imports Braletix.Win.Controls
Imports Braletix.Win.Common
Imports Braletix.Win.Common.Reports


''' <summary>
''' Holds only Shared members and has a private constructor, so callers use it as CR3.Method without
''' an instance; its three public Shared fields are the host form, tab manager and bar manager that
''' most methods read.
''' </summary>
Public NotInheritable Class CR3


#Region "                    Fields                    "

	''' <summary>
	''' Host form: set as MdiParent of web pages and report previews, passed to the loader as owner
	''' of opened objects, used as owner and centering frame for the report launcher, and given the
	''' wait cursor while an internal loading dialog is up. The web page and status code check it
	''' for Nothing; OpenReport assigns it as MdiParent directly.
	''' </summary>
	Public Shared MainInstance As Form

	''' <summary>
	''' Tabbed MDI manager whose Pages are scanned to reuse an open form or web page and walked by
	''' ChangeDomain. The reuse scans swallow failures, including a missing manager, but
	''' ChangeDomain reads Pages without a guard, so it must be assigned before a domain change.
	''' </summary>
	Public Shared MainMDIManager As DevExpress.XtraTabbedMdi.XtraTabbedMdiManager
	''' <summary>
	''' Bar manager expected to hold a bar named StatusBar whose first item link is toggled as the
	''' progress indicator and whose second carries the status caption. When the manager or that bar
	''' is missing, the status methods skip the bar and only handle the dialog and cursor.
	''' </summary>
	Public Shared MainBarManager As DevExpress.XtraBars.BarManager

	''' <summary>
	''' True while no caller-driven status is shown. SetStatus sets it False so that the
	''' SetInternalStatus and ClearInternalStatus calls made by the open and report methods leave
	''' the caller's message alone; ClearStatus sets it back to True.
	''' </summary>
	Private Shared gInternalProgress As Boolean = True
	''' <summary>
	''' Loading dialog tracked by this class; SetStatus disposes the previous one before creating a
	''' new one, and ClearStatus and ClearInternalStatus dispose it.
	''' </summary>
	Private Shared gProgressDialog As Win.Common.ProgressDialog

	' store exception handler in a scope
	Private Shared sExceptionHandlerScope As New Scope(Of Win.Utils.ExceptionHandler)

	' constants for conversion
	Private Const gTenthMmToTwip As Single = 5.67F
	''' <summary>
	''' Multiplied by ten this is 3.937, the number of hundredths of an inch in one millimetre,
	''' which is how ConvertUnits uses it; ConvertMmToInch divides by ten instead to get inches.
	''' </summary>
	Private Const gTenthMmToHundredthsInch As Double = 0.3937

#End Region

#Region "                    OpenObject                    "

	''' <summary>
	''' Open Form without FilterString
	''' </summary>
	''' <param name="ProjectName"></param>
	''' <param name="FormName"></param>
	''' <param name="OpenMode"></param>
	''' <returns>Form</returns>
	''' <remarks></remarks>
	Public Shared Overloads Function OpenForm(ByVal ProjectName As String, ByVal FormName As String, _
		ByVal OpenMode As AssemblyLoader.OpenMode) As Object

		Try

			' Caption is the localized loading word, the form name and an ellipsis; True shows the
			' progress indicator and False skips the loading dialog.
			SetInternalStatus(String.Format("{0} {1}...", Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afStatusBar_Loading), FormName), True, False)

			' Passes no filter (typed as String so the loader call resolves), no open properties
			' and no icon; the loader's result is returned as is.
			Return AssemblyLoader.EngineInt.OpenObject(ProjectName, MainInstance, _
				FormName, CType(Nothing, String), Nothing, OpenMode, Nothing, Nothing)

		Catch ex As Exception
			' Failures go to the scoped handler, which also clears the status, and the caller gets
			' Nothing instead of an exception.
			HandleException(ex)
			Return Nothing
		Finally
			' Runs on success and failure alike, so the caption set above is reset; it changes
			' nothing while a SetStatus message is active.
			ClearInternalStatus()
		End Try

	End Function

	''' <summary>
	''' Open Form with FilterString
	''' </summary>
	''' <param name="ProjectName"></param>
	''' <param name="FormName"></param>
	''' <param name="FilterString"></param>
	''' <param name="OpenMode"></param>
	''' <returns>Form</returns>
	''' <remarks></remarks>
	Public Shared Overloads Function OpenForm(ByVal ProjectName As String, ByVal FormName As String, _
			ByVal FilterString As String, ByVal OpenMode As AssemblyLoader.OpenMode) As Object

		Try

			SetInternalStatus(String.Format("{0} {1}...", Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afStatusBar_Loading), FormName), True, False)

			Return AssemblyLoader.EngineInt.OpenObject(ProjectName, MainInstance, _
				FormName, FilterString, Nothing, OpenMode, Nothing, Nothing)

		Catch ex As Exception
			HandleException(ex)
			Return Nothing
		Finally
			ClearInternalStatus()
		End Try

	End Function

	''' <summary>
	''' Opens in MDI mode with target-based reuse by delegating to the overload below; that overload
	''' sets and clears the status itself, so by the time this Finally runs the caption has already
	''' returned to ready.
	''' </summary>
	Public Shared Overloads Function OpenForm(ByVal ProjectName As String, ByVal FormName As String, _
			ByVal FilterString As String, ByVal OpenProperties As List(Of KeyValuePair(Of String, Object)), ByVal pTarget As String) As Object

		Try

			SetInternalStatus(String.Format("{0} {1}...", Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afStatusBar_Loading), FormName), True, False)

			Return OpenForm(ProjectName, FormName, FilterString, OpenProperties, pTarget, AssemblyLoader.OpenMode.MDI)

		Catch ex As Exception
			HandleException(ex)
			Return Nothing
		Finally
			ClearInternalStatus()
		End Try

	End Function


	''' <summary>
	''' When pTarget is given, first looks for an open tab of the same project, form and target and
	''' brings that one forward instead of creating a second copy. A newly opened form is tagged
	''' with pTarget so that a later call with the same three values finds it.
	''' </summary>
	Public Shared Overloads Function OpenForm(ByVal ProjectName As String, ByVal FormName As String, _
			ByVal FilterString As String, ByVal OpenProperties As ICollection(Of KeyValuePair(Of String, Object)), _
			ByVal pTarget As String, ByVal OpenMode As AssemblyLoader.OpenMode) As Object

		Dim lForm As Form

		Try

			SetInternalStatus(String.Format("{0} {1}...", Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afStatusBar_Loading), FormName), True, False)

			' check if a form of this type is already open and move to it (OK for datasource listform)
			Try
				' Without a target no reuse is attempted and the call goes straight to the loader.
				If pTarget IsNot Nothing Then
					Dim i As Integer, ProjName As String, frmName As String, trgName As String, pForm As Form
					' Tabs whose child is not an afForm are skipped; a failure anywhere in this
					' scan, such as MainMDIManager being Nothing, falls through to opening a new
					' form.
					For i = 0 To MainMDIManager.Pages.Count - 1
						pForm = MainMDIManager.Pages(i).MDIChild
						If TypeOf pForm Is afForm Then
							ProjName = CType(pForm, afForm).CR3ProjectName
							frmName = CType(pForm, afForm).CR3FormName
							trgName = CType(pForm, afForm).CR3TargetName

							' Project names are compared ordinally and form and target names with
							' the invariant culture, all ignoring case, so "Sales" matches
							' "SALES"; a form whose stored names are Nothing never matches.
							If ProjName IsNot Nothing AndAlso ProjName.Equals(ProjectName, StringComparison.OrdinalIgnoreCase) _
									AndAlso frmName IsNot Nothing AndAlso frmName.Equals(FormName, StringComparison.InvariantCultureIgnoreCase) _
									AndAlso trgName IsNot Nothing AndAlso trgName.Equals(pTarget, StringComparison.InvariantCultureIgnoreCase) Then

								'DO NOT CLOSE THE MDICHILD            
								MainMDIManager.SelectedPage = MainMDIManager.Pages(i)

								' A reused data form takes the new filter and reloads its data
								' source, so the caller sees the requested rows rather than the
								' earlier ones; other afForm types are returned unchanged.
								If TypeOf pForm Is afDataForm Then
									CType(pForm, afDataForm).FilterString = FilterString
									If CType(pForm, afDataForm).DataNavigator.DataSource IsNot Nothing Then CType(pForm, afDataForm).DataNavigator.DataSource.RefreshDataSource()
								End If

								' Returns before the loader is called; the Finally still clears
								' the status.
								Return pForm

							End If
						End If
					Next
				End If
			Catch ex As Exception
				'Do nothing — normal procedure will take over
			End Try

			' Reached when no matching tab exists or the scan failed.
			lForm = AssemblyLoader.EngineInt.OpenObject(ProjectName, MainInstance, _
			 FormName, FilterString, OpenProperties, OpenMode, Nothing, Nothing)

			' Stores the target on the new form; this is the value the scan above compares against
			' on later calls.
			If Not pTarget Is Nothing AndAlso TypeOf lForm Is afForm Then
				CType(lForm, afForm).CR3TargetName = pTarget
			End If

			Return lForm

		Catch ex As Exception
			HandleException(ex)
			Return Nothing
		Finally
			ClearInternalStatus()
		End Try

	End Function

	''' <summary>
	''' Open Project 
	''' </summary>
	''' <param name="ProjectName"></param>
	''' <returns>Form</returns>
	''' <remarks></remarks>
	Public Shared Overloads Function OpenProject(ByVal ProjectName As String) As Object
		' Defaults to MDI mode; status handling is done by the called overload.
		Return OpenProject(ProjectName, AssemblyLoader.OpenMode.MDI)
	End Function

	''' <summary>
	''' Open Project with specific OpenMode
	''' </summary>
	''' <param name="ProjectName"></param>
	''' <param name="OpenMode"></param>
	''' <returns>Form</returns>
	''' <remarks></remarks>
	Public Shared Overloads Function OpenProject(ByVal ProjectName As String, ByVal OpenMode As AssemblyLoader.OpenMode) As Object

		Try

			SetInternalStatus(String.Format("{0} {1}...", Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afStatusBar_Loading), ProjectName), True, False)

			Return AssemblyLoader.EngineInt.OpenObject(ProjectName, MainInstance, Nothing, Nothing, Nothing, OpenMode, Nothing, Nothing)

		Catch ex As Exception
			HandleException(ex)
			Return Nothing
		Finally
			ClearInternalStatus()
		End Try

	End Function

	''' <summary>
	''' Open Project with specific OpenMode and Title
	''' </summary>
	''' <param name="ProjectName"></param>
	''' <param name="OpenMode"></param>
	''' <returns>Form</returns>
	''' <remarks></remarks>
	Public Shared Overloads Function OpenProject(ByVal ProjectName As String, ByVal pTitle As String, _
		ByVal OpenMode As AssemblyLoader.OpenMode) As Object

		Try

			SetInternalStatus(String.Format("{0} {1}...", Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afStatusBar_Loading), ProjectName), True, False)

			Dim lObj As Object = AssemblyLoader.EngineInt.OpenObject(ProjectName, MainInstance, Nothing, Nothing, Nothing, OpenMode, Nothing, Nothing)
			' The title is applied only when one is given. If the loader returns something that is
			' not a Form, or Nothing, the cast or the Text assignment throws and the method
			' returns Nothing through the Catch.
			If Not String.IsNullOrEmpty(pTitle) Then
				CType(lObj, System.Windows.Forms.Form).Text = pTitle
			End If
			Return lObj

		Catch ex As Exception
			HandleException(ex)
			Return Nothing
		Finally
			ClearInternalStatus()
		End Try

	End Function

	''' <summary>
	''' Open Form with FilterString, Target and Icon
	''' </summary>
	''' <param name="ProjectName"></param>
	''' <param name="FormName"></param>
	''' <param name="FilterString"></param>
	''' <param name="OpenProperties"></param>
	''' <param name="pTarget"></param>
	''' <param name="OpenMode"></param>
	''' <param name="pIcon"></param>
	''' <returns>Form</returns>
	''' <remarks></remarks>
	Public Shared Overloads Function OpenForm(ByVal ProjectName As String, ByVal FormName As String, _
		ByVal FilterString As String, ByVal OpenProperties As ICollection(Of KeyValuePair(Of String, Object)), _
		ByVal pTarget As String, ByVal OpenMode As AssemblyLoader.OpenMode, _
		ByVal pIcon As Image) As Object

		' Same reuse and tagging flow as the overload without an icon, with pIcon passed to the
		' loader as its last argument.
		Dim lForm As Form

		Try

			SetInternalStatus(String.Format("{0} {1}...", Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afStatusBar_Loading), FormName), True, False)

			' check if a form of this type is already open and move to it (OK for datasource listform)
			Try
				If pTarget IsNot Nothing Then
					Dim i As Integer, ProjName As String, frmName As String, trgName As String, pForm As Form
					For i = 0 To MainMDIManager.Pages.Count - 1
						pForm = MainMDIManager.Pages(i).MDIChild
						If TypeOf pForm Is afForm Then
							ProjName = CType(pForm, afForm).CR3ProjectName
							frmName = CType(pForm, afForm).CR3FormName
							trgName = CType(pForm, afForm).CR3TargetName

							If ProjName IsNot Nothing AndAlso ProjName.Equals(ProjectName, StringComparison.OrdinalIgnoreCase) _
									AndAlso frmName IsNot Nothing AndAlso frmName.Equals(FormName, StringComparison.InvariantCultureIgnoreCase) _
									AndAlso trgName IsNot Nothing AndAlso trgName.Equals(pTarget, StringComparison.InvariantCultureIgnoreCase) Then

								'DO NOT CLOSE THE MDICHILD            
								MainMDIManager.SelectedPage = MainMDIManager.Pages(i)

								If TypeOf pForm Is afDataForm Then
									CType(pForm, afDataForm).FilterString = FilterString
									If CType(pForm, afDataForm).DataNavigator.DataSource IsNot Nothing Then CType(pForm, afDataForm).DataNavigator.DataSource.RefreshDataSource()
								End If

								Return pForm

							End If
						End If
					Next
				End If
			Catch ex As Exception
				'Do nothing — normal procedure will take over
			End Try

			lForm = AssemblyLoader.EngineInt.OpenObject(ProjectName, MainInstance, _
			 FormName, FilterString, OpenProperties, OpenMode, Nothing, pIcon)

			If Not pTarget Is Nothing AndAlso TypeOf lForm Is afForm Then
				CType(lForm, afForm).CR3TargetName = pTarget
			End If

			Return lForm

		Catch ex As Exception
			HandleException(ex)
			Return Nothing
		Finally
			ClearInternalStatus()
		End Try

	End Function

	''' <summary>
	''' Open Project with specific Icon
	''' </summary>
	''' <param name="ProjectName"></param>
	''' <param name="pIcon"></param>
	''' <returns>Form</returns>
	''' <remarks></remarks>
	Public Shared Overloads Function OpenProject(ByVal ProjectName As String, ByVal pIcon As Image) As Object
		' Defaults to MDI mode; the called overload handles the status.
		Return OpenProject(ProjectName, AssemblyLoader.OpenMode.MDI, pIcon)
	End Function

	''' <summary>
	''' Open Project with specific OpenMode and Icon
	''' </summary>
	''' <param name="ProjectName"></param>
	''' <param name="OpenMode"></param>
	''' <returns>Form</returns>
	''' <remarks></remarks>
	Public Shared Overloads Function OpenProject(ByVal ProjectName As String, ByVal OpenMode As AssemblyLoader.OpenMode, ByVal pIcon As Image) As Object

		Try

			SetInternalStatus(String.Format("{0} {1}...", Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afStatusBar_Loading), ProjectName), True, False)

			' Same as OpenProject without an icon, passing no form name and pIcon in the loader's
			' last argument.
			Return AssemblyLoader.EngineInt.OpenObject(ProjectName, MainInstance, Nothing, Nothing, Nothing, OpenMode, Nothing, pIcon)

		Catch ex As Exception
			HandleException(ex)
			Return Nothing
		Finally
			ClearInternalStatus()
		End Try

	End Function

#End Region

#Region "                    OpenWebPage/OpenVelrevanPage                    "

	Public Shared Sub OpenWebPage(ByVal Url As String)
		OpenWebPage(Url, String.Empty)
	End Sub
	''' <summary>
	''' Opens the URL in a new browser tab on every call, unlike OpenVelrevanPage, which can reuse a
	''' matching tab. The status is not cleared in this method; WebPageLoaded clears it once the
	''' page raises DocumentCompleted.
	''' </summary>
	Public Shared Sub OpenWebPage(ByVal Url As String, ByVal StatusTitle As String)

		' IIf picks the status title when one is given and the URL otherwise; the one-argument
		' overload passes an empty title, so the URL is shown.
		SetInternalStatus(String.Format("{0} {1}...", Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afStatusBar_Loading), _
						  IIf(StatusTitle <> String.Empty, StatusTitle, Url)), True, False)

		Dim lWebBrowserForm As New WebBrowserForm

		' Without a host form the browser opens as a top-level window.
		If Not MainInstance Is Nothing Then
			lWebBrowserForm.MdiParent = MainInstance
		End If

		lWebBrowserForm.Show()

		lWebBrowserForm.WebBrowser.Navigate(Url)

		' attach an eventhandler so that the Status Bar can be cleared when the web page completes loading
		AddHandler lWebBrowserForm.cWebBrowser.DocumentCompleted, AddressOf WebPageLoaded
	End Sub

	''' <summary>
	''' Open Velrevan webpage
	''' </summary>
	''' <param name="RelativeUrl">RelativeUrl (name of the webpage)</param>
	''' <param name="QueryString">QueryString (all parameters)</param>
	''' <remarks></remarks>
	Public Shared Sub OpenVelrevanPage(ByVal RelativeUrl As String, ByVal QueryString As String)
		OpenVelrevanPage(RelativeUrl, QueryString, String.Empty, True)
	End Sub
	Public Shared Sub OpenVelrevanPage(ByVal RelativeUrl As String, ByVal QueryString As String, ByVal StatusTitle As String)
		OpenVelrevanPage(RelativeUrl, QueryString, StatusTitle, True)
	End Sub
	''' <summary>
	''' Reuses an open browser tab showing the same page (see Check_If_Exsists) or creates a new
	''' one, then navigates it; the loading caption stays until DocumentCompleted fires.
	''' </summary>
	Public Shared Sub OpenVelrevanPage(ByVal RelativeUrl As String, ByVal QueryString As String, ByVal StatusTitle As String, ByVal pDomainIndependent As Boolean)

		SetInternalStatus(String.Format("{0} {1}...", Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afStatusBar_Loading), _
						  IIf(StatusTitle <> String.Empty, StatusTitle, RelativeUrl)), True, False)

		Dim lWebBrowserForm As WebBrowserForm

		'If Already Open
		lWebBrowserForm = Check_If_Exsists(RelativeUrl, QueryString)
		' When a tab is returned, Check_If_Exsists has already selected it.
		If lWebBrowserForm Is Nothing Then lWebBrowserForm = New WebBrowserForm

		If Not MainInstance Is Nothing Then
			lWebBrowserForm.MdiParent = MainInstance
		End If

		lWebBrowserForm.Show()

		' pDomainIndependent is passed through to the browser control; the two shorter overloads
		' pass True.
		lWebBrowserForm.WebBrowser.NavigateToVelrevanPage(RelativeUrl, QueryString, pDomainIndependent)

		' attach an eventhandler so that the Status Bar can be cleared when the web page completes loading
		AddHandler lWebBrowserForm.cWebBrowser.DocumentCompleted, AddressOf WebPageLoaded

	End Sub

	''' <summary>
	''' Clears only the internal status, so a message set through SetStatus is left in place.
	''' </summary>
	Private Shared Sub WebPageLoaded(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)
		ClearInternalStatus()
	End Sub

	''' <summary>
	''' Returns the open browser form whose URL path equals RelativeUrl, selecting its tab as a side
	''' effect, or Nothing. The path test is an exact, case-sensitive string match against
	''' Uri.AbsolutePath, so RelativeUrl has to be given in that form, for example
	''' "/Pages/List.aspx".
	''' </summary>
	Private Shared Function Check_If_Exsists(ByVal RelativeUrl As String, ByVal QueryString As String) As WebBrowserForm

		Dim lWebBrowserForm As WebBrowserForm = Nothing

		Try
			Dim lMDIChild As Form, lURI As Uri, lPage As DevExpress.XtraTabbedMdi.XtraMdiTabPage

			' The loop does not stop at a match, so when several tabs match, the last one is
			' returned and left selected. A failure, such as a browser whose Url is still Nothing,
			' ends the search and returns what was found so far.
			For Each lPage In MainMDIManager.Pages
				lMDIChild = lPage.MdiChild
				If TypeOf lMDIChild Is WebBrowserForm Then
					lURI = CType(lMDIChild, WebBrowserForm).WebBrowser.Url

					If lURI.AbsolutePath = RelativeUrl Then
						If lURI.AbsolutePath.Contains("TeamDoc.aspx") Then
							' For TeamDoc pages the value of the first query parameter must also
							' match: a URL query "?id=5&x=1" and a QueryString "id=5&y=2" both
							' yield "5", so the tab is reused; the parameter names themselves are
							' not compared.
							If lURI.Query.Split("&"c)(0).Split("="c)(1) = QueryString.Split("&"c)(0).Split("="c)(1) Then
								lWebBrowserForm = CType(lMDIChild, WebBrowserForm)
								MainMDIManager.SelectedPage = MainMDIManager.Pages(lWebBrowserForm)
							End If
						Else
							lWebBrowserForm = CType(lMDIChild, WebBrowserForm)
							MainMDIManager.SelectedPage = MainMDIManager.Pages(lWebBrowserForm)
						End If
					End If
				End If
			Next
		Catch ex As Exception
			'do nothing 
		End Try

		Return lWebBrowserForm

	End Function

#End Region

#Region "                    OpenReportFilters/OpenReport                    "

	''' <summary>
	''' Shows a Common.Mail.Message created without arguments; OpenMailMessage below passes a
	''' message reference and mode to its constructor instead.
	''' </summary>
	Public Shared Sub OpenNewMailMessage()
		Dim lMail As New Common.Mail.Message()
		lMail.Show()
	End Sub

	Public Shared Sub OpenMailMessage(ByVal MessageRef As String, ByVal Mode As Common.Mail.MailMessageModes)
		Dim lMail As New Common.Mail.Message(MessageRef, Mode)
		lMail.Show()
	End Sub

	''' <summary>
	''' 'Obsolete: please use ShowReportLauncher
	''' </summary>
	''' <param name="ReportId"></param>
	''' <param name="Filter"></param>
	''' <remarks></remarks>
	<Obsolete("Please use OpenReportLauncher instead")> _
	Public Overloads Shared Sub ShowReportFilters(ByVal ReportId As String, ByVal Filter As String)
		' Kept for existing callers; forwards to OpenReportLauncher with the filter used as the
		' where clause.
		OpenReportLauncher(ReportId, Filter)
	End Sub

	''' <summary>
	''' 'Shows the Report Launcher
	''' </summary>
	''' <param name="ReportId"></param>
	''' <param name="Filter"></param>
	''' <remarks></remarks>
	Public Overloads Shared Sub OpenReportLauncher(ByVal pReportId As String, ByVal pWhereClause As String)

		' Builds the modal launcher from the report's stored row: title, view name, engine flag
		' and which optional panels the layout supports. When the report id is unknown the user
		' gets a message, the launcher is disposed and nothing else is shown.
		Dim lReportLauncher As New Reports.ReportLauncher()

		lReportLauncher.ReportID = pReportId
		lReportLauncher.FilterString = pWhereClause

		' GetReportInfo returns the first row of the procedure's first result table, or Nothing
		' when that table is empty.
		Dim lrecord As DataRow = GetReportInfo(pReportId)

		If lrecord Is Nothing Then
			XtraMessageBox.Show("Report was not found")
			lReportLauncher.Dispose()
			Exit Sub
		End If

		lReportLauncher.ReportTitle = lrecord("Title").ToString()

		Dim lDoc As New Xml.XmlDocument
		' There is no Catch around this parse, so a malformed RecordSource value propagates to the
		' caller.
		lDoc.LoadXml(lrecord("RecordSource").ToString())
		Dim lViewName As String
		Try
			' Two shapes are accepted: a single afRecordSource element, or an
			' ArrayOfAfReportRecordSource whose first afReportRecordSource supplies the view name.
			' When the first path is absent SelectSingleNode returns Nothing, the InnerText access
			' throws, and the Catch tries the array path.
			lViewName = lDoc.SelectSingleNode("afRecordSource/ViewName").InnerText
		Catch ex As Exception
			lViewName = lDoc.SelectSingleNode("ArrayOfAfReportRecordSource/afReportRecordSource/ViewName").InnerText
		End Try
		lReportLauncher.ViewName = lViewName
		lReportLauncher.IsAR = CType(lrecord("IsAR"), Boolean)

		Dim lLayout As String = lrecord("Layout").ToString()

		' The layout is searched as plain text for the quoted control name, quotes included, so
		' only a control named exactly cReportFooter (case ignored) enables the comments panel;
		' cLeftHeader below works the same way for the header panel.
		If lLayout.IndexOf("""cReportFooter""", StringComparison.OrdinalIgnoreCase) < 0 Then
			lReportLauncher.ShowCommentsPanel = False
		Else
			lReportLauncher.ShowCommentsPanel = True
		End If

		If lLayout.IndexOf("""cLeftHeader""", StringComparison.OrdinalIgnoreCase) < 0 Then
			lReportLauncher.ShowHeaderPanel = False
		Else
			lReportLauncher.ShowHeaderPanel = True
		End If

		' center report on the MainInstance
		Try
			' Centers the launcher over the host: a host at Left 100 with Width 1000 and a
			' 400-wide launcher gives X = 100 + 600 / 2 = 400. The / yields a Double that is
			' converted to Integer for the Point. If the host is Nothing the exception is ignored
			' and the default start position is kept.
			lReportLauncher.Location = New Point(MainInstance.Left + (MainInstance.Width - lReportLauncher.Width) / 2, MainInstance.Top + (MainInstance.Height - lReportLauncher.Height) / 2)
			lReportLauncher.StartPosition = FormStartPosition.Manual
		Catch ex As Exception
			'Do nothing — normal procedure will take over
		End Try

		' Blocks until the dialog closes, with the host as its owner.
		lReportLauncher.ShowDialog(MainInstance)
		' A launcher handed to a preview ("return to this dialog") is shown again when that preview
		' closes, so only a launcher that was not handed on is released here.
		If Not lReportLauncher.ReturnsFromPreview Then lReportLauncher.Dispose()

	End Sub

	''' <summary>
	''' Reads only the RecordSource column of the report list view for this report and returns its
	''' view name, using the same two XML shapes as OpenReportLauncher; returns Nothing when the id
	''' has no row. pReportId is ByRef but is not changed.
	''' </summary>
	Private Shared Function GetReportViewName(ByRef pReportId As String) As String

		Dim lViewCn As New afRecordSource("sviw_WinClient_ReportList")
		lViewCn.SelectColumns.Add("RecordSource")
		lViewCn.SelectColumns.ExcludePrimKey = True
		' Single quotes are doubled, so an id AB'C becomes 'AB''C' inside the where clause.
		lViewCn.WhereClause = "ReportId = '" & Replace(pReportId, "'", "''") & "'"

		Dim lRecordSource As DataTable = afAccessLayer.GetData(lViewCn)

		If lRecordSource.Rows.Count = 0 Then Return Nothing

		Dim lRecordSourceXml As New Xml.XmlDocument()
		lRecordSourceXml.LoadXml(lRecordSource.Rows(0)("RecordSource").ToString())
		Dim lViewName As String
		Try
			lViewName = lRecordSourceXml.SelectSingleNode("afRecordSource/ViewName").InnerText
		Catch ex As Exception
			lViewName = lRecordSourceXml.SelectSingleNode("ArrayOfAfReportRecordSource/afReportRecordSource/ViewName").InnerText
		End Try
		Return lViewName
	End Function

	''' <summary>
	''' Returns the first row of the first table produced by the report info procedure, or Nothing
	''' if that table is empty; OpenReportLauncher reads Title, RecordSource, IsAR and Layout from
	''' it.
	''' </summary>
	Public Shared Function GetReportInfo(ByRef pReportId As String) As DataRow
		Dim lCall As New afProcedureCall("sstp_WinClient_ReportsGetInfo")
		lCall.Parameters.Add("ReportID", pReportId)
		Dim lView As DataTable = afAccessLayer.ExecProcedure(lCall).Tables(0)

		If lView.Rows.Count = 0 Then Return Nothing

		Return lView.Rows(0)
	End Function

	''' <summary>
	''' Shows the report
	''' </summary>
	''' <param name="pReportID"></param>
	''' <param name="pFilterCriteria"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function OpenReport(ByVal pReportID As String, _
								  ByVal pFilterCriteria As String) As Object

		' Shortest entry point: filter only, with no procedure call, header, footer, sorting,
		' parameters or launcher, and shown in a preview rather than printed.
		Return OpenReport(pReportID, pFilterCriteria, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, False)
	End Function

	Public Shared Function OpenReport(ByVal pReportID As String, _
								  ByVal pProcedureCall As afProcedureCall, _
								  ByVal pHeaderText As String) As Object

		' A procedure call supplies the data here, so the filter is Nothing; the main overload
		' below shows how the two sources differ.
		Return OpenReport(pReportID, Nothing, Nothing, pHeaderText, Nothing, pProcedureCall, Nothing, Nothing, Nothing, False)
	End Function

	Public Shared Function OpenReport(ByVal pReportID As String, _
								 ByVal pFilterCriteria As String, _
								 ByVal pFilterName As String, _
								 ByVal pOrderByColumns As afOrderByColumnCollection) As Object

		Return OpenReport(pReportID, pFilterCriteria, pFilterName, Nothing, Nothing, Nothing, pOrderByColumns, Nothing, Nothing, False)
	End Function

	Public Shared Function OpenReport(ByVal pReportID As String, ByVal pFilterCriteria As String, _
		ByVal pFilterName As String, ByVal pHeaderText As String, ByVal pReportFooterText As String, _
		ByVal pProcedureCall As afProcedureCall, ByVal pOrderByColumns As afOrderByColumnCollection, _
		ByVal pafParameters As Dictionary(Of String, Object), _
		ByVal pReportLauncherForm As Form, ByVal pPrintDirect As Boolean) As Object

		' Public route into the Friend overload below, with pHideFilterString False and no
		' DevExpress parameter collection.
		Return OpenReport(pReportID, pFilterCriteria, False, pFilterName, pHeaderText, pReportFooterText, pProcedureCall, pOrderByColumns, pafParameters, pReportLauncherForm, pPrintDirect, Nothing)
	End Function

	''' <summary>
	''' Builds the report with the engine chosen by the stored IsAR flag and either prints it
	''' directly or shows it in an MDI preview, returning the preview form or Nothing. Margins come
	''' from the first row of the report settings view, which is not filtered by report; a null
	''' column keeps the report's own margin.
	''' </summary>
	Friend Shared Function OpenReport(ByVal pReportID As String, ByVal pFilterCriteria As String, ByVal pHideFilterString As Boolean, _
		ByVal pFilterName As String, ByVal pHeaderText As String, ByVal pReportFooterText As String, _
		ByVal pProcedureCall As afProcedureCall, ByVal pOrderByColumns As afOrderByColumnCollection, _
		ByVal pafParameters As Dictionary(Of String, Object), _
		ByVal pReportLauncherForm As Form, Optional ByVal pPrintDirect As Boolean = False, _
		Optional ByVal pParameters As Microsoft.VisualBasic.Collection = Nothing) As Object

		Try
			SetInternalStatus(String.Format("{0} {1}...", Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afStatusBar_Loading), pReportID), True, False)

			Dim lViewCn As New afRecordSource("stbv_WinClient_Reports")
			lViewCn.SelectColumns.Add("Title")
			lViewCn.SelectColumns.Add("IsAR")
			lViewCn.WhereClause = "ReportID = '" & Replace(pReportID, "'", "''") & "'"
			' Rows(0) of an empty result throws, so an unknown report id ends in HandleException
			' and a Nothing result.
			Dim lRow As DataRow = afAccessLayer.GetData(lViewCn).Rows(0)

			If Not CType(lRow("IsAR"), Boolean) Then
				Dim lRpt As Reporting.afReport


				' With a procedure call the report is built from that call, and the filter name,
				' hide flag and sort columns are not applied; they are set only on the
				' filter-based report.
				If pProcedureCall IsNot Nothing Then
					lRpt = New Reporting.afReport(pReportID, pProcedureCall)
				Else
					lRpt = New Reporting.afReport(pReportID, pFilterCriteria)
					lRpt.FilterName = pFilterName
					lRpt.HideFilterString = pHideFilterString
					lRpt.OrderByColumns = pOrderByColumns
				End If

				lRpt.HeaderText = pHeaderText
				lRpt.ReportFooterText = pReportFooterText
				lRpt.afParameters = pafParameters
				lRpt.DevExParameters = pParameters
				' Header, footer and both parameter sets are assigned before LoadLayoutAndData, so
				' they are already on the report when its layout and data load.
				lRpt.LoadLayoutAndData()

				' After loading, supplied DevExpress parameters are merged by name: a name the
				' report already has gets the new value, any other is added. A non-empty
				' collection also turns RequestParameters off so the preview does not prompt for
				' them; an empty one leaves prompting as the report defines it.
				If pParameters IsNot Nothing Then
					If pParameters.Count > 0 Then
						lRpt.RequestParameters = False
					End If

					For Each lParam As DevExpress.XtraReports.Parameters.Parameter In pParameters
						If lRpt.Parameters(lParam.Name) IsNot Nothing Then
							lRpt.Parameters(lParam.Name).Value = lParam.Value
						Else
							lRpt.Parameters.Add(lParam)
						End If
					Next
				End If

				' Direct printing opens the print dialog and returns Nothing; no preview is
				' created and the margin settings below are not applied.
				If pPrintDirect Then
					lRpt.PrintDialog()
					Return Nothing
				End If

				Dim lViewer As New Reports.ReportPreview

				lViewer.MdiParent = MainInstance
				lViewer.ReportLauncherForm = pReportLauncherForm
				' Each preview gets its own PrintingSystem, whose PageSettings receive the
				' margins, paper kind and orientation set below.
				lViewer.PrintControl.PrintingSystem = New PrintingSystem
				lViewer.Text = lRow("Title").ToString

				Dim lViewCnSettings As New afRecordSource("stbv_WinClient_ReportsSettings")
				lViewCnSettings.SelectColumns.Add("MarginLeft")
				lViewCnSettings.SelectColumns.Add("MarginRight")
				lViewCnSettings.SelectColumns.Add("MarginTop")
				lViewCnSettings.SelectColumns.Add("MarginBottom")

				Dim lReportSettingsRow As DataTable = afAccessLayer.GetData(lViewCnSettings)

				If lReportSettingsRow IsNot Nothing AndAlso lReportSettingsRow.Rows.Count > 0 Then

					' Stored margins pass through ConvertUnits into the report's unit: a stored 20
					' becomes 200 for a report in tenths of a millimetre and Round(3.937 * 20) =
					' 79 for any other unit. The value goes to both the printing system and the
					' report, and the bottom and top values also resize BottomMarginBand and
					' TopMarginBand so those bands match the margin.
					If Not IsDBNull(lReportSettingsRow.Rows(0)("MarginBottom")) Then
						lViewer.PrintControl.PrintingSystem.PageSettings.Margins.Bottom = ConvertUnits(CInt(lReportSettingsRow.Rows(0)("MarginBottom")), lRpt.ReportUnit)
						lRpt.Margins.Bottom = ConvertUnits(CInt(lReportSettingsRow.Rows(0)("MarginBottom")), lRpt.ReportUnit)
						For Each lBand In lRpt.Bands
							If TypeOf lBand Is DevExpress.XtraReports.UI.BottomMarginBand Then
								lBand.Height = ConvertUnits(CInt(lReportSettingsRow.Rows(0)("MarginBottom")), lRpt.ReportUnit)
							End If
						Next
					End If
					If Not IsDBNull(lReportSettingsRow.Rows(0)("MarginLeft")) Then
						lViewer.PrintControl.PrintingSystem.PageSettings.Margins.Left = ConvertUnits(CInt(lReportSettingsRow.Rows(0)("MarginLeft")), lRpt.ReportUnit)
						lRpt.Margins.Left = ConvertUnits(CInt(lReportSettingsRow.Rows(0)("MarginLeft")), lRpt.ReportUnit)
					End If
					If Not IsDBNull(lReportSettingsRow.Rows(0)("MarginRight")) Then
						lViewer.PrintControl.PrintingSystem.PageSettings.Margins.Right = ConvertUnits(CInt(lReportSettingsRow.Rows(0)("MarginRight")), lRpt.ReportUnit)
						lRpt.Margins.Right = ConvertUnits(CInt(lReportSettingsRow.Rows(0)("MarginRight")), lRpt.ReportUnit)
					End If
					' Top margin follows the same pattern as the bottom one, including the
					' TopMarginBand height.
					If Not IsDBNull(lReportSettingsRow.Rows(0)("MarginTop")) Then
						lViewer.PrintControl.PrintingSystem.PageSettings.Margins.Top = ConvertUnits(CInt(lReportSettingsRow.Rows(0)("MarginTop")), lRpt.ReportUnit)
						lRpt.Margins.Top = ConvertUnits(CInt(lReportSettingsRow.Rows(0)("MarginTop")), lRpt.ReportUnit)
						For Each lBand In lRpt.Bands
							If TypeOf lBand Is DevExpress.XtraReports.UI.TopMarginBand Then
								lBand.Height = ConvertUnits(CInt(lReportSettingsRow.Rows(0)("MarginTop")), lRpt.ReportUnit)
							End If
						Next
					End If
				Else
					' Without a settings row the report's own margins are copied to the printing
					' system, unless the report takes its margins from the default printer.
					If Not lRpt.DefaultPrinterSettingsUsing.UseMargins Then

						lViewer.PrintControl.PrintingSystem.PageSettings.Margins.Bottom = lRpt.Margins.Bottom
						lViewer.PrintControl.PrintingSystem.PageSettings.Margins.Left = lRpt.Margins.Left
						lViewer.PrintControl.PrintingSystem.PageSettings.Margins.Right = lRpt.Margins.Right
						lViewer.PrintControl.PrintingSystem.PageSettings.Margins.Top = lRpt.Margins.Top

					End If
				End If

				' Paper kind and orientation are copied from the report unless it defers them to
				' the default printer, whether or not a settings row exists.
				If Not lRpt.DefaultPrinterSettingsUsing.UsePaperKind Then
					lViewer.PrintControl.PrintingSystem.PageSettings.PaperKind = lRpt.PaperKind
				End If

				If Not lRpt.DefaultPrinterSettingsUsing.UseLandscape Then
					lViewer.PrintControl.PrintingSystem.PageSettings.Landscape = lRpt.Landscape
				End If

				' The report is bound to the preview's print control before the form is shown; the
				' caller receives the preview form.
				lRpt.OpenReport(lViewer.PrintControl)

				lViewer.Show()

				Return lViewer
			Else
				'If Active Reports...


				Dim lRpt As Reporting.afReportAR

				' ActiveReports path: same construction rules as the DevExpress branch, but
				' pParameters is not used here.
				If pProcedureCall IsNot Nothing Then
					lRpt = New Reporting.afReportAR(pReportID, pProcedureCall)
				Else
					lRpt = New Reporting.afReportAR(pReportID, pFilterCriteria)
					lRpt.FilterName = pFilterName
					lRpt.HideFilterString = pHideFilterString
					lRpt.OrderByColumns = pOrderByColumns
				End If
				lRpt.HeaderText = pHeaderText
				lRpt.ReportFooterText = pReportFooterText
				lRpt.afParameters = pafParameters

				lRpt.LoadLayoutAndData()

				' Run(True) generates the document, which is then printed without a preview being
				' created.
				If pPrintDirect Then
					lRpt.Run(True)
					lRpt.Document.Print(True, True, False)
					Return Nothing
				End If


				' Unlike the DevExpress preview, this one is also given the report id.
				Dim lViewer As New Win.Common.ReportsAR.ReportPreview

				lViewer.MdiParent = MainInstance
				lViewer.ReportLauncherForm = pReportLauncherForm
				lViewer.ReportID = pReportID
				lViewer.Text = lRow("Title").ToString

				Dim lViewCnSettings As New afRecordSource("stbv_WinClient_ReportsSettings")
				lViewCnSettings.SelectColumns.Add("MarginLeft")
				lViewCnSettings.SelectColumns.Add("MarginRight")
				lViewCnSettings.SelectColumns.Add("MarginTop")
				lViewCnSettings.SelectColumns.Add("MarginBottom")

				Dim lReportSettingsRow As DataTable = afAccessLayer.GetData(lViewCnSettings)

				' Margins go to the report's PageSettings in inches: a stored 20 becomes 0.3937 *
				' 20 / 10 = 0.7874. Band heights are not adjusted on this path.
				If lReportSettingsRow IsNot Nothing AndAlso lReportSettingsRow.Rows.Count > 0 Then

					If Not IsDBNull(lReportSettingsRow.Rows(0)("MarginBottom")) Then
						lRpt.PageSettings.Margins.Bottom = ConvertMmToInch(CInt(lReportSettingsRow.Rows(0)("MarginBottom")))
					End If
					If Not IsDBNull(lReportSettingsRow.Rows(0)("MarginLeft")) Then
						lRpt.PageSettings.Margins.Left = ConvertMmToInch(CInt(lReportSettingsRow.Rows(0)("MarginLeft")))
					End If
					If Not IsDBNull(lReportSettingsRow.Rows(0)("MarginRight")) Then
						lRpt.PageSettings.Margins.Right = ConvertMmToInch(CInt(lReportSettingsRow.Rows(0)("MarginRight")))
					End If
					If Not IsDBNull(lReportSettingsRow.Rows(0)("MarginTop")) Then
						lRpt.PageSettings.Margins.Top = ConvertMmToInch(CInt(lReportSettingsRow.Rows(0)("MarginTop")))
					End If
				End If

				' The preview is shown and given the report's Document before Run(True) generates
				' the pages.
				lViewer.Show()

				lViewer.Viewer.Document = lRpt.Document

				lRpt.Run(True)

				Return lViewer
			End If
		Catch ex As Exception
			HandleException(ex)
			Return Nothing
		Finally
			ClearInternalStatus()
		End Try

	End Function

	''' <summary>
	''' Renders a report to pPath in the given format instead of showing it; the shorter overloads
	''' fill missing arguments with Nothing and end in the last overload, which does the work.
	''' </summary>
	Public Shared Function SaveReport(ByVal pReportID As String, _
									  ByVal pFilterCriteria As String, _
									  ByVal pPath As String, _
		ByVal pReportFormat As ReportFormat) As Object

		Return SaveReport(pReportID, pFilterCriteria, Nothing, Nothing, Nothing, Nothing, pPath, pReportFormat, Nothing, Nothing)
	End Function

	Public Shared Function SaveReport(ByVal pReportID As String, _
									  ByVal pFilterCriteria As String, _
									  ByVal pPath As String, _
		  ByVal pReportFormat As ReportFormat, _
		  ByVal pParameters As Microsoft.VisualBasic.Collection, _
		  ByVal pafParameters As Dictionary(Of String, Object)) As Object

		Return SaveReport(pReportID, pFilterCriteria, Nothing, Nothing, Nothing, Nothing, pPath, pReportFormat, pParameters, pafParameters)
	End Function

	Public Shared Function SaveReport(ByVal pReportID As String, ByVal pFilterCriteria As String, _
		ByVal pFilterName As String, ByVal pHeaderText As String, ByVal pReportFooterText As String, _
		ByVal pProcedureCall As afProcedureCall, ByVal pPath As String, _
		ByVal pReportFormat As ReportFormat) As Object

		Return SaveReport(pReportID, pFilterCriteria, pFilterName, pHeaderText, pReportFooterText, pProcedureCall, _
		  pPath, pReportFormat, Nothing, Nothing)
	End Function

	Public Shared Function SaveReport(ByVal pReportID As String, ByVal pFilterCriteria As String, _
		ByVal pFilterName As String, ByVal pHeaderText As String, ByVal pReportFooterText As String, _
		ByVal pProcedureCall As afProcedureCall, ByVal pPath As String, _
		ByVal pReportFormat As ReportFormat, _
		ByVal pParameters As Microsoft.VisualBasic.Collection, _
		ByVal pafParameters As Dictionary(Of String, Object)) As Object

		Return SaveReport(pReportID, pFilterCriteria, pFilterName, pHeaderText, pReportFooterText, pProcedureCall, _
			pPath, pReportFormat, pParameters, pafParameters, False)

	End Function

	''' <summary>
	''' Same construction and margin handling as OpenReport, without printing system, paper,
	''' orientation or sort columns, followed by lRpt.SaveReport. The report object itself is
	''' returned, or Nothing after a handled failure; it is not disposed here, so the caller owns
	''' it.
	''' </summary>
	Public Shared Function SaveReport(ByVal pReportID As String, ByVal pFilterCriteria As String, _
		ByVal pFilterName As String, ByVal pHeaderText As String, ByVal pReportFooterText As String, _
		ByVal pProcedureCall As afProcedureCall, ByVal pPath As String, _
		ByVal pReportFormat As ReportFormat, ByVal pParameters As Microsoft.VisualBasic.Collection, _
		Optional ByVal pafParameters As Dictionary(Of String, Object) = Nothing, Optional ByVal pHideFilterString As Boolean = False) As Object

		Try
			SetInternalStatus(String.Format("{0} {1}...", Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afStatusBar_Loading), pReportID), True, False)

			Dim lViewCn As New afRecordSource("stbv_WinClient_Reports")
			lViewCn.SelectColumns.Add("Title")
			lViewCn.SelectColumns.Add("IsAR")
			lViewCn.WhereClause = "ReportID = '" & Replace(pReportID, "'", "''") & "'"
			Dim lRow As DataRow = afAccessLayer.GetData(lViewCn).Rows(0)

			If Not CType(lRow("IsAR"), Boolean) Then
				Dim lRpt As Reporting.afReport

				If pProcedureCall IsNot Nothing Then
					lRpt = New Reporting.afReport(pReportID, pProcedureCall)
				Else
					lRpt = New Reporting.afReport(pReportID, pFilterCriteria)
					lRpt.FilterName = pFilterName
					lRpt.HideFilterString = pHideFilterString
				End If

				lRpt.HeaderText = pHeaderText
				lRpt.ReportFooterText = pReportFooterText
				lRpt.afParameters = pafParameters
				lRpt.DevExParameters = pParameters
				lRpt.LoadLayoutAndData()

				If pParameters IsNot Nothing Then
					If pParameters.Count > 0 Then
						lRpt.RequestParameters = False
					End If

					For Each lParam As DevExpress.XtraReports.Parameters.Parameter In pParameters
						If lRpt.Parameters(lParam.Name) IsNot Nothing Then
							lRpt.Parameters(lParam.Name).Value = lParam.Value
						Else
							lRpt.Parameters.Add(lParam)
						End If
					Next
				End If

				Dim lViewCnSettings As New afRecordSource("stbv_WinClient_ReportsSettings")
				lViewCnSettings.SelectColumns.Add("MarginLeft")
				lViewCnSettings.SelectColumns.Add("MarginRight")
				lViewCnSettings.SelectColumns.Add("MarginTop")
				lViewCnSettings.SelectColumns.Add("MarginBottom")

				Dim lReportSettingsRow As DataTable = afAccessLayer.GetData(lViewCnSettings)

				' Only the report margins and margin band heights are set here, using the same
				' ConvertUnits rule as OpenReport; with no settings row the layout's margins stay.
				If lReportSettingsRow IsNot Nothing AndAlso lReportSettingsRow.Rows.Count > 0 Then

					If Not IsDBNull(lReportSettingsRow.Rows(0)("MarginBottom")) Then
						lRpt.Margins.Bottom = ConvertUnits(CInt(lReportSettingsRow.Rows(0)("MarginBottom")), lRpt.ReportUnit)
						For Each lBand In lRpt.Bands
							If TypeOf lBand Is DevExpress.XtraReports.UI.BottomMarginBand Then
								lBand.Height = ConvertUnits(CInt(lReportSettingsRow.Rows(0)("MarginBottom")), lRpt.ReportUnit)
							End If
						Next
					End If
					If Not IsDBNull(lReportSettingsRow.Rows(0)("MarginLeft")) Then
						lRpt.Margins.Left = ConvertUnits(CInt(lReportSettingsRow.Rows(0)("MarginLeft")), lRpt.ReportUnit)
					End If
					If Not IsDBNull(lReportSettingsRow.Rows(0)("MarginRight")) Then
						lRpt.Margins.Right = ConvertUnits(CInt(lReportSettingsRow.Rows(0)("MarginRight")), lRpt.ReportUnit)
					End If
					If Not IsDBNull(lReportSettingsRow.Rows(0)("MarginTop")) Then
						lRpt.Margins.Top = ConvertUnits(CInt(lReportSettingsRow.Rows(0)("MarginTop")), lRpt.ReportUnit)
						For Each lBand In lRpt.Bands
							If TypeOf lBand Is DevExpress.XtraReports.UI.TopMarginBand Then
								lBand.Height = ConvertUnits(CInt(lReportSettingsRow.Rows(0)("MarginTop")), lRpt.ReportUnit)
							End If
						Next
					End If
				End If

				' A failure while writing lands in the Catch, and the method then returns Nothing
				' instead of the report.
				lRpt.SaveReport(pPath, pReportFormat)
				Return lRpt
			Else
				Dim lRpt As Reporting.afReportAR
				If pProcedureCall IsNot Nothing Then
					lRpt = New Reporting.afReportAR(pReportID, pProcedureCall)
				Else
					lRpt = New Reporting.afReportAR(pReportID, pFilterCriteria)
					lRpt.FilterName = pFilterName
					lRpt.HideFilterString = pHideFilterString
				End If

				lRpt.HeaderText = pHeaderText
				lRpt.ReportFooterText = pReportFooterText
				lRpt.afParameters = pafParameters
				lRpt.LoadLayoutAndData()

				Dim lViewCnSettings As New afRecordSource("stbv_WinClient_ReportsSettings")
				lViewCnSettings.SelectColumns.Add("MarginLeft")
				lViewCnSettings.SelectColumns.Add("MarginRight")
				lViewCnSettings.SelectColumns.Add("MarginTop")
				lViewCnSettings.SelectColumns.Add("MarginBottom")

				Dim lReportSettingsRow As DataTable = afAccessLayer.GetData(lViewCnSettings)

				' Converted to inches with ConvertMmToInch, as in the ActiveReports preview path.
				If lReportSettingsRow IsNot Nothing AndAlso lReportSettingsRow.Rows.Count > 0 Then

					If Not IsDBNull(lReportSettingsRow.Rows(0)("MarginBottom")) Then
						lRpt.PageSettings.Margins.Bottom = ConvertMmToInch(CInt(lReportSettingsRow.Rows(0)("MarginBottom")))
					End If
					If Not IsDBNull(lReportSettingsRow.Rows(0)("MarginLeft")) Then
						lRpt.PageSettings.Margins.Left = ConvertMmToInch(CInt(lReportSettingsRow.Rows(0)("MarginLeft")))
					End If
					If Not IsDBNull(lReportSettingsRow.Rows(0)("MarginRight")) Then
						lRpt.PageSettings.Margins.Right = ConvertMmToInch(CInt(lReportSettingsRow.Rows(0)("MarginRight")))
					End If
					If Not IsDBNull(lReportSettingsRow.Rows(0)("MarginTop")) Then
						lRpt.PageSettings.Margins.Top = ConvertMmToInch(CInt(lReportSettingsRow.Rows(0)("MarginTop")))
					End If
				End If

				lRpt.SaveReport(pPath, pReportFormat)
				Return lRpt
			End If

		Catch ex As Exception
			HandleException(ex)
			Return Nothing
		Finally
			ClearInternalStatus()
		End Try

	End Function

	''' <summary>
	''' Constructs and disposes one instance of each reporting, preview and chart type so their
	''' assemblies are loaded before the first real report; the flags pick the DevExpress set, the
	''' ActiveReports set or both.
	''' </summary>
	Public Shared Sub LoadReportingRuntime(ByVal pLoadDevExRuntime As Boolean, ByVal pLoadActiveReportsRuntime As Boolean)
		If pLoadDevExRuntime Then
			Using lRep As New Reporting.afReport

			End Using
			Using lRepPrev As New Win.Common.Reports.ReportPreview
			End Using

			Using lChartControl As New DevExpress.XtraCharts.ChartControl

			End Using

			Using lPivotGridControl As New DevExpress.XtraPivotGrid.PivotGridControl

			End Using
		End If

		If pLoadActiveReportsRuntime Then
			Using lRep As New Reporting.afReportAR

			End Using
			Using lRepPrev As New Win.Common.ReportsAR.ReportPreview
			End Using

			Using lAxis As New DataDynamics.ActiveReports.Chart.Axis
			End Using
		End If
	End Sub

	''' <summary>
	''' Converts a stored margin to the report's unit; the arithmetic treats the input as
	''' millimetres, since ×10 gives tenths of a millimetre and ×3.937 gives hundredths of an inch.
	''' For 15: 150, or Round(59.055) = 59.
	''' </summary>
	Private Shared Function ConvertUnits(ByVal pLenght As Integer, ByVal pNeededUnit As DevExpress.XtraReports.UI.ReportUnit) As Integer
		If pNeededUnit = DevExpress.XtraReports.UI.ReportUnit.TenthsOfAMillimeter Then Return pLenght * 10

		Return CInt(Math.Round(gTenthMmToHundredthsInch * pLenght * 10, 0))
	End Function

	''' <summary>
	''' Returns inches for ActiveReports page settings: 25 gives 0.3937 * 25 / 10 = 0.98425.
	''' </summary>
	Private Shared Function ConvertMmToInch(ByVal pTMm As Integer) As Single
		Return CSng(gTenthMmToHundredthsInch * pTMm / 10)
	End Function

#End Region

#Region "                    ChangeDomain                    "

	''' <summary>
	''' Switches the session to Domain when one is given, then fits the open tabs to it. A first
	''' pass closes or reloads tabs per CloseFormsBehaviour and closes report previews. A second
	''' pass closes forms whose project is not listed for the current domain, and finally the host
	''' title is updated.
	''' </summary>
	Public Overloads Shared Sub ChangeDomain(ByVal CloseFormsBehaviour As Global.Braletix.Common.Utils.VelrevanUser.CloseFormsBehaviour, ByVal Domain As String)
		'if domain is specified
		If Domain IsNot Nothing AndAlso Domain <> String.Empty Then
			' With Nothing or an empty Domain the session domain is left as it is, but the tab
			' passes below still run.
			UserSession.User.SetDomain(Domain, CloseFormsBehaviour)
		End If

		'closes forms
		Dim lPages As DevExpress.XtraTabbedMdi.XtraMdiTabPageCollection
		lPages = MainMDIManager.Pages
		Dim lForm As Form = Nothing
		' Iterates backwards so that a tab removed by closing does not shift the indexes still to
		' be visited.
		For i As Integer = lPages.Count - 1 To 0 Step -1
			Try
				'we need this only to change title of the parent form
				lForm = lPages(i).MDIChild.ParentForm
				' lForm, taken from the child's ParentForm just above, ends up as the host form
				' whose title is rewritten after both passes.
				If TypeOf lPages(i).MDIChild Is afForm Then
					' Domain-independent forms are left untouched by this pass.
					If CType(lPages(i).MDIChild, afForm).DomainIndependant Then
						Continue For
					End If
					' Under KeepFormsOpenWithoutReload neither case matches and the tab stays as
					' it is.
					Select Case CloseFormsBehaviour
						Case CloseFormsBehaviour.CloseAllDependentForms
							' A browser tab is closed when it contains an afWebBrowser that is not
							' domain-independent; other afForm tabs are closed outright.
							If TypeOf lPages(i).MDIChild Is WebBrowserForm Then
								For Each lCtrl In lPages(i).MDIChild.Controls
									If TypeOf lCtrl Is afWebBrowser AndAlso Not CType(lCtrl, afWebBrowser).DomainIndependant Then
										lPages(i).MdiChild.Close()
									End If
								Next
							Else
								lPages(i).MdiChild.Close()
							End If
						' Data forms with a data source are flagged with DomainChanged, reloaded
						' and have their record counter refreshed; other forms stay as they are.
						Case CloseFormsBehaviour.KeepFormsOpenAndReloadDataForNewDomain
							If TypeOf lPages(i).MDIChild Is afDataForm AndAlso DirectCast(lPages(i).MdiChild, afDataForm).DataNavigator.DataSource IsNot Nothing Then
								CType(lPages(i).MdiChild, afDataForm).DataNavigator.DataSource.DomainChanged = True
								CType(lPages(i).MdiChild, afDataForm).DataNavigator.DataSource.RefreshDataSource()
								CType(lPages(i).MDIChild, afDataForm).DataNavigator.SetRecordCounter()
							End If
					End Select
				ElseIf TypeOf lPages(i).MDIChild Is Common.Reports.ReportPreview Then
					'close report previews
					Dim lReportPreview As Common.Reports.ReportPreview
					' Report previews reach this branch because they are not afForm instances, and
					' they are closed whichever behaviour is chosen.
					lReportPreview = DirectCast(lPages(i).MDIChild, Common.Reports.ReportPreview)
					lReportPreview.Close(True)
				End If

			Catch ex As Exception
				' A failure on one tab is shown to the user and the loop moves on to the next tab.
				DevExpress.XtraEditors.XtraMessageBox.Show(ex.Message)
			End Try
		Next
		'Close non accessible forms
		lPages = MainMDIManager.Pages
		' ProjectId values for the current domain, fetched once before the second pass.
		Dim lViewCn As New afRecordSource("sviw_WinClient_Navigation_CurrentDomainItems")
		lViewCn.SelectColumns.Add("ProjectId")
		Dim lView As DataTable = afAccessLayer.GetData(lViewCn)
		For i As Integer = lPages.Count - 1 To 0 Step -1
			Try
				lForm = lPages(i).MdiChild.ParentForm
				If TypeOf lPages(i).MDIChild Is afForm AndAlso Not TypeOf lPages(i).MDIChild Is WebBrowserForm Then
					Dim lFrm As afForm
					lFrm = DirectCast(lPages(i).MDIChild, afForm)
					Dim lOK As Boolean
					Dim lProj As String
					lOK = True
					' lOK starts True and is cleared for domain-independent forms and for forms
					' whose project is listed, so dependent forms of unlisted projects are closed.
					' Both sides are lowercased, so "Sales" matches "sales".
					If lFrm.DomainIndependant Then lOK = False
					If lView.Rows.Count > 0 Then
						For j As Integer = 0 To lView.Rows.Count - 1
							lProj = lView.Rows(j)("ProjectId").ToString.ToLower
							If lProj.Equals(lFrm.CR3ProjectName.ToString.ToLower) Then
								lOK = False
								Exit For
							End If
						Next
					End If
					If lOK Then
						lPages(i).MdiChild.Close()
					End If
				End If

			Catch ex As Exception
				DevExpress.XtraEditors.XtraMessageBox.Show(ex.Message)
			End Try
		Next
		Try
			If lForm IsNot Nothing Then
				' Replaces the text after the last '(' with the current domain: "Main (DomA)"
				' becomes "Main (DomB)". lForm is Nothing when there were no tabs, and the title
				' is then left alone.
				lForm.Text = (lForm.Text.Substring(0, lForm.Text.LastIndexOf("(") + 1) & UserSession.User.CurrentDomain & ")")
			End If
		Catch ex As Exception
			DevExpress.XtraEditors.XtraMessageBox.Show(ex.Message)
		End Try

	End Sub

#End Region

#Region "                    HandleException                    "

	''' <summary>
	''' Handles exceptions: handled loggs the error and shows the user a message box
	''' </summary>
	''' <param name="Exception">Any System expception</param>
	''' <remarks></remarks>
	Public Shared Sub HandleException(ByVal Exception As Exception)
		' Logs and shows a message by default.
		HandleException(Exception, True, True)
	End Sub

	''' <summary>
	''' Handles exceptions: handled loggs the error and shows the user a message box
	''' </summary>
	''' <param name="Exception">Any System expception</param>
	''' <param name="WriteToLog">Indicates whether or not the expection is to be loggged</param>
	''' <remarks></remarks>
	Public Shared Sub HandleException(ByVal Exception As Exception, ByVal WriteToLog As Boolean)
		HandleException(Exception, WriteToLog, True)
	End Sub

	''' <summary>
	''' Handles exceptions: handled loggs the error and shows the user a message box
	''' </summary>
	''' <param name="Exception">Any System expception</param>
	''' <param name="WriteToLog">Indicates whether or not the expection is to be loggged</param>
	''' <param name="ShowMessage">Indicates whether or not the user should be presented with an option to log the error</param>
	''' <remarks></remarks>
	Public Shared Sub HandleException(ByVal Exception As Exception, ByVal WriteToLog As Boolean, _
		ByVal ShowMessage As Boolean)

		Dim lExceptionHandler As Utils.ExceptionHandler

		' The handler is whatever the scope currently holds; when it holds none the exception is
		' neither logged nor shown, but the status is still cleared.
		lExceptionHandler = sExceptionHandlerScope.Current

		' delegate the action to the exception handler, if there is one
		If lExceptionHandler IsNot Nothing Then
			lExceptionHandler.HandleApplicationError(Exception, Nothing, WriteToLog, ShowMessage)
		End If

		' ClearStatus rather than ClearInternalStatus, so a failure also ends a caller's SetStatus
		' message, disposes the loading dialog and, when the status bar exists, re-enables
		' internal status updates.
		ClearStatus()

	End Sub

	''' <summary>
	''' Handles exceptions: handled loggs the error and shows the user a message box
	''' </summary>
	''' <param name="Exception">Any System expection</param>
	''' <param name="Source">Source message</param>
	''' <param name="WriteToLog">Indicates whether or not the error is to be loggged</param>
	''' <param name="MessageBoxButtons">The buttons to be shown in the message box</param>
	''' <remarks></remarks>
	Public Shared Function HandleException(ByVal Exception As Exception, ByVal Source As String, _
		ByVal WriteToLog As Boolean, ByVal MessageBoxButtons As MessageBoxButtons) As Object

		' Unlike the Sub overloads this returns the handler's result for the given
		' MessageBoxButtons, or Nothing without a handler, and it does not clear the status.
		Dim lExceptionHandler As Utils.ExceptionHandler

		lExceptionHandler = sExceptionHandlerScope.Current

		' if there is no handler factory the exception cannot be handled
		If lExceptionHandler Is Nothing Then Return Nothing

		Return lExceptionHandler.HandleApplicationError(Exception, Source, WriteToLog, MessageBoxButtons)

	End Function

	''' <summary>
	''' Handles exceptions: handled loggs the error and shows the user a message box
	''' </summary>
	''' <param name="Message">Error message</param>
	''' <param name="Source">Source message</param>
	''' <remarks></remarks>
	Public Shared Sub HandleException(ByVal Message As String, ByVal Source As String)
		HandleException(Message, Source, True)
	End Sub

	''' <summary>
	''' Handles exceptions: handled loggs the error and shows the user a message box
	''' </summary>
	''' <param name="Message">Error message</param>
	''' <param name="Source">Source message</param>
	''' <param name="WriteToLog">Indicates whether or not the error is to be loggged</param>
	''' <remarks></remarks>
	Public Shared Sub HandleException(ByVal Message As String, ByVal Source As String, ByVal WriteToLog As Boolean)
		HandleException(Message, Source, WriteToLog, True)
	End Sub

	''' <summary>
	''' Handles exceptions: handled loggs the error and shows the user a message box
	''' </summary>
	''' <param name="Message">Error message</param>
	''' <param name="Source">Source message</param>
	''' <param name="WriteToLog">Indicates whether or not the error is to be loggged</param>
	''' <param name="ShowMessage">Indicates whether or not the user should be presented with an option to log the error</param>
	''' <remarks></remarks>
	Public Shared Sub HandleException(ByVal Message As String, ByVal Source As String, ByVal WriteToLog As Boolean, _
		ByVal ShowMessage As Boolean)

		Dim lExceptionHandler As Utils.ExceptionHandler

		lExceptionHandler = sExceptionHandlerScope.Current

		' delegate the action to the exception handler, if there is one
		If lExceptionHandler IsNot Nothing Then
			' Same flow as the exception overload, for a plain message and source text.
			lExceptionHandler.HandleApplicationError(Message, Source, WriteToLog, ShowMessage)
		End If

		ClearStatus()
	End Sub

#End Region

#Region "                    SetStatus                    "
	''' <summary>
	''' Shows a caller-chosen status that the internal open and report status calls will not
	''' overwrite or clear until ClearStatus runs (see gInternalProgress). Calls from background
	''' threads return immediately, since the bar and dialog are UI objects.
	''' </summary>
	Public Shared Sub SetStatus(ByVal Text As String, ByVal ShowProgressBar As Boolean, ByVal ShowLoadingDialog As Boolean)
		If Thread.CurrentThread.IsBackground = True Then Return

		If Not (MainBarManager Is Nothing OrElse MainBarManager.Bars("StatusBar") Is Nothing) Then
			gInternalProgress = False
			' The progress indicator is only switched on here; ClearStatus hides it.
			If ShowProgressBar Then
				MainBarManager.Bars("StatusBar").ItemLinks(0).Visible = True
			End If
			MainBarManager.Bars("StatusBar").ItemLinks(1).Caption = Text
			' DoEvents lets the bar repaint before the caller continues its work on this thread.
			Application.DoEvents()
		End If

		If ShowLoadingDialog Then
			' A previous dialog is disposed first, so repeated calls do not stack dialogs from
			' this method.
			If gProgressDialog IsNot Nothing Then
				gProgressDialog.Dispose()
			End If
			gProgressDialog = New ProgressDialog

			gProgressDialog.Show()
			gProgressDialog.Refresh()
			gProgressDialog.BringToFront()
		End If

	End Sub

	''' <summary>
	''' Status used by this class's open, report and save methods; it is ignored while
	''' gInternalProgress is False, which keeps a SetStatus message on screen. Unlike SetStatus,
	''' passing ShowProgressBar False hides the indicator.
	''' </summary>
	Friend Shared Sub SetInternalStatus(ByVal Text As String, ByVal ShowProgressBar As Boolean, ByVal ShowLoadingDialog As Boolean)
		If Thread.CurrentThread.IsBackground = True Then Return

		If gInternalProgress Then

			If Not (MainBarManager Is Nothing OrElse MainBarManager.Bars("StatusBar") Is Nothing) Then
				If ShowProgressBar Then
					MainBarManager.Bars("StatusBar").ItemLinks(0).Visible = True
				Else
					MainBarManager.Bars("StatusBar").ItemLinks(0).Visible = False
				End If
				MainBarManager.Bars("StatusBar").ItemLinks(1).Caption = Text
				' ForceInitialize makes sure the bar's control exists; its private barControl
				' field is then read through reflection and Update is called so the new caption
				' paints at once, before the caller keeps the UI thread busy loading.
				MainBarManager.ForceInitialize()
				Dim lFld As System.Reflection.FieldInfo = MainBarManager.Bars("StatusBar").GetType().GetField("barControl", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)
				Dim lBarControl As DevExpress.XtraBars.Controls.CustomBarControl = CType(lFld.GetValue(MainBarManager.Bars("StatusBar")), DevExpress.XtraBars.Controls.CustomBarControl)
				lBarControl.Update()
			End If

			If ShowLoadingDialog Then
				' The wait cursor set here is reset by ClearInternalStatus.
				If MainInstance IsNot Nothing Then MainInstance.Cursor = Cursors.WaitCursor
				gProgressDialog = New ProgressDialog

				gProgressDialog.Show()
				gProgressDialog.Refresh()
				gProgressDialog.BringToFront()
			End If
		End If
	End Sub

	''' <summary>
	''' Ends a SetStatus message: when the bar exists it re-allows internal status, hides the
	''' indicator and restores the ready caption; the loading dialog is disposed either way.
	''' Background threads return at once.
	''' </summary>
	Public Shared Sub ClearStatus()
		If Thread.CurrentThread.IsBackground = True Then Return

		If Not (MainBarManager Is Nothing OrElse MainBarManager.Bars("StatusBar") Is Nothing) Then
			gInternalProgress = True
			MainBarManager.Bars("StatusBar").ItemLinks(0).Visible = False
			MainBarManager.Bars("StatusBar").ItemLinks(1).Caption = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afStatusBar_Ready)
		End If

		If gProgressDialog IsNot Nothing Then
			gProgressDialog.Dispose()
		End If

	End Sub

	''' <summary>
	''' Counterpart of SetInternalStatus, called from Finally blocks and WebPageLoaded; it changes
	''' nothing while a SetStatus message is active, so caption, cursor and dialog stay until
	''' ClearStatus.
	''' </summary>
	Friend Shared Sub ClearInternalStatus()
		If Thread.CurrentThread.IsBackground = True Then Return

		If gInternalProgress Then
			If Not (MainBarManager Is Nothing OrElse MainBarManager.Bars("StatusBar") Is Nothing) Then
				MainBarManager.Bars("StatusBar").ItemLinks(0).Visible = False
				MainBarManager.Bars("StatusBar").ItemLinks(1).Caption = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afStatusBar_Ready)
			End If

			If MainInstance IsNot Nothing Then MainInstance.Cursor = Cursors.Default

			If gProgressDialog IsNot Nothing Then
				gProgressDialog.Dispose()
			End If
		End If
	End Sub

#End Region

#Region "                    GenerateRedirectPrimKey / SetLocalization                    "

	''' <summary>
	''' The shorter overloads default parameters, tab caption, domain, platform and primary key to
	''' empty and AutoChangeDomain to True; empty strings are not sent to the procedure.
	''' </summary>
	Public Shared Function GenerateRedirectPrimKey(ByVal pLink As String) As String
		Return GenerateRedirectPrimKey(pLink, String.Empty)
	End Function

	Public Shared Function GenerateRedirectPrimKey(ByVal pLink As String, ByVal pParameters As String) As String
		Return GenerateRedirectPrimKey(pLink, pParameters, String.Empty)
	End Function

	Public Shared Function GenerateRedirectPrimKey(ByVal pLink As String, ByVal pParameters As String, ByVal pTabCaption As String) As String
		Dim lDomain As String = String.Empty
		Return GenerateRedirectPrimKey(pLink, pParameters, pTabCaption, lDomain)
	End Function

	Public Shared Function GenerateRedirectPrimKey(ByVal pLink As String, ByVal pParameters As String, ByVal pTabCaption As String, ByRef pDomain As String) As String
		Return GenerateRedirectPrimKey(pLink, pParameters, pTabCaption, pDomain, True)
	End Function

	Public Shared Function GenerateRedirectPrimKey(ByVal pLink As String, ByVal pParameters As String, ByVal pTabCaption As String, ByRef pDomain As String, ByVal pAutoChangeDomain As Boolean) As String
		Return GenerateRedirectPrimKey(pLink, pParameters, pTabCaption, pDomain, pAutoChangeDomain, String.Empty)
	End Function

	Public Shared Function GenerateRedirectPrimKey(ByVal pLink As String, ByVal pParameters As String, ByVal pTabCaption As String, ByRef pDomain As String, ByVal pAutoChangeDomain As Boolean, ByVal pPlatform As String) As String
		Return GenerateRedirectPrimKey(pLink, pParameters, pTabCaption, pDomain, pAutoChangeDomain, pPlatform, String.Empty)
	End Function

	''' <summary>
	''' Saves a redirect link through the stored procedure and returns the first column of its first
	''' result row as a string, or Nothing after a handled failure. Link, Parameters and
	''' AutoChangeDomain are sent on every call; TabCaption, Domain, Platform and PrimKey only when
	''' non-empty. pDomain is ByRef but not assigned here.
	''' </summary>
	Public Shared Function GenerateRedirectPrimKey(ByVal pLink As String, ByVal pParameters As String, ByVal pTabCaption As String, ByRef pDomain As String, ByVal pAutoChangeDomain As Boolean, ByVal pPlatform As String, ByVal pPrimKey As String) As String
		Try
			Dim lCallSpLink As New afProcedureCall("sstp_System_RedirectLinks_Save")
			lCallSpLink.Parameters.Add("Link", pLink, SqlDbType.NVarChar)
			lCallSpLink.Parameters.Add("Parameters", pParameters, SqlDbType.NVarChar)
			' Compared with <>, under which Nothing equals an empty string in Visual Basic, so a
			' Nothing value also leaves the parameter out.
			If pTabCaption <> String.Empty Then lCallSpLink.Parameters.Add("TabCaption", pTabCaption, SqlDbType.NVarChar)
			If pDomain <> String.Empty Then lCallSpLink.Parameters.Add("Domain", pDomain, SqlDbType.NVarChar)
			lCallSpLink.Parameters.Add("AutoChangeDomain", pAutoChangeDomain, SqlDbType.Bit)
			If pPlatform <> String.Empty Then lCallSpLink.Parameters.Add("Platform", pPlatform, SqlDbType.NVarChar)
			If pPrimKey <> String.Empty Then lCallSpLink.Parameters.Add("PrimKey", pPrimKey, SqlDbType.NVarChar)

			Return afAccessLayer.ExecProcedure(lCallSpLink).Tables(0).Rows(0)(0).ToString()

		Catch ex As Exception
			HandleException(ex)
			Return Nothing
		End Try
	End Function

#End Region

#Region "                    SetLocalization                    "

	''' <summary>
	''' Applies the user's UI culture to this thread's CurrentCulture and CurrentUICulture and swaps
	''' in matching localizers; does nothing when the culture is empty or already current. nb-NO and
	''' ru-RU have their own localizer sets; other cultures get the default editor localizer and
	''' keep the existing grid and application localizers.
	''' </summary>
	Public Shared Sub SetLocalization()
		Try
			Dim lUiCulture As String = UserSession.User.UICulture
			If String.IsNullOrEmpty(lUiCulture) OrElse lUiCulture.Equals(Thread.CurrentThread.CurrentUICulture.Name, StringComparison.OrdinalIgnoreCase) Then Return

			Dim lCulture As CultureInfo = CultureInfo.CreateSpecificCulture(lUiCulture)
			Thread.CurrentThread.CurrentCulture = lCulture
			Thread.CurrentThread.CurrentUICulture = lCulture

			' Drops cached data held by the current culture object after the switch.
			Application.CurrentCulture.ClearCachedData()

			' Matched in lower case, so "NB-NO" and "nb-NO" both select the Norwegian set.
			Select Case lUiCulture.ToLower
				Case "nb-no"
					DevExpress.XtraEditors.Controls.Localizer.Active = New Win.Localization.DevEx.XtraEditors.NorwegianLocalizer()
					DevExpress.XtraGrid.Localization.GridLocalizer.Active = New Win.Localization.DevEx.XtraGrid.NorwegianLocalizer()
					Localization.VelrevanLocalizer.Active = New Localization.NorwegianLocalizer
					Global.Braletix.Common.Localization.VelrevanLocalizer.Active = New Global.Braletix.Common.Localization.NorwegianLocalizer
				Case "ru-ru"
					Win.Localization.VelrevanLocalizer.Active = New Win.Localization.RussianLocalizer
					Global.Braletix.Common.Localization.VelrevanLocalizer.Active = New Global.Braletix.Common.Localization.RussianLocalizer()
					DevExpress.XtraEditors.Controls.Localizer.Active = New Win.Localization.DevEx.XtraEditors.RussianLocalizer
					DevExpress.XtraGrid.Localization.GridLocalizer.Active = New Win.Localization.DevEx.XtraGrid.RussianLocalizer
				Case Else
					'Load default editor localization
					DevExpress.XtraEditors.Controls.Localizer.Active = New Localization.DevEx.XtraEditors.VelrevanLocalizer()
			End Select
		Catch ex As Exception
			HandleException(ex)
		End Try
	End Sub

#End Region

#Region "                    VerifyLocalization                    "
	''' <summary>
	''' When the thread's UI culture differs from the user's setting, stores the user's Culture and
	''' UICulture under a per-user registry key; CreateSubKey opens the key or creates it. Failures
	''' are handed to HandleException.
	''' </summary>
	Public Shared Sub VerifyLocalization()
		If Not Thread.CurrentThread.CurrentUICulture.Name.Equals(UserSession.User.UICulture, StringComparison.OrdinalIgnoreCase) Then
			Try
				Using lKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Omega AS\VelrevanR3\ObjectProperties\CR3.Main")
					lKey.SetValue("Culture", UserSession.User.Culture)
					lKey.SetValue("UICulture", UserSession.User.UICulture)
				End Using
			Catch ex As Exception
				HandleException(ex)
			End Try
		End If
	End Sub
#End Region

#Region "                    IsInDesignTime                    "

	''' <summary>
	''' Check whether the current AppDomain is loaded within the Visual Studio Design Tool
	''' </summary>
	''' <remarks></remarks>
	Friend Shared Function IsInDesignTime() As Boolean
		' True when LicenseManager reports design-time use or the process name, compared in upper
		' case, is devenv; otherwise False.
		IsInDesignTime = False
		If LicenseManager.UsageMode = LicenseUsageMode.Designtime OrElse Process.GetCurrentProcess().ProcessName.ToUpper().Equals("DEVENV") Then IsInDesignTime = True
	End Function

#End Region

#Region "                    Constructors                    "

	''' <summary>
	''' Private so the class cannot be instantiated; with NotInheritable it serves only as a holder
	''' of Shared members.
	''' </summary>
	Private Sub New()
		' disable creation of static class
	End Sub

#End Region


	''' <summary>
	''' ChangeDomain takes the CloseFormsBehaviour defined on VelrevanUser, not this nested
	''' enum.
	''' </summary>
	Public Enum CloseFormsBehaviour
		''' <summary>
		''' Members take the default values 0, 1 and 2 in declaration order.
		''' </summary>
		CloseAllDependentForms
		KeepFormsOpenAndReloadDataForNewDomain
		KeepFormsOpenWithoutReload
	End Enum

End Class
