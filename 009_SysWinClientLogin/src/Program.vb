Imports Braletix.Common
Imports Braletix.Win.AssemblyLoader

''' <summary>
''' The program's start: log on, then open the service's main project from the database as the
''' main form.
''' </summary>
Public Module Program
    Public gArgs As String()

    <STAThread()>
    Public Sub Main(ByVal pArgs As String())
        gArgs = pArgs
        Application.EnableVisualStyles()
        ' Mapping files beside the exe are optional; without them the resolver still looks beside
        ' the exe, in the shared path and in the database.
        EngineInt.StartAssemblyResolver(IO.Path.Combine(Application.StartupPath, "AssemblyMapping.xml"), IO.Path.Combine(Application.StartupPath, "AssemblyForwarding.xml"))
        Dim lLogOn As New LogOn(False)
        Dim lContext As New ApplicationContext(lLogOn)
        AddHandler lLogOn.ButtonOK_Clicked,
            Sub(sender As Object, e As EventArgs)
                Dim lMainForm As Form = Nothing
                Try
                    lMainForm = CType(EngineInt.OpenObject(UserSession.Service.MainProjectName), Form)
                Catch ex As Exception
                    MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
                If lMainForm Is Nothing Then Application.Exit() : Return
                lContext.MainForm = lMainForm
                lLogOn.Close()
            End Sub
        Application.Run(lContext)
    End Sub
End Module
