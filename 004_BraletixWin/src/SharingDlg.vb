' Lets a user share one pivot in a project with user groups. The constructor stores the project
' and pivot names. On load they filter the permissions view, and both that view and the group
' lookup are refreshed. Each add action runs a stored procedure once per selected group row with
' an access level, then refreshes the permissions view.
Imports Braletix.Win.Report
Imports Braletix.Win.Grid
Imports Braletix.Common
Imports DevExpress.Utils.Menu
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices

Imports DevExpress.XtraReports.UI
Imports Braletix.Common.Reporting
Imports Braletix.Win.Data
Imports Braletix.Win.Forms
Imports Braletix.Win.Utils
Imports Braletix.Win.Controls.Utils
Imports Braletix.Common.Data
Imports Braletix.Win.Controls
Imports Braletix.Common.Data.Columns

Public Class SharingDlg
    Inherits Forms.afDialog

    Private gProjectName As String
    Private gPivotName As String

    Friend Sub New(ByVal pProjectName As String, ByVal pPivotName As String)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        gProjectName = pProjectName
        gPivotName = pPivotName
    End Sub

    ''' <summary>
    ''' Row handles come from the AfGridView1 selection but are read through the first view of
    ''' cGroups, and the Primkey column is sent as GroupRef. An exception stops the loop, skips the
    ''' refresh and goes to CR3.HandleException. With nothing selected, no procedure runs but the
    ''' view still refreshes.
    ''' </summary>
    Private Sub Add(ByVal pAccessLevel As String)
        Try
            For Each vRow As Integer In Me.AfGridView1.GetSelectedRows()
                Dim vDataRowView As DataRowView = CType(Me.cGroups.Views(0).GetRow(vRow), DataRowView)
                Dim vPro As New Global.Braletix.Common.Data.afProcedureCall
                vPro.ProcedureName = "sstp_WinClient_PivotsPermissions_AddGroup"
                vPro.Parameters.Add("ProjectName", gProjectName)
                vPro.Parameters.Add("PivotName", gPivotName)
                vPro.Parameters.Add("GroupRef", vDataRowView("Primkey").ToString)
                vPro.Parameters.Add("AccessLevel", pAccessLevel) 'Editor/Manager
                afAccessLayer.ExecProcedure(vPro)
            Next
            Me.sviw_WinClient_PivotsPermissions.RefreshDataSource()
        Catch oEx As Exception
            CR3.HandleException(oEx)
        End Try
    End Sub

    Private Sub cAddAsUser_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cAddAsUser.Click
        Add("Editor")
    End Sub

    ''' <summary>
    ''' Nothing is saved here, because each add has already run its procedure.
    ''' </summary>
    Private Sub cOK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cDone_Button.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cAddAsManager_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cAddAsManager.Click
        Add("Manager")
    End Sub

    ''' <summary>
    ''' A double-click grants Editor access to the selected groups, the same as cAddAsUser.
    ''' </summary>
    Private Sub AfGridView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles AfGridView1.DoubleClick
        Add("Editor")
    End Sub

    Private Sub Sharing_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Single quotes are doubled so they stay inside the SQL literals; a pivot named Q1's
        ' becomes Q1''s.
        Me.sviw_WinClient_PivotsPermissions.RecordSource.WhereClause = "ProjectName='" & Replace(gProjectName, "'", "''") & "' AND PivotName = '" & Replace(gPivotName, "'", "''") & "'"
        Me.sviw_WinClient_PivotsPermissions.RefreshDataSource()
        Me.sviw_System_GroupsLookup.RefreshDataSource()
    End Sub
End Class
