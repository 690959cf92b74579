' A recipient-picking dialog that fills three mail address lists (To, Cc and Bcc) from rows chosen
' in one of four grid tabs. The caller hands in the three collections, and the constructor binds
' the persons grid to its record source. On load, the dialog copies the addresses already in each
' collection into its matching list box. The To, Cc and Bcc buttons, and double-clicks on a grid,
' go through AddItems, which uses GetActiveView to find the grid of the current tab. Each chosen
' address goes both into a collection and into its list box, and the Delete key removes the
' selected address from both, so the two stay in step.
Imports System.Net.Mail

Namespace Common.MailInterface
Public Class AddressBook
    ' ========= REC A PROPERTIES =========
    Dim atbv_CRM_Persons As New Braletix.Win.Data.afDataObject

    ''' <summary>
    ''' Backing field of ToCollection; it stays Nothing until it is set or first read.
    ''' </summary>
    Dim gToCollection As MailAddressCollection

    Public Property ToCollection() As MailAddressCollection
        Get
            ' Created lazily, so reading the property never returns Nothing; a caller that passed
            ' Nothing must read the property back to get the list that was filled.
            If gToCollection Is Nothing Then gToCollection = New MailAddressCollection
            Return gToCollection
        End Get
        Set(ByVal value As MailAddressCollection)
            gToCollection = value
        End Set
    End Property

    Dim gCcColletion As MailAddressCollection
    Public Property CcCollection() As MailAddressCollection
        Get
            If gCcColletion Is Nothing Then gCcColletion = New MailAddressCollection
            Return gCcColletion
        End Get
        Set(ByVal value As MailAddressCollection)
            gCcColletion = value
        End Set
    End Property

    Dim gBccCollection As MailAddressCollection
    Public Property BccCollection() As MailAddressCollection
        Get
            If gBccCollection Is Nothing Then gBccCollection = New MailAddressCollection
            Return gBccCollection
        End Get
        Set(ByVal value As MailAddressCollection)
            gBccCollection = value
        End Set
    End Property

    ' ========= REC B PUBLIC METHODS =========

    Public Sub New(ByVal pToCollection As MailAddressCollection, ByVal pCcCollection As MailAddressCollection, ByVal pBccCollection As MailAddressCollection)
        ' The three collections are stored as references, so every later Add and Remove acts on
        ' the caller's own objects. Pressing Cancel does not undo changes already made to them.
        gToCollection = pToCollection
        gCcColletion = pCcCollection
        gBccCollection = pBccCollection
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The saved filters must be loaded before the persons record source is built, because
        ' their current row supplies its where clause.
        sviw_Database_MyFilters.RefreshDataSource()

        ' If the persons object cannot be queried, the grid is never bound and the first tab page
        ' is removed from the tab control.
        If DBObjectExists("atbv_CRM_Persons") Then
            Dim lRecordSource As New Braletix.Common.Data.afRecordSource("atbv_CRM_Persons")
            lRecordSource.SelectColumns.Add("LastName")
            lRecordSource.SelectColumns.Add("FirstName")
            lRecordSource.SelectColumns.Add("EMailAddress")
            lRecordSource.SelectColumns.Add("PrimKey")
            ' Sorting by LastName and then FirstName keeps people with the same surname grouped in
            ' first-name order.
            lRecordSource.OrderByColumns.Add("LastName", Braletix.Common.Data.Utils.eDescAsc.Asc)
            lRecordSource.OrderByColumns.Add("FirstName", Braletix.Common.Data.Utils.eDescAsc.Asc)
            Try
                ' If there is no current saved-filter row, this lookup throws and the exception is
                ' swallowed, so no saved filter is applied here.
                lRecordSource.WhereClause = sviw_Database_MyFilters.CurrentRow("FilterCriteria").ToString()
            Catch ex As Exception

            End Try
            lRecordSource.MaxRecords = 1000000
            atbv_CRM_Persons.RecordSource = lRecordSource
            atbv_CRM_Persons.RefreshDataSource()
            cPersonsGrid.DataSource = atbv_CRM_Persons
        Else
            cTabControl.TabPages.RemoveAt(0)
        End If

    End Sub


    ''' <summary>
    ''' Probes for a database object by running a query that selects only PrimKey under the filter
    ''' "1=2", which matches no rows. Any failure of that query, for whatever reason, counts as the
    ''' object being absent.
    ''' </summary>
    Private Function DBObjectExists(ByVal pDBObject As String) As Boolean

        Try
            Dim lRecordSource As New Braletix.Common.Data.afRecordSource(pDBObject)

            lRecordSource.SelectColumns.Add("PrimKey")

            ' --- Do not load any data
            lRecordSource.FilterString = "1=2"

            Dim lDataTable As DataTable
            lDataTable = Braletix.Common.Data.afAccessLayer.GetData(lRecordSource)

            Return True
        Catch ex As Exception
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Sets the caption of every label, button, tab page and grid column from the active localizer.
    ''' Several columns on different tabs share one string, for example the last-name caption.
    ''' </summary>
    Private Sub Localization()
        Me.cTDsWithContactsCmbx.EditValue = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_AllMyContactLists)
        Me.cBccButton.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_Bcc)
        Me.cCcButton.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_Cc)
        Me.cToButton.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_To)
        Me.cCancel.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Cancel)
        Me.cOk.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_OK)
        Me.cPersonsTabPage0.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_PersonsTab)
        Me.cPersonsSelectAll.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_SelectAll)
        Me.LabelControl3.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_FilterFor)
        Me.LabelControl2.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_SavedFilters)
        Me.cPersonsEditFiltersBtn.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_EditFilters)
        Me.colLastName1.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_LastName)
        Me.colFirstName1.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_FirstName)
        Me.colEMailAddress.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_EmailAddress)

        Me.cContactsTabPage1.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_Contacts)
        Me.cContactsSearch.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_ApplyFilter)
        Me.LabelControl1.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_FilterFor)
        Me.colFirstName.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_FirstName)
        Me.colLastName.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_LastName)
        Me.colPCode.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_PostCode)
        Me.colCity.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_City)
        Me.colPhoneMob.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_PhoneMob)
        Me.colEMailAddress1.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_EmailAddress)

        Me.cTDCLTabPage2.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_TDContactLists)
        Me.LabelControl5.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_MyContactLists)
        Me.LabelControl4.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_TDFilter)
        Me.colLastName3.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_LastName)
        Me.colFirstName3.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_FirstName)
        Me.colEMail.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_EmailAddress)
        Me.colMobileNo.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_PhoneMob)

        Me.cGroupsTabPage3.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_Groups)
        Me.colDomain4.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.afChangeDomain_DomainColumnCaption)
        Me.colGroupID.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_GroupID)
        Me.LabelControl6.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_SavedFilters)
        Me.colLastName2.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_LastName)
        Me.colFirstName2.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_FirstName)
        Me.colEmailAddress2.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_EmailAddress)

        Me.colDomain.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.afChangeDomain_DomainColumnCaption)
        Me.colDomain1.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.afChangeDomain_DomainColumnCaption)
        Me.colDomain2.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_DistributionLists)
        Me.colDomainGroup.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_DomainGroup)
        Me.colDomain3.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.afChangeDomain_DomainColumnCaption)
        Me.AfGridColumn1.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_FirstName)
        Me.AfGridColumn2.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_LastName)
        Me.AfGridColumn3.Caption = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_EmailAddress)

        Me.Name = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_AddressBook)
        Me.Text = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_SelectContacts)
    End Sub

    ' ========= REC C PRIVATE METHODS =========
    Private Sub AddressBook_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Localization()

        ' Shows the recipients that were passed in, so the dialog opens with the current To, Cc
        ' and Bcc lists already filled in.
        For Each lToCollection As MailAddress In ToCollection

            cTo.Items.Add(lToCollection)
        Next

        For Each lCcCollection As MailAddress In CcCollection
            cCc.Items.Add(lCcCollection)
        Next

        For Each lBccCollection As MailAddress In BccCollection
            cBcc.Items.Add(lBccCollection)
        Next

        ' The persons tab is shown only to users whose username ends with the fixed domain suffix
        ' tested here; all other users have it hidden.
        If Not Braletix.Common.UserSession.User.Username.EndsWith("corp.example") Then
            cPersonsTabPage0.PageVisible = False
        End If

        ' Fills the contact-list combo box, whose first entry is the "%" item that selects all
        ' lists.
        Me.LoadTDContacts()
    End Sub

    Private Sub cTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cToButton.Click
        AddItems("To")
    End Sub

    Private Sub cCc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cCcButton.Click
        AddItems("Cc")
    End Sub

    Private Sub cBcc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cBccButton.Click
        AddItems("Bcc")
    End Sub


    ''' <summary>
    ''' Adds each selected row of the active grid to the list named by pRecipient, which must be
    ''' exactly "To", "Cc" or "Bcc"; any other value builds the addresses but adds none. No
    ''' duplicate check is made, so a row added twice appears twice.
    ''' </summary>
    Public Sub AddItems(ByVal pRecipient As String)
        Dim lSelectedRowNumbers() As Integer
        Dim lLoopCounter As Integer
        Dim lDataRow As DataRow
        Dim lEmailAddressColumnName As String
        Dim lMailAddress As MailAddress

        ' These are row handles from the active tab's grid view, resolved to data rows by that
        ' view. Group rows have no data row and are skipped.
        Dim lGridView As DevExpress.XtraGrid.Views.Grid.GridView = GetActiveView()
        lSelectedRowNumbers = lGridView.GetSelectedRows

        For Each lLoopCounter In lSelectedRowNumbers
            lDataRow = lGridView.GetDataRow(lLoopCounter)
            If lDataRow Is Nothing Then Continue For
            ' The contact-list tab stores its address in a column named Email, while the other
            ' tabs use EmailAddress; the check relies on the tab page's Name matching this
            ' literal.
            If Me.cTabControl.SelectedTabPage.Name = "cTDCLTabPage2" Then
                lEmailAddressColumnName = "Email"
            Else
                lEmailAddressColumnName = "EmailAddress"
            End If
            ' A row with an empty or malformed address, which MailAddress refuses, is skipped and
            ' the other rows are added. The display name is built as "LastName, FirstName".
            Try
                ' For example, a row with LastName "Berg" and FirstName "Ana" gets the display
                ' name "Berg, Ana".
                lMailAddress = New MailAddress(lDataRow(lEmailAddressColumnName).ToString, lDataRow("LastName").ToString & ", " & lDataRow("FirstName").ToString)
            Catch ex As Exception
                Continue For
            End Try

            Select Case pRecipient
                Case "To"
                    ToCollection.Add(lMailAddress)
                    cTo.Items.Add(lMailAddress)
                Case "Cc"
                    CcCollection.Add(lMailAddress)
                    cCc.Items.Add(lMailAddress)
                Case "Bcc"
                    BccCollection.Add(lMailAddress)
                    cBcc.Items.Add(lMailAddress)
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Sets DialogResult before closing so the caller can tell OK from Cancel; the collections
    ''' themselves already hold every change.
    ''' </summary>
    Private Sub cOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cOk.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cTo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cTo.KeyDown
        ' Only the Delete key removes an entry; every other key is passed through unchanged.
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
    ''' Removes the selected address from the collection first and then from the list. The same
    ''' MailAddress instance was added to both, so each removal finds its match. Nothing happens
    ''' when the list is empty.
    ''' </summary>
    Private Sub RemoveFromListBox(ByVal pListBox As DevExpress.XtraEditors.ListBoxControl, ByVal pCollection As MailAddressCollection)
        If pListBox.Items.Count > 0 Then
            pCollection.Remove(pListBox.SelectedItem)
            pListBox.Items.Remove(pListBox.SelectedItem)
        End If
    End Sub

    ''' <summary>
    ''' Maps the selected tab page's Name to the DataTable behind that tab's grid; a name that
    ''' matches no case returns Nothing.
    ''' </summary>
    Private Function GetActiveDataSource()
        Dim lDataTable As DataTable = Nothing

        Select Case Me.cTabControl.SelectedTabPage.Name
            Case Is = "cPersonsTabPage0"
                lDataTable = atbv_CRM_Persons.DataSource
            Case Is = "cContactsTabPage1"
                lDataTable = CType(cContactsMembersGrid.DataSource, Braletix.Win.Data.afDataObject).DataSource()
            Case Is = "cTDCLTabPage2"
                lDataTable = CType(cTDCLContactsGrid.DataSource, Braletix.Win.Data.afDataObject).DataSource()
            Case Is = "cGroupsTabPage3"
                lDataTable = sviw_System_GroupsMembersContacts.DataSource()
        End Select

        Return (lDataTable)
    End Function

    ''' <summary>
    ''' Returns the first view of the grid on the selected tab. AddItems depends on it, and a tab
    ''' name that matches no case gives Nothing, so AddItems would then fail.
    ''' </summary>
    Private Function GetActiveView()
        Dim lGridView As DevExpress.XtraGrid.Views.Grid.GridView = Nothing

        Select Case Me.cTabControl.SelectedTabPage.Name
            Case Is = "cPersonsTabPage0"
                lGridView = cPersonsGrid.Views.Item(0)
            Case Is = "cContactsTabPage1"
                lGridView = cContactsMembersGrid.Views.Item(0)
            Case Is = "cTDCLTabPage2"
                lGridView = cTDCLContactsGrid.Views.Item(0)
            Case Is = "cGroupsTabPage3"
                lGridView = cGroupsMembersGrid.Views.Item(0)
        End Select

        Return (lGridView)
    End Function

    Private Sub cPersonsEditFiltersBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cPersonsEditFiltersBtn.Click
        ' The filter editor is modal, and the persons data is refreshed once it closes so that any
        ' edited filters take effect.
        Dim lEditPersonsFilters As New EditPersonsFilters
        lEditPersonsFilters.ShowDialog()
        atbv_CRM_Persons.RefreshDataSource()
    End Sub

    Private Sub cPersonsListBox_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cPersonsListBox.SelectedValueChanged
        ' Choosing a saved filter replaces the where clause with that filter's criteria. This also
        ' discards any search typed in the filter box.
        atbv_CRM_Persons.RecordSource.WhereClause = sviw_Database_MyFilters.CurrentRow("FilterCriteria").ToString()
        atbv_CRM_Persons.RecordSource.MaxRecords = 1000000
        atbv_CRM_Persons.RefreshDataSource()
    End Sub

    Private Sub cPersonsGrid_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cPersonsGrid.MouseDoubleClick
        AddItems("To")
    End Sub

    Private Sub cPersonsFilterFor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cPersonsFilterFor.KeyDown
        If e.KeyCode = Keys.Enter Then
            Try
                ' Single quotes in the search text are doubled, so "O'Brien" becomes SearchColumn
                ' LIKE '%O''Brien%'. Only rows whose EmailAddress contains "@" are kept, and the
                ' search replaces any saved filter.
                atbv_CRM_Persons.RecordSource.WhereClause = "SearchColumn LIKE '%" & Convert.ToString(Me.cPersonsFilterFor.EditValue).Replace("'", "''") & "%' AND EmailAddress IS NOT NULL AND EmailAddress like '%@%' "
                atbv_CRM_Persons.RefreshDataSource()
            Catch ex As Exception
                ' Query errors, such as a rejected where clause, are shown to the user rather than
                ' thrown.
                DevExpress.XtraEditors.XtraMessageBox.Show(ex.Message)
            End Try
        End If
    End Sub

    Private Sub cPersonsSelectAll_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles cPersonsSelectAll.LinkClicked
        ' Selects every row in the persons view so one button press can add the whole filtered
        ' list.
        CType(cPersonsGrid.Views(0), DevExpress.XtraGrid.Views.Grid.GridView).SelectAll()
    End Sub


    ''' <summary>
    ''' Public, and it ignores its arguments, so the Enter key handler below can call it with
    ''' Nothing. It applies the same search pattern and "@" rule as the persons search, but to the
    ''' contacts data.
    ''' </summary>
    Public Sub cContactsSearch_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles cContactsSearch.LinkClicked
        Try
            stbx_Mail_Contacts.RecordSource.WhereClause = "SearchColumn LIKE '%" & Convert.ToString(Me.cContactsFilterForTxt.EditValue).Replace("'", "''") & "%' AND EmailAddress IS NOT NULL AND EmailAddress LIKE '%@%'"
            stbx_Mail_Contacts.RefreshDataSource()
        Catch ex As Exception
            DevExpress.XtraEditors.XtraMessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub cContactsFilterForTxt_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cContactsFilterForTxt.KeyDown
        If e.KeyCode = Keys.Enter Then cContactsSearch_LinkClicked(Nothing, Nothing)
    End Sub


    Private Sub cContactsMembersGrid_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cContactsMembersGrid.MouseDoubleClick
        AddItems("To")
    End Sub

    Private Sub LoadTDContacts()
        Dim lProcedureCall As New Braletix.Common.Data.afProcedureCall("sstp_Sms_GroupSMS_GetCListsTDs")
        Dim lDataTable As DataTable
        ' Only the first result table of the procedure is used; each of its rows must provide
        ' Title and PrimKey.
        lDataTable = Braletix.Common.Data.afAccessLayer.ExecProcedure(lProcedureCall).Tables(0)

        'Add All my Contact Lists
        Dim lAllMyContactLists As String = Win.Localization.VelrevanLocalizer.Active.GetLocalizedString(Win.Localization.VelrevanString.af_Mail_AllMyContactLists)
        ' The "%" value marks the all-lists entry; cTDsWithContactsCmbx_SelectedIndexChanged tests
        ' for it before treating a value as a key.
        Me.cTDsWithContactsCmbx.Properties.Items.Add(New ListItem(lAllMyContactLists, "%"))

        For Each lLoopRow As DataRow In lDataTable.Rows
            ' The Title is what the user sees, and the PrimKey is the value later used to filter
            ' by TeamDocRef.
            Me.cTDsWithContactsCmbx.Properties.Items.Add(New ListItem(lLoopRow("Title").ToString(), lLoopRow("PrimKey").ToString()))
        Next
    End Sub

    Private Sub cTDsWithContactsCmbx_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cTDsWithContactsCmbx.KeyDown
        ' Suppressing every key press stops typing in the combo box, so its value can only come
        ' from the items added by LoadTDContacts.
        e.SuppressKeyPress = True
    End Sub

    Private Sub cTDsWithContactsCmbx_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cTDsWithContactsCmbx.SelectedIndexChanged
        ' Assumes an item is selected whenever the index changes.
        Dim lSelectedId As String = Me.cTDsWithContactsCmbx.SelectedItem.GetValue.ToString
        If lSelectedId = "%" Then
            sviw_TeamDoc_ContactLists.RecordSource.WhereClause = ""
            sviw_TeamDoc_ContactLists.RefreshDataSource()
        Else
            ' Any other value limits the lists to that TeamDocRef, with single quotes doubled so
            ' the key stays a single literal.
            sviw_TeamDoc_ContactLists.RecordSource.WhereClause = "TeamDocRef = '" & lSelectedId.Replace("'", "''") & "'"
            sviw_TeamDoc_ContactLists.RefreshDataSource()
        End If
    End Sub

    Private Sub cTDCLContactsGrid_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cTDCLContactsGrid.MouseDoubleClick
        AddItems("To")
    End Sub

    Private Sub cGroupsMembersGrid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cGroupsMembersGrid.DoubleClick
        ' Here the grid's DoubleClick event is used instead of MouseDoubleClick, but the result is
        ' the same as for the other grids: the selected rows are added to To.
        AddItems("To")
    End Sub
End Class
End Namespace
