''' <summary>
''' Shows the permissions stored for one filter and lets the user grant access to groups picked from
''' a grid. The constructor keeps the filter reference and limits the permissions view to it, and
''' Load refreshes that view and the group lookup. Both add buttons and a grid double-click pass an
''' access level to Add, which runs a stored procedure for each selected group and then reloads the
''' permissions.
''' </summary>
Public Class Sharing

  Private gFilterRef As String

  Friend Sub New(ByVal pFilterRef As String)

    '-------- initialize args -----------
    Call MyBase.New()
    '------------------------------------

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    '------------------------------------

    Me.gFilterRef = pFilterRef
    ' Quotes are doubled so a reference such as ab'c becomes 'ab''c' and stays one literal.
    Me.sviw_Database_FiltersPermissions.RecordSource.WhereClause = "FilterRef='" & Replace(gFilterRef, "'", "''") & "'"
    Me.sviw_Database_FiltersPermissions.RefreshDataSource()

  End Sub

  Private Sub Add(ByVal pAccessLevel As String)
    Try

      Dim lIndex As Integer
      Dim lRowView As DataRowView
      Dim lRow As System.Data.DataRow
      Dim lProcedureCall As Global.Braletix.Common.Data.afProcedureCall

      ' With no rows selected the loop is skipped and only the refresh runs.
      For Each lIndex In Me.AfGridView1.GetSelectedRows
        lRowView = Me.cGroups.Views(0).GetRow(lIndex)
        lProcedureCall = New Global.Braletix.Common.Data.afProcedureCall()
        lProcedureCall.ProcedureName = "sstp_Database_FiltersPermissions_AddGroup"
        lProcedureCall.Parameters.Add("FilterRef", gFilterRef)
        ' The group's Primkey column is sent as GroupRef.
        lProcedureCall.Parameters.Add("GroupRef", lRowView.Item("Primkey").ToString)
        lProcedureCall.Parameters.Add("AccessLevel", pAccessLevel)
        Global.Braletix.Common.Data.afAccessLayer.ExecProcedure(lProcedureCall)
      Next

      ' A failing call skips the remaining rows and this refresh, so the exception reaches
      ' CR3.HandleException.
      Me.sviw_Database_FiltersPermissions.RefreshDataSource()

    Catch ex As Exception
      CR3.HandleException(ex)
    End Try
  End Sub


  Private Sub cAddAsUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cAddAsUser.Click
    Add("Editor")
  End Sub


  Private Sub cOK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cDone_Button.Click
    Me.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.Close()
  End Sub


  Private Sub cAddAsManager_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cAddAsManager.Click
    Add("Manager")
  End Sub

  ''' <summary>
  ''' A double-click grants the same Editor level as cAddAsUser.
  ''' </summary>
  Private Sub AfGridView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles AfGridView1.DoubleClick
    Add("Editor")
  End Sub

  Private Sub Sharing_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    Me.sviw_Database_FiltersPermissions.RefreshDataSource()
    Me.sviw_System_GroupsLookup.RefreshDataSource()
  End Sub
End Class
