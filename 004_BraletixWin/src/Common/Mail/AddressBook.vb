' Lets the user pick mail recipients from grids on up to four tabs and collects them into To, Cc
' and Bcc lists. The caller passes three NameEmailCollection objects to the constructor, and the
' Load handler copies them into three list boxes. The To, Cc and Bcc buttons and grid
' double-clicks call AddItems, which turns the active grid's selected rows into NameEmail entries
' and appends each one to both the matching collection and its list box. The Delete key removes an
' entry from both again. The caller reads the result back through the three collection properties
' once the dialog closes with OK or Cancel.
Namespace Common.Mail
Public Class AddressBook
    Inherits Braletix.Win.Forms.afDialog

    ''' <summary>
    ''' Backing fields for the three recipient properties. They stay Nothing when the caller passes
    ''' Nothing, until the property getter first reads them.
    ''' </summary>
    Dim gToCollection As NameEmailCollection
    Dim gCcColletion As NameEmailCollection
    Dim gBccCollection As NameEmailCollection
    ''' <summary>
    ''' Data object behind the persons grid. The constructor sets its record source only when the
    ''' underlying view exists, and the filter handlers later change its where clause.
    ''' </summary>
    Dim aviw_CRM_PersonsMailContacts As New Braletix.Win.Data.afDataObject

