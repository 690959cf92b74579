Imports Braletix.Common.Data
Imports Braletix.Win
Imports DevExpress.XtraBars

''' <summary>
''' The example's main window and the library's host shell: it registers itself with CR3 as the
''' main window (MDI parent, tabbed MDI manager, bar manager), sets the user's language, opens the
''' persons and offers the library's other jobs in its menu.
''' </summary>
Public Class MainForm
    Inherits Braletix.Win.Forms.afForm

    Private ReadOnly gMdiManager As New DevExpress.XtraTabbedMdi.XtraTabbedMdiManager()

    Public Sub New()
        ' CR3.ChangeDomain puts the new domain between the title's last parentheses.
        Text = "Braletix example (" & Braletix.Common.UserSession.User.CurrentDomain & ")"
        IsMdiContainer = True
        ClientSize = New Size(1000, 700)
        gMdiManager.MdiParent = Me
        CR3.MainInstance = Me
        CR3.MainMDIManager = gMdiManager
        CR3.MainBarManager = BarManager
        ' CR3's status bar: the progress at link 0, the text at link 1.
        Dim lStatusBar As New Bar(BarManager, "StatusBar") With {.DockStyle = BarDockStyle.Bottom}
        BarManager.StatusBar = lStatusBar
        lStatusBar.AddItem(New BarEditItem(BarManager, New DevExpress.XtraEditors.Repository.RepositoryItemMarqueeProgressBar()) With {.Width = 150})
        lStatusBar.AddItem(New BarStaticItem() With {.AutoSize = BarStaticItemSize.Spring})
        CR3.SetLocalization()

        AddItem(MainBar, "Persons", Sub() CR3.OpenForm(CR3ProjectName, "PersonsForm", AssemblyLoader.OpenMode.MDI))
        AddItem(MainBar, "New mail", Sub() CR3.OpenNewMailMessage())
        Dim lReports As New BarSubItem(BarManager, "Reports")
        MainBar.AddItem(lReports)
        Dim lReportList As New afRecordSource("stbv_WinClient_Reports")
        lReportList.SelectColumns.Add("ReportID")
        lReportList.SelectColumns.Add("Title")
        lReportList.OrderByColumns.Add("Title")
        For Each lReport As DataRow In afAccessLayer.GetData(lReportList).Rows
            Dim lReportID = lReport("ReportID").ToString()
            AddItem(lReports, lReport("Title").ToString(), Sub() CR3.OpenReportLauncher(lReportID, Nothing))
        Next
        ' The dialog sets the user's domain; CR3 then closes or reloads the open forms as chosen.
        AddItem(MainBar, "Change domain", Sub()
                                              Dim lDialog As New ChangeDomain()
                                              If lDialog.ShowDialog(Me) = DialogResult.OK Then CR3.ChangeDomain(lDialog.CloseFormsBehaviour, Nothing)
                                          End Sub)
        AddItem(MainBar, "Change password", Sub() Call New ChangePassword().ShowDialog(Me))
        AddItem(MainBar, "Loaded assemblies", Sub() Call New LoadedAssemblies().Show())
    End Sub

    Private Sub AddItem(ByVal pMenu As Object, ByVal pCaption As String, ByVal pAction As Action)
        Dim lItem As New BarButtonItem(BarManager, pCaption)
        AddHandler lItem.ItemClick, Sub(sender, e) pAction()
        pMenu.AddItem(lItem)
    End Sub

    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        CR3.OpenForm(CR3ProjectName, "PersonsForm", AssemblyLoader.OpenMode.MDI)
    End Sub

End Class
