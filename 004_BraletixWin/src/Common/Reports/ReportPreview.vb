Namespace Common.Reports
    ''' <summary>
    ''' Shows an XtraReports report in a PrintControl. Closing it shows the report launcher again
    ''' when the report was opened from one ("return to dialog").
    ''' </summary>
    Public Class ReportPreview
        Inherits DevExpress.XtraEditors.XtraForm

        Private gPrintControl As DevExpress.XtraPrinting.Control.PrintControl
        Private gReportLauncherForm As Form
        Private gNoReturn As Boolean

        Public Sub New()
            MyBase.New()
            gPrintControl = New DevExpress.XtraPrinting.Control.PrintControl
            gPrintControl.Dock = DockStyle.Fill
            Me.Controls.Add(gPrintControl)
            Me.ClientSize = New Size(800, 600)
            Me.Name = "ReportPreview"
        End Sub

        Public ReadOnly Property PrintControl() As DevExpress.XtraPrinting.Control.PrintControl
            Get
                Return gPrintControl
            End Get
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
