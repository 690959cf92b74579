' A dialog that lets the user pick up to three sort columns, each ascending or descending, showing
' field aliases while storing real field names. The constructor loads the alias rows for the data
' source's view. On load, the three slots are prefilled from the source's current order-by
' columns. Clicking OK rebuilds gOrderByColumns from the slots in priority order. The two Find
' functions translate between names and aliases in both directions, using the rows the constructor
' loaded.
Option Strict On
Imports Braletix.Common.Data.Columns
Imports Braletix.Common.Data
Imports Braletix.Common

Namespace Controls.Utils.afDataNavigator
Partial Public Class SetSortOrder
    Inherits Win.Forms.afDialog
    ''' <summary>
    ''' Set once in the constructor and read only on load to prefill the slots from the current sort
    ''' order.
    ''' </summary>
    Private gDataSource As Data.afDataObject
    Private gMaxRecords As Long
    Public Property MaxRecords() As Long
        Get
            Return gMaxRecords
        End Get
        Set(ByVal Value As Long)
             gMaxRecords = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds the result of the dialog and is rebuilt from the three slots on every OK click.
    ''' </summary>
    Friend gOrderByColumns As New afOrderByColumnCollection

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try
            Me.DialogResult = System.Windows.Forms.DialogResult.OK

            If Not gOrderByColumns Is Nothing Then
                ' Clearing first keeps a second OK click from appending to the entries of the
                ' first.
                gOrderByColumns.Clear()
            End If

            ' An empty slot is skipped, so filling only slot 3 gives a one-entry list; Add order
            ' is the sort priority.
            If Not String.IsNullOrEmpty(cSortBy1.Text) Then
                ' Index 0 means Ascending; any other index is taken as Descending, matching the
                ' item labels set on load.
                If cSortBy1AscDesc.SelectedIndex = 0 Then
                    ' The combo shows an alias, so it is mapped back to the field name; text with
                    ' no matching alias row is passed through unchanged.
                    gOrderByColumns.Add(FindNameByAlias(cSortBy1.Text), Braletix.Common.Data.Utils.eDescAsc.Ascending)
                Else
                    gOrderByColumns.Add(FindNameByAlias(cSortBy1.Text), Braletix.Common.Data.Utils.eDescAsc.Descending)
                End If
            End If

            If Not String.IsNullOrEmpty(cSortBy2.Text) Then
                If cSortBy2AscDesc.SelectedIndex = 0 Then
                    gOrderByColumns.Add(FindNameByAlias(cSortBy2.Text), Braletix.Common.Data.Utils.eDescAsc.Ascending)
                Else
                    gOrderByColumns.Add(FindNameByAlias(cSortBy2.Text), Braletix.Common.Data.Utils.eDescAsc.Descending)
                End If
            End If

            If Not String.IsNullOrEmpty(cSortBy3.Text) Then
                If cSortBy3AscDesc.SelectedIndex = 0 Then
                    gOrderByColumns.Add(FindNameByAlias(cSortBy3.Text), Braletix.Common.Data.Utils.eDescAsc.Ascending)
                Else
                    gOrderByColumns.Add(FindNameByAlias(cSortBy3.Text), Braletix.Common.Data.Utils.eDescAsc.Descending)
                End If
            End If

            Me.Close()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub SetSortOrder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Set radio groups to default positions
        Me.cSortBy1AscDesc.SelectedIndex = 0
        ' Slots start Ascending, and prefill below switches a slot to index 1 only for a
        ' descending column.
        Me.cSortBy2AscDesc.SelectedIndex = 0
        Me.cSortBy3AscDesc.SelectedIndex = 0

        ' Apply defaults
        If Not gDataSource Is Nothing Then
            ' Each existing column fills the first empty slot. For example, [A descending, B
            ' ascending] puts A's alias in slot 1 at index 1 and B's alias in slot 2 at index 0. A
            ' fourth or later column matches no branch and is dropped.
            If Not gDataSource.RecordSource.OrderByColumns Is Nothing Then
                For Each ByColumn As afOrderByColumn In gDataSource.RecordSource.OrderByColumns
                    If Not ByColumn Is Nothing Then
                        If String.IsNullOrEmpty(Me.cSortBy1.Text) Then
                            Me.cSortBy1.Text = FindAliasByName(ByColumn.Name)
                            If ByColumn.Direction = Braletix.Common.Data.Utils.eDescAsc.Descending Then
                                Me.cSortBy1AscDesc.SelectedIndex = 1
                            End If
                        ElseIf Not ByColumn Is Nothing AndAlso String.IsNullOrEmpty(Me.cSortBy2.Text) Then
                            Me.cSortBy2.Text = FindAliasByName(ByColumn.Name)
                            If ByColumn.Direction = Braletix.Common.Data.Utils.eDescAsc.Descending Then
                                Me.cSortBy2AscDesc.SelectedIndex = 1
                            End If
                        ElseIf Not ByColumn Is Nothing AndAlso String.IsNullOrEmpty(Me.cSortBy3.Text) Then
                            Me.cSortBy3.Text = FindAliasByName(ByColumn.Name)
                            If ByColumn.Direction = Braletix.Common.Data.Utils.eDescAsc.Descending Then
                                Me.cSortBy3AscDesc.SelectedIndex = 1
                            End If
                        End If
                    End If
                Next
            End If
        End If

        ' Caption, buttons and labels are localized at load time rather than in the designer.
        Me.Text = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afDataNavigator_SetSortOrder_Title)

        OK_Button.Text = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.af_OK)
        Cancel_Button.Text = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.af_Cancel)

        cLblSortBy.Text = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afDataNavigator_SetSortOrder_SortBy)
        cLblThenBy.Text = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afDataNavigator_SetSortOrder_ThenBy)
        cLblThenBy2.Text = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.afDataNavigator_SetSortOrder_ThenBy)

        ' Items 0 and 1 carry the Ascending and Descending labels, the same order the OK handler
        ' reads from SelectedIndex.
        cSortBy1AscDesc.Properties.Items(0).Description = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.af_Ascending)
        cSortBy1AscDesc.Properties.Items(1).Description = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.af_Decending)
        cSortBy2AscDesc.Properties.Items(0).Description = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.af_Ascending)
        cSortBy2AscDesc.Properties.Items(1).Description = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.af_Decending)
        cSortBy3AscDesc.Properties.Items(0).Description = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.af_Ascending)
        cSortBy3AscDesc.Properties.Items(1).Description = Localization.VelrevanLocalizer.Active.GetLocalizedString(Localization.VelrevanString.af_Decending)
    End Sub

    Private Sub cSortBy1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cSortBy1.KeyDown
        ' Delete clears slot 1's lookup value so its text can become empty and be skipped on OK;
        ' in this class the handler is wired only to cSortBy1.
        If e.KeyCode = Keys.Delete Then
            Dim LU As DevExpress.XtraEditors.LookUpEdit = DirectCast(sender, DevExpress.XtraEditors.LookUpEdit)
            LU.EditValue = Nothing
        End If
    End Sub

    Public Sub New(ByVal DataSource As Data.afDataObject)
        Me.InitializeComponent()
        ' Restricts the alias rows to fields of the data source's view. It must run before Load,
        ' because both Find functions read this DataSource.
        sviw_Database_MY_FieldsWithAlias.RecordSource.WhereClause = "DBObjectID='" & DataSource.RecordSource.ViewName & "'"
        sviw_Database_MY_FieldsWithAlias.RefreshDataSource()
        gDataSource = DataSource
    End Sub

    ''' <summary>
    ''' Scans the alias rows linearly and returns the first match, falling back to the name itself
    ''' when the field has no row.
    ''' </summary>
    Private Function FindAliasByName(ByVal Name As String) As String
        For Each R As DataRow In CType(sviw_Database_MY_FieldsWithAlias.DataSource, DataTable).Rows
            If R.Item("FieldName").ToString = Name Then
                Return R.Item("FieldAlias").ToString()
            End If
        Next
        Return Name
    End Function

    ''' <summary>
    ''' The inverse of FindAliasByName. If two fields share an alias, the first row wins, so a name
    ''' to alias to name round trip can return a different field.
    ''' </summary>
    Private Function FindNameByAlias(ByVal AliasName As String) As String
        For Each R As DataRow In CType(sviw_Database_MY_FieldsWithAlias.DataSource, DataTable).Rows
            If R.Item("FieldAlias").ToString = AliasName Then
                Return R.Item("FieldName").ToString()
            End If
        Next
        Return AliasName
    End Function

End Class
End Namespace