#Region "gProperties"
    ''' <summary>
    ''' Lazily creates an empty collection on first read, so AddItems and the Load loops never see
    ''' Nothing. The setter stores the given reference as is, so the dialog adds to and removes from
    ''' the caller's own collection object.
    ''' </summary>
    Public Property ToCollection() As NameEmailCollection
        Get
            If gToCollection Is Nothing Then gToCollection = New NameEmailCollection
            Return gToCollection
        End Get
        Set(ByVal Value As NameEmailCollection)
            gToCollection = Value
        End Set
    End Property
    Public Property CcCollection() As NameEmailCollection
        Get
            If gCcColletion Is Nothing Then gCcColletion = New NameEmailCollection
            Return gCcColletion
        End Get
        Set(ByVal Value As NameEmailCollection)
            gCcColletion = Value
        End Set
    End Property
    Public Property BccCollection() As NameEmailCollection
        Get
            If gBccCollection Is Nothing Then gBccCollection = New NameEmailCollection
            Return gBccCollection
        End Get
        Set(ByVal Value As NameEmailCollection)
            gBccCollection = Value
        End Set
    End Property

#End Region ' .....gProperties

#Region "Constructors"

    ''' <summary>
    ''' The collections are assigned before InitializeComponent. This is safe because nothing reads
    ''' them until the Load event.
    ''' </summary>
    Public Sub New(ByVal pToCollection As NameEmailCollection, ByVal pCcCollection As NameEmailCollection, ByVal pBccCollection As NameEmailCollection)
        MyBase.New()
        ToCollection = pToCollection
        CcCollection = pCcCollection
        BccCollection = pBccCollection

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Loads the saved filters first, so that their current row can supply the initial where
        ' clause for the persons view below.
        Me.sviw_Database_MyFilters.RefreshDataSource()


        ' When the persons view is not present in the database, the first tab page is dropped
        ' instead of being bound. The other tabs are looked up by page name, not by index, so they
        ' keep working after the removal.
        If DBObjectExists("aviw_CRM_PersonsMailContacts") Then
            Dim rs As New Braletix.Common.Data.afRecordSource("aviw_CRM_PersonsMailContacts")
            rs.SelectColumns.Add("LastName")
            rs.SelectColumns.Add("FirstName")
            rs.SelectColumns.Add("EMailAddress")
            rs.SelectColumns.Add("PrimKey")
            ' Rows come back sorted ascending by the Internal column, which is not one of the
            ' selected columns.
            rs.OrderByColumns.Add("Internal", Braletix.Common.Data.Utils.eDescAsc.Ascending)
            Dim lStr As String = ""
            ' Any failure reading the current filter row, such as having no saved filters, falls
            ' back to an empty where clause rather than stopping the dialog from opening.
            Try
                lStr = Me.sviw_Database_MyFilters.CurrentRow.Item("FilterCriteria").ToString
            Catch ex As Exception
                lStr = ""
            End Try
            rs.WhereClause = lStr
            ' Caps the persons query at one million rows. The same cap is reapplied whenever a
            ' saved filter is chosen.
            rs.MaxRecords = 1000000
            Me.aviw_CRM_PersonsMailContacts.RecordSource = rs
            Me.aviw_CRM_PersonsMailContacts.RefreshDataSource()

            Me.cPersonsGrid.DataSource = Me.aviw_CRM_PersonsMailContacts
        Else
            Me.cTabControl.TabPages.RemoveAt(0)
        End If

    End Sub

    ''' <summary>
    ''' Probes for a table or view by requesting PrimKey with the filter 1=2, which no row can
    ''' satisfy, so no data is transferred. Any exception, such as a missing object or missing
    ''' PrimKey column, is reported as False.
    ''' </summary>
    Private Function DBObjectExists(ByVal pDBObject As String) As Boolean
        Try
            Dim dt As DataTable
            Dim rs As New Braletix.Common.Data.afRecordSource(pDBObject)
            rs.SelectColumns.Add("PrimKey")
            rs.FilterString = "1=2"
            dt = Braletix.Common.Data.afAccessLayer.GetData(rs)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Called from the Load handler rather than the constructor, so these texts overwrite whatever
    ''' InitializeComponent set. Several grids share the same first name, last name and email
    ''' captions.
    ''' </summary>
    Private Sub Localization()
        ' Uses the same localized label that LoadTDContacts adds as the "%" item, so the combo
        ' initially shows the all-lists choice.
        cTDsWithContactsCmbx.EditValue = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_AllMyContactLists)

        cBccButton.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_Bcc)
        cCcButton.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_Cc)
        cToButton.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_To)

        cCancel.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Cancel)
        cOk.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_OK)

        cPersonsTabPage0.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_PersonsTab)

        cPersonsSelectAll.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_SelectAll)
        LabelControl3.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_FilterFor)
        LabelControl2.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_SavedFilters)
        cPersonsEditFiltersBtn.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_EditFilters)

        colLastName1.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_LastName)
        colFirstName1.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_FirstName)
        colEMailAddress.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_EmailAddress)

        cContactsTabPage1.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_Contacts)

        cContactsSearch.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_ApplyFilter)
        LabelControl1.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_FilterFor)

        colFirstName.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_FirstName)
        colLastName.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_LastName)
        colPCode.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_PostCode)
        colCity.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_City)
        colPhoneMob.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_PhoneMob)
        colEMailAddress1.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_EmailAddress)

        cTDCLTabPage2.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_TDContactLists)
        LabelControl5.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_MyContactLists)
        LabelControl4.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_TDFilter)
        colLastName3.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_LastName)
        colFirstName3.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_FirstName)
        colEMail.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_EmailAddress)
        colMobileNo.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_PhoneMob)

        cGroupsTabPage3.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_Groups)
        colDomain4.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.afChangeDomain_DomainColumnCaption)
        colGroupID.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_GroupID)
        LabelControl6.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_SavedFilters)
        colLastName2.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_LastName)
        colFirstName2.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_FirstName)
        colEmailAddress2.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_EmailAddress)

        colDomain.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.afChangeDomain_DomainColumnCaption)
        colDomain1.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.afChangeDomain_DomainColumnCaption)
        colDomain2.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_DistributionLists)
        colDomainGroup.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_DomainGroup)
        colDomain3.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.afChangeDomain_DomainColumnCaption)

        AfGridColumn1.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_FirstName)
        AfGridColumn2.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_LastName)
        AfGridColumn3.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_EmailAddress)

        Me.Name = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_AddressBook)
        Me.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_SelectContacts)
    End Sub

#End Region ' .....Constructors

#Region "Form Events"

    ''' <summary>
    ''' Order matters here: texts are localized first, then the caller's existing recipients are
    ''' shown, then the contact-list combo is filled.
    ''' </summary>
    Private Sub AddressBook_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Localization()

        Dim lNameEmail As NameEmail
        For Each lNameEmail In ToCollection
            cTo.Items.Add(lNameEmail)
        Next
        For Each lNameEmail In CcCollection
            cCc.Items.Add(lNameEmail)
        Next
        For Each lNameEmail In BccCollection
            cBcc.Items.Add(lNameEmail)
        Next

        ' The persons tab stays visible only for users whose name ends with a fixed domain suffix.
        ' Everyone else sees only the other tabs.
        If Not Braletix.Common.UserSession.User.Username.EndsWith("vendor.example") Then
            cPersonsTabPage0.PageVisible = False
        End If

        LoadTDContacts()
    End Sub

    Private Sub cTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cToButton.Click
        AddItems(RecipientType.MailTo)
    End Sub

    Private Sub cCc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cCcButton.Click
        AddItems(RecipientType.MailCc)
    End Sub

    Private Sub cBcc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cBccButton.Click
        AddItems(RecipientType.MailBcc)
    End Sub

    ''' <summary>
    ''' Works on whichever tab is selected. For example, a row with LastName "Smith", FirstName
    ''' "Ann" becomes the display name "Smith, Ann" with that row's address. Nothing checks for
    ''' duplicates, so adding the same row twice produces two entries.
    ''' </summary>
    Public Sub AddItems(ByVal pRecipient As RecipientType)

        Dim lNameEmailAdress As NameEmail
        ' The selected row handles from the active tab's grid are resolved to data rows by that
        ' grid's view. Group rows have no data row and are skipped.
        Dim lView As DevExpress.XtraGrid.Views.Grid.GridView = GetActiveView()
        ' Row handles are view positions, not table indexes, so each one must be mapped back
        ' through the same view.
        Dim lRows() As Integer = lView.GetSelectedRows
        For Each lrow As Integer In lRows
            Dim drow As System.Data.DataRow = lView.GetDataRow(lrow)
            If drow Is Nothing Then Continue For
            Dim lEmailField As String
            ' The contact-list tab's source names its address column Email, while the other tabs
            ' use EmailAddress.
            If Me.cTabControl.SelectedTabPage.Name = "cTDCLTabPage2" Then
                lEmailField = "Email"
            Else
                lEmailField = "EmailAddress"
            End If
            lNameEmailAdress = New NameEmail(drow.Item("LastName").ToString & ", " & drow.Item("FirstName").ToString, drow.Item(lEmailField).ToString, pRecipient)
            ' Each entry goes into both the collection and the list box. This keeps them in step
            ' for RemoveFromListBox and for the caller.
            Select Case pRecipient
                Case RecipientType.MailTo
                    Me.ToCollection.Add(lNameEmailAdress)
                    Me.cTo.Items.Add(lNameEmailAdress)
                Case RecipientType.MailCc
                    Me.CcCollection.Add(lNameEmailAdress)
                    Me.cCc.Items.Add(lNameEmailAdress)
                Case RecipientType.MailBcc
                    Me.BccCollection.Add(lNameEmailAdress)
                    Me.cBcc.Items.Add(lNameEmailAdress)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' DialogResult is set before Close so that a ShowDialog caller can tell OK from Cancel.
    ''' </summary>
    Private Sub cOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cOk.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cancel only sets the result. Entries added during the session remain in the caller's
    ''' collections.
    ''' </summary>
    Private Sub cCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' The sender is passed on as the list box whose selected entry is deleted. The Cc and Bcc
    ''' handlers below pair their own list with their own collection in the same way.
    ''' </summary>
    Private Sub cTo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cTo.KeyDown
        If e.KeyCode = Keys.Delete Then
            RemoveFromListBox(sender, ToCollection)
        End If

    End Sub

    Private Sub cCc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cCc.KeyDown
        If e.KeyCode = Keys.Delete Then
            RemoveFromListBox(sender, CcCollection)
        End If
    End Sub

    Private Sub cBcc_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cBcc.KeyDown
        If e.KeyCode = Keys.Delete Then
            RemoveFromListBox(sender, BccCollection)
        End If
    End Sub

    ''' <summary>
    ''' Removes the selected item from the backing collection and from the visible list, so both
    ''' keep holding the same entries. The count check means an empty list does nothing.
    ''' </summary>
    Private Sub RemoveFromListBox(ByVal pListBox As DevExpress.XtraEditors.ListBoxControl, ByVal pCollection As NameEmailCollection)
        If pListBox.Items.Count > 0 Then
            pCollection.Remove(pListBox.SelectedItem)
            pListBox.Items.Remove(pListBox.SelectedItem)
        End If
    End Sub

    ''' <summary>
    ''' Maps the selected tab page name to that tab's DataTable. A name matching no case returns
    ''' Nothing.
    ''' </summary>
    Private Function GetActiveDataSource()
        Dim lTabName As String = Me.cTabControl.SelectedTabPage.Name
        Dim dt As DataTable = Nothing
        Select Case lTabName
            Case "cPersonsTabPage0"
                dt = Me.aviw_CRM_PersonsMailContacts.DataSource
            Case "cContactsTabPage1"
                dt = CType(Me.cContactsMembersGrid.DataSource, Braletix.Win.Data.afDataObject).DataSource
            Case "cTDCLTabPage2"
                dt = CType(Me.cTDCLContactsGrid.DataSource, Braletix.Win.Data.afDataObject).DataSource
            Case "cGroupsTabPage3"
                dt = Me.sviw_System_GroupsMembersContacts.DataSource
        End Select
        Return dt
    End Function
    ''' <summary>
    ''' Maps the selected tab page name to the first view of that tab's grid, which AddItems reads
    ''' selections from. A name matching no case returns Nothing.
    ''' </summary>
    Private Function GetActiveView()
        Dim lTabName As String = Me.cTabControl.SelectedTabPage.Name
        Dim gv As DevExpress.XtraGrid.Views.Grid.GridView = Nothing
        Select Case lTabName
            Case "cPersonsTabPage0"
                gv = CType(Me.cPersonsGrid.Views(0), DevExpress.XtraGrid.Views.Grid.GridView)
            Case "cContactsTabPage1"
                gv = CType(Me.cContactsMembersGrid.Views(0), DevExpress.XtraGrid.Views.Grid.GridView)
            Case "cTDCLTabPage2"
                gv = CType(Me.cTDCLContactsGrid.Views(0), DevExpress.XtraGrid.Views.Grid.GridView)
            Case "cGroupsTabPage3"
                gv = CType(Me.cGroupsMembersGrid.Views(0), DevExpress.XtraGrid.Views.Grid.GridView)
        End Select
        Return gv
    End Function


    ''' <summary>
    ''' The filter editor runs modally. The persons data is reloaded afterwards with its current
    ''' record source.
    ''' </summary>
    Private Sub cPersonsEditFiltersBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cPersonsEditFiltersBtn.Click
        Dim lEdit As New EditPersonsFilters
        lEdit.ShowDialog()
        Me.aviw_CRM_PersonsMailContacts.RefreshDataSource()
    End Sub

    ''' <summary>
    ''' Switching saved filters replaces the persons where clause with that filter's FilterCriteria
    ''' text and reloads. Unlike the constructor, this read is not wrapped in a Try.
    ''' </summary>
    Private Sub cPersonsListBox_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cPersonsListBox.SelectedValueChanged
        Me.aviw_CRM_PersonsMailContacts.RecordSource.WhereClause = Me.sviw_Database_MyFilters.CurrentRow.Item("FilterCriteria").ToString
        Me.aviw_CRM_PersonsMailContacts.RecordSource.MaxRecords = 1000000
        Me.aviw_CRM_PersonsMailContacts.RefreshDataSource()
    End Sub

    Private Sub cPersonsGrid_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cPersonsGrid.MouseDoubleClick
        AddItems(RecipientType.MailTo)
    End Sub

    ''' <summary>
    ''' Enter runs a contains-search on SearchColumn, limited to rows whose address is present and
    ''' contains an @. Single quotes are doubled, so typing O'Neil yields LIKE '%O''Neil%'.
    ''' </summary>
    Private Sub cPersonsFilterFor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cPersonsFilterFor.KeyDown
        If e.KeyCode = Keys.Enter Then
            Try
                ' Setting the where clause replaces any saved-filter criteria; the two are not
                ' combined.
                Me.aviw_CRM_PersonsMailContacts.RecordSource.WhereClause = "SearchColumn LIKE '%" & Replace(Convert.ToString(Me.cPersonsFilterFor.EditValue), "'", "''") & "%' AND EmailAddress IS NOT NULL AND EmailAddress like '%@%' "
                Me.aviw_CRM_PersonsMailContacts.RefreshDataSource()
            Catch ex As Exception
                DevExpress.XtraEditors.XtraMessageBox.Show(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Selects every row in the persons grid, so a single To, Cc or Bcc click then adds all of
    ''' them.
    ''' </summary>
    Private Sub cPersonsSelectAll_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles cPersonsSelectAll.LinkClicked
        CType(Me.cPersonsGrid.Views(0), DevExpress.XtraGrid.Views.Grid.GridView).SelectAll()
    End Sub

    ''' <summary>
    ''' Applies the same contains-search and address rules as the persons filter, but to the
    ''' contacts source. Errors are shown in a message box instead of being raised.
    ''' </summary>
    Public Sub cContactsSearch_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles cContactsSearch.LinkClicked
        Try
            Me.stbx_Mail_Contacts.RecordSource.WhereClause = "SearchColumn LIKE '%" & Replace(Convert.ToString(Me.cContactsFilterForTxt.EditValue), "'", "''") & "%' AND EmailAddress IS NOT NULL AND EmailAddress LIKE '%@%'"
            Me.stbx_Mail_Contacts.RefreshDataSource()
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub cContactsFilterForTxt_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cContactsFilterForTxt.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' The link handler ignores its arguments, so passing Nothing for both is enough here.
            cContactsSearch_LinkClicked(Nothing, Nothing)
        End If

    End Sub

    Private Sub cContactsMembersGrid_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cContactsMembersGrid.MouseDoubleClick
        AddItems(RecipientType.MailTo)
    End Sub

    ''' <summary>
    ''' Fills the contact-list combo from the first table returned by the stored procedure. Each row
    ''' supplies Title as the text and PrimKey as the value.
    ''' </summary>
    Private Sub LoadTDContacts()
        Dim lProcCall As New Braletix.Common.Data.afProcedureCall("sstp_Sms_GroupSMS_GetCListsTDs")
        Dim dt As DataTable = Braletix.Common.Data.afAccessLayer.ExecProcedure(lProcCall).Tables(0)

        Dim aLabel As String = Braletix.Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_AllMyContactLists)
        ' The "%" value is a marker that the selection handler below reads as "all lists". It is
        ' always the first item, ahead of the procedure's rows.
        Me.cTDsWithContactsCmbx.Properties.Items.Add(New ListItem(aLabel, "%"))
        Dim dr As DataRow
        For Each dr In dt.Rows
            Me.cTDsWithContactsCmbx.Properties.Items.Add(New ListItem(dr.Item("Title").ToString, dr.Item("PrimKey").ToString))
        Next

    End Sub

    ''' <summary>
    ''' Swallowing every key press means the combo can change only by picking from its list, never
    ''' by typed text.
    ''' </summary>
    Private Sub cTDsWithContactsCmbx_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cTDsWithContactsCmbx.KeyDown
        e.SuppressKeyPress = True
    End Sub


    ''' <summary>
    ''' The "%" marker clears the where clause; any other value filters the contact lists to that
    ''' key. For example, a key of 12 produces TeamDocRef = '12', with any quotes doubled.
    ''' </summary>
    Private Sub cTDsWithContactsCmbx_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cTDsWithContactsCmbx.SelectedIndexChanged
        Dim TDRef As String = Me.cTDsWithContactsCmbx.SelectedItem.GetValue.ToString
        If TDRef = "%" Then
            Me.sviw_TeamDoc_ContactLists.RecordSource.WhereClause = ""
            Me.sviw_TeamDoc_ContactLists.RefreshDataSource()
        Else
            Me.sviw_TeamDoc_ContactLists.RecordSource.WhereClause = "TeamDocRef = '" & TDRef.Replace("'", "''") & "'"
            Me.sviw_TeamDoc_ContactLists.RefreshDataSource()
        End If
    End Sub

    Private Sub cTDCLContactsGrid_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cTDCLContactsGrid.MouseDoubleClick
        AddItems(RecipientType.MailTo)
    End Sub

    ''' <summary>
    ''' Unlike the other grids, this one handles the plain DoubleClick event, but it adds the
    ''' selection as To recipients in the same way.
    ''' </summary>
    Private Sub cGroupsMembersGrid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cGroupsMembersGrid.DoubleClick
        AddItems(RecipientType.MailTo)
    End Sub

#End Region ' .....Form Events

End Class
End Namespace
