' A dialog lets the user choose one of their domains from a grid, narrow the list by typing in a
' search box, and switch the session to it. The constructor fills the grid and preselects the
' session's current domain. The Load handler then focuses that row, reads the stored close-forms
' choice from the current user's registry and localizes captions. The OK handler passes the chosen
' domain, that choice and the default flag to the session user, and writes the choice back only
' when it changed. Focus changes and search results update gSelectedDomain, which OK reads.
Imports Braletix.Win.Forms
Imports DevExpress.XtraBars
Imports DevExpress.XtraNavBar
Imports Braletix.Common.Utils
Imports Braletix.Common.Data
Imports Braletix.Common
Imports Braletix.Win.Localization
Imports Microsoft.Win32
Imports DevExpress.XtraEditors

Public Class ChangeDomain
    Inherits afDialog

    Private gSelectedDomain As String
    ''' <summary>
    ''' False while Load positions the grid, so that the FocusedRowChanged handler does not
    ''' overwrite the preselected domain during setup.
    ''' </summary>
    Private gInitialLoadingCompleted As Boolean

    ''' <summary>
    ''' Returns the position of the selected item, while the OK handler passes and stores its
    ''' EditValue instead.
    ''' </summary>
    Public ReadOnly Property CloseFormsBehaviour() As Integer
        Get
            Return cCloseFormsBehaviour.SelectedIndex
        End Get
    End Property

    Public Property SelectedDomain() As String
        Get
            Return gSelectedDomain
        End Get
        Set(ByVal value As String)
            gSelectedDomain = value
        End Set
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try
            ' An empty grid, for example after a search that matches nothing, gets the same
            ' message as a missing selection.
            If cDomainsGridView.RowCount > 0 Then
                If String.IsNullOrEmpty(gSelectedDomain) Then
                    XtraMessageBox.Show(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afChangeDomain_NoDomainSelected))
                Else
                    UserSession.User.SetDomain(gSelectedDomain, CType(cCloseFormsBehaviour.EditValue, VelrevanUser.CloseFormsBehaviour), cDefaultDomain.Checked)

                    ' Compares against the value read in Load, so the registry is written only
                    ' when the user changed the option.
                    If gCloseFormsBehaviour <> cCloseFormsBehaviour.EditValue Then
                        Try
                            Dim iCR3Props As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Sample Vendor\VelrevanR3\ObjectProperties\CR3.Main")
                            iCR3Props.SetValue("CloseFormsBehaviour", cCloseFormsBehaviour.EditValue)
                            iCR3Props.Close()
                        Catch ex As Exception
                            CR3.HandleException(ex)
                        End Try
                    End If

                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    Me.Close()
                End If
            Else
                XtraMessageBox.Show(VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afChangeDomain_NoDomainSelected))
            End If
        Catch ex As Exception
            CR3.HandleException(ex)
        End Try
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        Try
            InitializeComponent()

            Dim iRs As New afRecordSource("sviw_System_MyDomains")
            iRs.SelectColumns.Add("Domain")
            ' Aliased to DomainName, the field that Load binds to the second grid column and that
            ' the search filter concatenates.
            iRs.SelectColumns.Add("Name", "DomainName")
            iRs.OrderByColumns.Add("Domain")
            iRs.MaxRecords = -1
            iRs.SelectColumns.ExcludePrimKey = True

            cDomainsGrid.DataSource = afAccessLayer.GetData(iRs)

            ' Load searches the grid rows for this value to focus the matching row.
            SelectedDomain = UserSession.User.CurrentDomain
        Catch ex As Exception
            CR3.HandleException(ex)
        End Try

        ' Add any initialization after the InitializeComponent() call. 

    End Sub

    Private Sub AfGridView1_FocusedRowChanged(ByVal sender As Object, ByVal e As [DevExpress].XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles cDomainsGridView.FocusedRowChanged
        If gInitialLoadingCompleted = True Then
            ' For a handle that has no data row, the row is Nothing and the selection is left as
            ' it was.
            Dim iRow As DataRowView = CType(cDomainsGrid.Views(0).GetRow(e.FocusedRowHandle), DataRowView)
            If iRow IsNot Nothing Then
                Me.SelectedDomain = iRow("Domain")
            End If
        End If
    End Sub

    Private gCloseFormsBehaviour As Integer

    Private Sub SetDomain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim iCount As Integer = cDomainsGrid.Views(0).DataRowCount()
        Dim i As Integer

        gInitialLoadingCompleted = False
        cDomainsGridView.Columns(0).FieldName = "Domain"
        cDomainsGridView.Columns(1).FieldName = "DomainName"

        ' With a single domain it is selected outright, even if it differs from the session's
        ' current domain.
        If iCount = 1 Then
            Dim iRow As DataRowView = CType(Me.cDomainsGrid.Views(0).GetRow(0), DataRowView)
            Me.SelectedDomain = iRow("Domain")
        Else
            ' If no row matches the preselected domain, the grid keeps its default focus, but
            ' SelectedDomain still holds the current domain.
            For i = 0 To iCount - 1
                cDomainsGridView.Columns(0).FieldName = "Domain"

                If CType(Me.cDomainsGrid.Views(0).GetRow(i), DataRowView)("Domain").ToString = Me.SelectedDomain Then
                    Me.cDomainsGridView.FocusedRowHandle = i
                    Exit For
                End If
            Next
        End If

        Try
            Dim iCR3Props As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Sample Vendor\VelrevanR3\ObjectProperties\CR3.Main")
            ' Falls back to 1 when the value has never been stored.
            gCloseFormsBehaviour = iCR3Props.GetValue("CloseFormsBehaviour", 1)
            cCloseFormsBehaviour.EditValue = gCloseFormsBehaviour

            iCR3Props.Close()
        Catch ex As Exception
            CR3.HandleException(ex)
        End Try

        Me.cColDomain.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afChangeDomain_DomainColumnCaption)
        Me.ccolDomainName.Caption = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afChangeDomain_DomainNameColumnCaption)
        Me.Text = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afChangeDomain_Title)
        Me.cCloseFormsBehaviour.Properties.Items(0).Description = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afChangeDomain_CloseAllDomainDepentantForms)
        Me.cCloseFormsBehaviour.Properties.Items(1).Description = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.afChangeDomain_KeepFormsOpenAndReload)

        Me.OK_Button.Text = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_OK)
        Me.Cancel_Button.Text = VelrevanLocalizer.Active.GetLocalizedString(VelrevanString.af_Cancel)

        ' From here on, focus changes update SelectedDomain.
        gInitialLoadingCompleted = True
    End Sub

    Private Sub cDomainsGrid_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cDomainsGrid.Load
        ' Scrolls the row focused in Load into view when the grid first loads.
        Me.cDomainsGridView.MakeRowVisible(Me.cDomainsGridView.FocusedRowHandle, True)
    End Sub

    Private Sub cDomainsGridView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cDomainsGridView.DoubleClick
        ' Confirms only when a double click leaves a valid focused row, using the same checks as
        ' the OK button.
        If cDomainsGridView.IsValidRowHandle(cDomainsGridView.FocusedRowHandle) Then
            Me.OK_Button.PerformClick()
        End If
    End Sub

    Private Sub cSearch_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cSearch.KeyUp
        ' The Down arrow moves focus into the grid so the user can pick a row from the keyboard.
        If e.KeyCode = System.Windows.Forms.Keys.Down Then
            cDomainsGrid.Focus()
        Else
            Dim iSearchText As New System.Text.StringBuilder()
            For Each iChar As Char In Convert.ToString(cSearch.EditValue)
                ' Wildcard characters are wrapped in brackets and quotes are doubled so they match
                ' literally; for example, typing 50% produces LIKE '*50[%]*'.
                Select Case iChar
                    Case "*"c, "%"c, "["c, "]"c
                        iSearchText.Append("[").Append(iChar).Append("]")
                    Case "'"c
                        iSearchText.Append("''")
                    Case Else
                        iSearchText.Append(iChar)
                End Select
            Next
            ' Concatenating both columns lets the text match either the code or the name, and also
            ' text that runs across the two.
            Dim iFilter As String = String.Format("(Domain+DomainName) LIKE '*{0}*'", iSearchText.ToString())
            ' Builds the view on the underlying table, so each keystroke filters the full list
            ' again rather than the previous result.
            Dim iView As DataView = New DataView(cDomainsGridView.DataSource.Table, iFilter, Nothing, DataViewRowState.CurrentRows)
            cDomainsGrid.DataSource = iView

            ' The first match becomes the selection, so OK applies it without a click. With no
            ' match, SelectedDomain keeps its old value, but OK refuses because the grid is empty.
            If cDomainsGridView.RowCount > 0 Then
                cDomainsGridView.FocusedRowHandle = 0
                Dim iRow As DataRowView = CType(cDomainsGrid.Views(0).GetRow(0), DataRowView)
                If iRow IsNot Nothing Then
                    Me.SelectedDomain = iRow("Domain")
                End If
            End If

            ' Returns focus to the search box after the grid is rebound, so the user can keep
            ' typing.
            cSearch.Focus()

        End If
    End Sub

    Private Sub ChangeDomain_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Opens with the search box focused so the user can start filtering right away.
        Me.cSearch.Focus()
    End Sub
End Class
