Namespace Common.ReportsAR
    ''' <summary>
    ''' Shows an ActiveReports document in a Viewer. Closing it shows the report launcher again
    ''' when the report was opened from one ("return to dialog").
    ''' </summary>
    Public Class ReportPreview
        Inherits DevExpress.XtraEditors.XtraForm

        Private gViewer As DataDynamics.ActiveReports.Viewer.Viewer
        Private gReportLauncherForm As Form
        Private gReportID As String
        Private gNoReturn As Boolean

        Public Sub New()
            MyBase.New()
            gViewer = New DataDynamics.ActiveReports.Viewer.Viewer
            gViewer.Dock = DockStyle.Fill
            Me.Controls.Add(gViewer)
            Me.ClientSize = New Size(800, 600)
            Me.Name = "ReportPreview"
        End Sub

        Public ReadOnly Property Viewer() As DataDynamics.ActiveReports.Viewer.Viewer
            Get
                Return gViewer
            End Get
        End Property

        Public Property ReportID() As String
            Get
                Return gReportID
            End Get
            Set(ByVal value As String)
                gReportID = value
            End Set
        End Property

        ''' <summary>The launcher dialog to show again when this preview closes.</summary>
        Public Property ReportLauncherForm() As Form
            Get
                Return gReportLauncherForm
            End Get
            Set(ByVal value As Form)
                gReportLauncherForm = value
            End Set
        End Property

        ''' <summary>Closes the preview; with NoReturn the launcher is closed too instead of shown.</summary>
        Public Overloads Sub Close(ByVal NoReturn As Boolean)
            gNoReturn = NoReturn
            Me.Close()
        End Sub

        Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
            MyBase.OnFormClosed(e)
            If gReportLauncherForm IsNot Nothing AndAlso Not gReportLauncherForm.IsDisposed Then
                If gNoReturn Then gReportLauncherForm.Close() Else gReportLauncherForm.ShowDialog()
            End If
        End Sub
    End Class
End Namespace
