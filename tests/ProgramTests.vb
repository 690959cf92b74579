Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports System.Threading

''' <summary>
''' The program as a user runs it: Sys.WinClient.Login.exe runs in its own application domain with
''' its own folder and configuration, and the tests work its windows on their thread.
''' </summary>
<Collection("Database")>
Public Class ProgramTests
    Implements IDisposable

    ''' <summary>
    ''' Counts the example module's OpenObject rows in the activity log; a test reads it before a
    ''' log-on and waits for it to grow.
    ''' </summary>
    Private Const OpenedSql As String = "SELECT COUNT(*) FROM stbv_System_ActivityLog WHERE Action = 'OpenObject' AND Module = 'Example'"
    ''' <summary>
    ''' The example module's full name, which keys its row in the assemblies table.
    ''' </summary>
    Private Shared ReadOnly gExample As String = "Braletix.Example, Version=1.0.0.0, Culture=neutral, PublicKeyToken=null"

    ''' <summary>Runs in the program's domain: starts it and does what a user does in its windows.</summary>
    Public Class ProgramDriver
        Inherits MarshalByRefObject

        ''' <summary>
        ''' The thread that runs the program's entry point; Quit joins it.
        ''' </summary>
        Private mThread As Thread

        ''' <summary>
        ''' ExecuteAssembly runs the exe's entry point in the current domain, which is the program's
        ''' own because the driver is created there. The thread is STA as Windows Forms requires,
        ''' and background so a program that never exits cannot keep the process alive.
        ''' </summary>
        Public Sub Start(ByVal pExe As String)
            mThread = New Thread(Sub() AppDomain.CurrentDomain.ExecuteAssembly(pExe))
            mThread.SetApartmentState(ApartmentState.STA)
            mThread.IsBackground = True
            mThread.Start()
        End Sub

        ''' <summary>
        ''' Matches the type's short name and visibility only, so the first such form in OpenForms
        ''' wins, and Nothing is returned when none is open.
        ''' </summary>
        Private Shared Function FindForm(ByVal pTypeName As String) As Form
            For Each lForm As Form In Application.OpenForms.Cast(Of Form).ToArray()
                If lForm.GetType().Name = pTypeName AndAlso lForm.Visible Then Return lForm
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Called from the test's domain; only a Boolean crosses the boundary, never the form.
        ''' </summary>
        Public Function HasForm(ByVal pTypeName As String) As Boolean
            Return FindForm(pTypeName) IsNot Nothing
        End Function

        Private Shared Function Control(ByVal pForm As Form, ByVal pName As String) As Control
            Return CType(pForm.GetType().GetProperty(pName, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(pForm, Nothing), Control)
        End Function

        ''' <summary>
        ''' Invoke runs the read on the form's own thread and blocks until it returns; an unopened
        ''' form makes lForm Nothing and the call fails.
        ''' </summary>
        Public Function Text(ByVal pFormType As String, ByVal pControl As String) As String
            Dim lForm = FindForm(pFormType)
            Return CStr(lForm.Invoke(Function() Control(lForm, pControl).Text))
        End Function

        ''' <summary>Fills the manual service and the credentials, then clicks Log on; a remoting host checks "use remoting".</summary>
        Public Sub LogOn(ByVal pServer As String, ByVal pDatabase As String, ByVal pMainProject As String, ByVal pUser As String, ByVal pPassword As String, Optional ByVal pRemotingHost As String = Nothing)
            ' BeginInvoke queues the filling and returns at once, because the click can open modal
            ' boxes that would keep a blocking Invoke waiting. Callers wait for the outcome with
            ' Until or WaitFor.
            Dim lForm = FindForm("LogOn")
            lForm.BeginInvoke(Sub()
                                  CType(Control(lForm, "cServices"), ComboBox).SelectedIndex = 0
                                  Control(lForm, "cServer").Text = pServer
                                  If pRemotingHost IsNot Nothing Then Control(lForm, "cRemotingHost").Text = pRemotingHost
                                  ' "Use remoting" is checked exactly when a host is given, and
                                  ' cleared otherwise.
                                  CType(Control(lForm, "cUseRemoting"), CheckBox).Checked = pRemotingHost IsNot Nothing
                                  Control(lForm, "cDatabase").Text = pDatabase
                                  Control(lForm, "cMainProject").Text = pMainProject
                                  CType(Control(lForm, "cAuthentication"), ComboBox).SelectedIndex = 0
                                  Control(lForm, "cUsername").Text = pUser
                                  Control(lForm, "cPassword").Text = pPassword
                                  CType(Control(lForm, "cLogin"), Button).PerformClick()
                              End Sub)
        End Sub

        ''' <summary>Answers the open message box or input box (typing pAnswer) and returns its text.</summary>
        Public Function Answer(ByVal pAnswer As String) As String
            ' A message box is recognised by its msgbox_text field and an input box by being modal
            ' with a TextBox. Nothing is returned when neither is open, which lets callers poll
            ' with it.
            For Each lForm As Form In Application.OpenForms.Cast(Of Form).ToArray()
                Dim lText = lForm.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                Dim lBox = lForm.Controls.OfType(Of TextBox).FirstOrDefault()
                If lText IsNot Nothing OrElse (lBox IsNot Nothing AndAlso lForm.Modal) Then
                    ' An input box has no msgbox_text, so its labels, joined by spaces, serve as
                    ' its text.
                    Dim lMessage = CStr(lForm.Invoke(Function() If(lText IsNot Nothing, CStr(lText.GetValue(lForm)), String.Join(" ", lForm.Controls.OfType(Of Label).Select(Function(l) l.Text)))))
                    ' Queued rather than invoked, so closing the modal box does not block this
                    ' call; every box is closed with OK, and pAnswer is typed only where there is
                    ' a text box.
                    lForm.BeginInvoke(Sub()
                                          If lBox IsNot Nothing Then lBox.Text = pAnswer
                                          lForm.DialogResult = DialogResult.OK
                                      End Sub)
                    Return lMessage
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>Picks a domain in the main window's Change domain dialog, keeping the forms open and reloading them.</summary>
        Public Sub ChangeDomain(ByVal pDomain As String)
            Dim lMain = FindForm("MainForm")
            ' Queued, since the dialog the click opens is modal and would keep Invoke waiting
            ' until it closed.
            lMain.BeginInvoke(Sub() CType(lMain, Braletix.Win.Forms.afForm).MainBar.ItemLinks.First(Function(l) l.Caption = "Change domain").Item.PerformClick())
            Dim lDialog As Form = Nothing
            ' Polls every 200 ms with no limit until the dialog is visible.
            Do While lDialog Is Nothing
                Thread.Sleep(200)
                lDialog = FindForm("ChangeDomain")
            Loop
            lDialog.Invoke(Sub()
                               Dim lView = CType(lDialog.GetType().GetProperty("cDomainsGridView", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(lDialog, Nothing), DevExpress.XtraGrid.Views.Grid.GridView)
                               ' Focuses the first row whose Domain cell equals pDomain; First
                               ' throws when no row matches.
                               lView.FocusedRowHandle = Enumerable.Range(0, lView.DataRowCount).First(Function(r) pDomain.Equals(lView.GetRowCellValue(r, "Domain")))
                               CType(Control(lDialog, "cCloseFormsBehaviour"), DevExpress.XtraEditors.RadioGroup).SelectedIndex = 1
                               CType(Control(lDialog, "OK_Button"), Button).PerformClick()
                           End Sub)
        End Sub

        ''' <summary>The persons form's record counter.</summary>
        Public Function NavigatorText() As String
            Dim lForm = FindForm("PersonsForm")
            ' Searches the navigator and every control nested in it for the first text starting
            ' with "Record".
            Return CStr(lForm.Invoke(Function() Texts(CType(lForm, Braletix.Win.Forms.afDataForm).DataNavigator).FirstOrDefault(Function(t) t.StartsWith("Record"))))
        End Function

        Private Shared Function Texts(ByVal pControl As Control) As IEnumerable(Of String)
            ' The control's own text followed, recursively and lazily, by each child's, so the
            ' whole subtree is covered.
            Return {pControl.Text}.Concat(pControl.Controls.Cast(Of Control).SelectMany(AddressOf Texts))
        End Function

        ''' <summary>The rows the persons form shows, and how the program reaches the database.</summary>
        Public Function PersonsShown() As String
            Dim lForm = FindForm("PersonsForm")
            Dim lPersons = CType(lForm.GetType().GetProperty("dsPersons", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(lForm, Nothing), BindingSource)
            ' Returns the shown row count and the access method, such as "12 SqlRemoting", in the
            ' form the remoting test builds.
            Return lPersons.Count & " " & Braletix.Common.Data.afAccessLayer.AccessMethod.ToString()
        End Function

        Public Function UserName() As String
            ' Read in the program's domain, so this is that domain's session user and not the test
            ' domain's.
            Return Braletix.Common.UserSession.User.FirstName & " " & Braletix.Common.UserSession.User.LastName
        End Function

        Public Function LoadAssembly(ByVal pName As String) As String
            ' The location shows where the resolver put the loaded file.
            Return Assembly.Load(pName).Location
        End Function

        ''' <summary>
        ''' Writes a forward map with one entry from pOldName to pNewFile, starts the resolver with
        ''' it, then loads the old name. The map file is deleted before the load, so the result
        ''' depends on the resolver having read it at start.
        ''' </summary>
        Public Function ForwardedAssembly(ByVal pOldName As String, ByVal pNewFile As String) As String
            Dim lMap = Path.GetTempFileName()
            File.WriteAllText(lMap, "<ArrayOfAssemblyForwardInfo><AssemblyForwardInfo><OldAssembly>" & pOldName & "</OldAssembly><NewAssembly>" & pNewFile & "</NewAssembly></AssemblyForwardInfo></ArrayOfAssemblyForwardInfo>")
            Braletix.Win.AssemblyLoader.EngineInt.StartAssemblyResolver(Nothing, lMap)
            File.Delete(lMap)
            Return Assembly.Load(pOldName).GetName().Name
        End Function

        ''' <summary>Ends the program and waits for its thread, as closing it would.</summary>
        Public Sub Quit()
            ' Application.Exit is queued on a form's thread; it closes that thread's forms and
            ' ends its message loop, so ExecuteAssembly returns. The join waits ten seconds at
            ' most.
            Dim lForm = Application.OpenForms.Cast(Of Form).FirstOrDefault()
            If lForm IsNot Nothing Then lForm.BeginInvoke(Sub() Application.Exit())
            mThread.Join(10000)
        End Sub

        ''' <summary>
        ''' Nothing gives the remote object an unlimited lease, so the test's proxy stays valid
        ''' however long a test waits.
        ''' </summary>
        Public Overrides Function InitializeLifetimeService() As Object
            Return Nothing
        End Function
    End Class

    ''' <summary>
    ''' Checks the condition, then the deadline, every 200 ms. It returns False instead of throwing,
    ''' so callers pass their own message to Assert.True; 60 seconds allows about 300 checks.
    ''' </summary>
    Private Shared Function Until(ByVal pCondition As Func(Of Boolean), Optional ByVal pSeconds As Integer = 60) As Boolean
        Dim lEnd = DateTime.Now.AddSeconds(pSeconds)
        Do Until pCondition()
            If DateTime.Now > lEnd Then Return False
            Thread.Sleep(200)
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Each started driver paired with its domain. Quit removes the entry, so Dispose sees only
    ''' programs a test left running, for example after a failed assert.
    ''' </summary>
    Private mPrograms As New List(Of KeyValuePair(Of ProgramDriver, AppDomain))

    ''' <summary>
    ''' xUnit disposes the instance after each test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ends what is left of the programs' domains, as the end of their processes would.
        For Each lProgram In mPrograms.ToArray()
            Quit(lProgram.Key)
        Next
    End Sub

    ''' <summary>Unloads a program's domain, waiting ten seconds at most for its threads to end.</summary>
    Private Shared Sub Unload(ByVal pDomain As AppDomain)
        ' Unload runs on a background thread joined for ten seconds, so a domain whose threads do
        ' not stop cannot hang the test; any exception from Unload is dropped.
        Dim lThread As New Thread(Sub()
                                      Try
                                          AppDomain.Unload(pDomain)
                                      Catch
                                      End Try
                                  End Sub) With {.IsBackground = True}
        lThread.Start()
        lThread.Join(10000)
    End Sub

    Private Sub Quit(ByVal pProgram As ProgramDriver)
        ' Removed before quitting, so a failure cannot leave the entry for Dispose to try again.
        Dim lEntry = mPrograms.First(Function(p) p.Key Is pProgram)
        mPrograms.Remove(lEntry)
        Try
            ' Errors from the remote Quit are ignored, so the domain is still unloaded.
            pProgram.Quit()
        Catch
        End Try
        Unload(lEntry.Value)
    End Sub

    Private Function StartProgram() As ProgramDriver
        ' The program's build folder; its configuration file is expected next to the exe.
        Dim lFolder = Path.Combine(TestDatabase.RepositoryRoot, "009_SysWinClientLogin", "src", "bin", "Debug")
        Dim lExe = Path.Combine(lFolder, "Sys.WinClient.Login.exe")
        Dim lSetup As New AppDomainSetup With {.ApplicationBase = lFolder, .ConfigurationFile = lExe & ".config"}
        ' A unique name for each start, and the exe's folder as the domain's base, so the program
        ' finds its own dependencies there.
        Dim lDomain = AppDomain.CreateDomain("Program" & Guid.NewGuid().ToString("N"), Nothing, lSetup)
        ' The driver is created inside the new domain from this test assembly's file; because it
        ' is a MarshalByRefObject, the test gets a proxy and every call runs in that domain.
        Dim lDriver = CType(lDomain.CreateInstanceFromAndUnwrap(GetType(ProgramDriver).Assembly.Location, GetType(ProgramDriver).FullName), ProgramDriver)
        ' Registered before the program starts, so Dispose still cleans up when the log-on window
        ' never opens.
        mPrograms.Add(New KeyValuePair(Of ProgramDriver, AppDomain)(lDriver, lDomain))
        lDriver.Start(lExe)
        Assert.True(Until(Function() lDriver.HasForm("LogOn")), "the log-on window did not open")
        Return lDriver
    End Function

    Private Shared Sub Sql(ByVal pSql As String, ParamArray pValues() As Object)
        Using lConnection As New SqlConnection(TestDatabase.ConnectionString), lCommand = lConnection.CreateCommand()
            lConnection.Open()
            lCommand.CommandText = pSql
            For i = 0 To pValues.Length - 1
                lCommand.Parameters.AddWithValue("@p" & i, pValues(i))
            Next
            lCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Waits for a window; a message box instead fails the test with its text.</summary>
    Private Shared Sub WaitFor(ByVal pProgram As ProgramDriver, ByVal pForm As String)
        Dim lMessage As String = Nothing
        ' Each poll first answers any open box, so a box both closes and ends the wait, and the
        ' next assert then fails with its text.
        Assert.True(Until(Function()
                              lMessage = pProgram.Answer(Nothing)
                              Return lMessage IsNot Nothing OrElse pProgram.HasForm(pForm)
                          End Function), pForm & " did not open")
        Assert.True(lMessage Is Nothing, lMessage)
    End Sub

    Private Shared Function Scalar(ByVal pSql As String) As Object
        Using lConnection As New SqlConnection(TestDatabase.ConnectionString), lCommand = lConnection.CreateCommand()
            lConnection.Open()
            lCommand.CommandText = pSql
            Return lCommand.ExecuteScalar()
        End Using
    End Function

    Private Shared ReadOnly Property Server As String
        Get
            ' Host and port joined by a comma, the form SQL Server client connection strings use
            ' for a TCP port.
            Return TestDatabase.Server & "," & TestDatabase.Port
        End Get
    End Property

    ''' <summary>Puts the built example module into the database and empties the program's cache of it; returns the cache.</summary>
    Private Shared Function PublishExample() As String
        ' The program's cache for the manual settings is deleted, so the next log-on has to take
        ' the module from the database.
        Dim lCache = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Fabrikam", "CR3", "<Manual settings>")
        If Directory.Exists(lCache) Then Directory.Delete(lCache, True)
        Dim lModule = File.ReadAllBytes(Path.Combine(TestDatabase.RepositoryRoot, "examples", "Braletix.Example", "bin", "Debug", "Braletix.Example.dll"))
        ' Updates the module's existing row with the freshly built DLL; nothing is inserted, so
        ' the row must already exist.
        Sql("UPDATE stbl_WinClient_Assemblies SET AssemblyData = @p0 WHERE AssemblyName = @p1", lModule, gExample)
        Return lCache
    End Function

    <Fact>
    Public Sub LogOnOpensTheMainProjectFromTheDatabaseAndTheCacheServesTheNextStart()
        Dim lCache = PublishExample()
        ' The log count before the log-on, for comparison after it.
        Dim lOpened = CInt(Scalar(OpenedSql))
        Dim lProgram = StartProgram()
        lProgram.LogOn(Server, "Braletix", "Example", TestDatabase.Login, TestDatabase.Password)
        WaitFor(lProgram, "PersonsForm")
        Assert.True(Until(Function() Not lProgram.HasForm("LogOn")), "the log-on window stayed open")
        Assert.Equal("Vera Velrevan", lProgram.UserName())
        ' After the first start, the cache's download list names the example module.
        Assert.True(File.Exists(Path.Combine(lCache, "DownloadedAssemblies.xml")))
        Assert.Contains("Braletix.Example", File.ReadAllText(Path.Combine(lCache, "DownloadedAssemblies.xml")))
        Assert.True(Until(Function() CInt(Scalar(OpenedSql)) > lOpened), "the opening was not logged")
        ' Mono writes registry changes to disk about three seconds after they are made.
        Thread.Sleep(3500)
        Quit(lProgram)

        ' The next start takes the module from the cache: the database no longer has its bytes.
        Sql("UPDATE stbl_WinClient_Assemblies SET AssemblyData = NULL WHERE AssemblyName = @p0", gExample)
        lProgram = StartProgram()
        ' The user name comes from what the first run stored; the 3.5 s wait above gives it time
        ' to reach disk before that domain ends.
        Assert.True(Until(Function() lProgram.Text("LogOn", "cUsername") = TestDatabase.Login, 10), "the user name was not kept")
        lProgram.LogOn(Server, "Braletix", "Example", TestDatabase.Login, TestDatabase.Password)
        WaitFor(lProgram, "PersonsForm")
        Quit(lProgram)
    End Sub

    <Fact>
    Public Sub WithUseRemotingTheModulesFormShowsItsRowsThroughTheWebApplication()
        Dim lProgram = StartProgram()
        lProgram.LogOn(Server, "Braletix", "Example", TestDatabase.Login, TestDatabase.Password, TestSession.RemotingHost)
        WaitFor(lProgram, "PersonsForm")
        ' The view's row count followed by the access method name, in the form PersonsShown
        ' returns.
        Dim lExpected = Scalar("SELECT COUNT(*) FROM stbv_Example_Persons") & " SqlRemoting"
        Assert.True(Until(Function() lProgram.PersonsShown() = lExpected), lProgram.PersonsShown())
        Quit(lProgram)
    End Sub

    <Fact>
    Public Sub ChangeDomainReloadsThePersonsAndTheNavigatorCountsThem()
        PublishExample()
        Dim lProgram = StartProgram()
        lProgram.LogOn(Server, "Braletix", "Example", TestDatabase.Login, TestDatabase.Password)
        WaitFor(lProgram, "PersonsForm")
        ' A row added after the form loaded, so the total can include it only if the domain change
        ' reloads the data.
        Sql("INSERT INTO stbl_Example_Persons (FirstName) VALUES (N'Domain')")
        Try
            lProgram.ChangeDomain("Sales")
            Dim lTotal = "(Total: " & CStr(Scalar("SELECT COUNT(*) FROM stbv_Example_Persons")) & ")"
            Assert.True(Until(Function() lProgram.NavigatorText().EndsWith(lTotal), 20), lProgram.NavigatorText())
        Finally
            ' Removes the added row even when the wait fails, then ends the program.
            Sql("DELETE FROM stbl_Example_Persons WHERE FirstName = N'Domain'")
            Quit(lProgram)
        End Try
    End Sub

    <Fact>
    Public Sub AWrongPasswordShowsLoginFailedAndTheWindowStays()
        Dim lProgram = StartProgram()
        lProgram.LogOn(Server, "Braletix", "Example", TestDatabase.Login, "wrong")
        Dim lMessage As String = Nothing
        Assert.True(Until(Function()
                              lMessage = lProgram.Answer(Nothing)
                              Return lMessage IsNot Nothing
                          End Function))
        Assert.Contains("Login failed for user 'velrevan'", lMessage)
        ' Half a second for any closing to happen before the log-on window is checked again.
        Thread.Sleep(500)
        Assert.True(lProgram.HasForm("LogOn"))
        Quit(lProgram)
    End Sub

    <Fact>
    Public Sub AnExpiredPasswordIsChangedAndLogOnGoesOn()
        Sql("CREATE LOGIN [expired] WITH PASSWORD = N'Old#1', CHECK_POLICY = OFF, MUST_CHANGE")
        ' A user row for the new login, so that after the password change the session finds a user
        ' named "Ex Pired".
        Sql("INSERT INTO stbl_System_Users (Login, FirstName, LastName, IsDeveloper, IsSecurityAdmin, UICultureName) VALUES (N'expired', N'Ex', N'Pired', 0, 0, N'en-US')")
        Dim lProgram = StartProgram()
        lProgram.LogOn(Server, "Braletix", "NoSuchProject", "expired", "Old#1")
        Dim lMessage As String = Nothing
        Assert.True(Until(Function()
                              ' Answers the expired-password prompt by typing the new password
                              ' into its box.
                              lMessage = lProgram.Answer("New#2")
                              Return lMessage IsNot Nothing
                          End Function))
        Assert.Contains("password has expired", lMessage)
        Assert.True(Until(Function() lProgram.UserName() = "Ex Pired"), "log-on did not go on with the new password")
        Quit(lProgram)
        ' Opening a connection with the new password shows the server took the change.
        Using lConnection As New SqlConnection(New SqlConnectionStringBuilder(TestDatabase.ConnectionString) With {.UserID = "expired", .Password = "New#2"}.ConnectionString)
            lConnection.Open()
        End Using
    End Sub

    <Fact>
    Public Sub TheResolverFindsLibrariesInTheDatabaseAndThroughTheForwardMap()
        ' A library that is nowhere on disk: made here and stored only in the database.
        Dim lName As New AssemblyName("Resolver.Library") With {.Version = New Version(1, 0, 0, 0)}
        ' Save access and a temporary folder, so Save writes the DLL file there.
        Dim lBuilder = AppDomain.CurrentDomain.DefineDynamicAssembly(lName, Emit.AssemblyBuilderAccess.Save, Path.GetTempPath())
        lBuilder.DefineDynamicModule("Resolver.Library", "Resolver.Library.dll").DefineType("Marker").CreateType()
        lBuilder.Save("Resolver.Library.dll")
        Dim lFile = Path.Combine(Path.GetTempPath(), "Resolver.Library.dll")
        ' Stored under its full name, as the example module is, and the file is then deleted, so
        ' the database holds the only copy.
        Sql("INSERT INTO stbl_WinClient_Assemblies (AssemblyName, FileName, MajorVersion, AssemblyData) VALUES (@p0, N'Resolver.Library.dll', 1, @p1)", lBuilder.FullName, File.ReadAllBytes(lFile))
        File.Delete(lFile)

        Dim lProgram = StartProgram()
        lProgram.LogOn(Server, "Braletix", "NoSuchProject", TestDatabase.Login, TestDatabase.Password)
        Assert.True(Until(Function() lProgram.UserName() = "Vera Velrevan"))
        Dim lLocation = lProgram.LoadAssembly(lBuilder.FullName)
        ' The resolver loads the library from the program's local cache folder, not from the
        ' program's folder.
        Assert.Contains(Path.Combine("Fabrikam", "CR3"), lLocation)
        ' The map names a file in the program's folder; a full path stands for it here, where the
        ' program's folder is the test host's.
        Dim lCommon = Path.Combine(TestDatabase.RepositoryRoot, "009_SysWinClientLogin", "src", "bin", "Debug", "Braletix.Common.dll")
        Assert.Equal("Braletix.Common", lProgram.ForwardedAssembly("Old.Common", lCommon))
        Quit(lProgram)

        ' The loader's exception keeps its details when it is passed to another domain.
        Dim lRaised As New Braletix.Win.AssemblyLoader.AssemblyLoaderException(Braletix.Win.AssemblyLoader.ExceptionType.NotPublished, "Resolver.Library")
        Dim lFormatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
        Dim lStream As New MemoryStream()
        lFormatter.Serialize(lStream, lRaised)
        lStream.Position = 0
        ' The message survives binary serialization, the path it takes into another domain.
        Assert.Equal(lRaised.Message, CType(lFormatter.Deserialize(lStream), Exception).Message)
    End Sub

End Class
