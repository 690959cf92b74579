Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading
Imports Braletix.Common
Imports Braletix.Common.Data
Imports Braletix.Win
Imports Braletix.Win.Common.Mail
Imports DevExpress.XtraBars

''' <summary>Mail, CR3, sharing and localization of the Win library, as a module's code calls them.</summary>
<Collection("Database")>
Public Class MailCr3Tests

    ''' <summary>
    ''' Folder keys compared with the ToString of a message's FolderRef, so they are written in the
    ''' same text form the data layer returns.
    ''' </summary>
    Private Const Drafts As String = "a0000000-0000-0000-0000-000000000001"
    Private Const Sent As String = "a0000000-0000-0000-0000-000000000002"

    ''' <summary>
    ''' xUnit creates a new instance for each test, so every test logs on through TestSession before
    ''' it runs.
    ''' </summary>
    Public Sub New()
        TestSession.LogOn()
    End Sub

    ''' <summary>
    ''' Reads a property by name at any visibility and casts it; the tests reach the forms' designer
    ''' controls this way. A misspelt name fails, because GetProperty returns Nothing and GetValue
    ''' is then called on it.
    ''' </summary>
    Private Shared Function Member(Of T)(ByVal pObject As Object, ByVal pName As String) As T
        Return CType(pObject.GetType().GetProperty(pName, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(pObject, Nothing), T)
    End Function

    ''' <summary>Answers every message box that opens on this thread with pAnswer and keeps its text.</summary>
    Private Shared Function AnswerBoxes(ByVal pAnswer As DialogResult, ByVal pTexts As List(Of String)) As Windows.Forms.Timer
        ' A Windows Forms timer only ticks on the creating thread while that thread pumps
        ' messages, so boxes are answered during DoEvents or inside a modal loop on the test
        ' thread.
        Dim lTimer As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler lTimer.Tick, Sub()
                                    ' Copied to an array first, because setting DialogResult
                                    ' closes a modal box and changes OpenForms during the loop.
                                    For Each lForm As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                        ' A form counts as a message box only when its type has a
                                        ' private msgbox_text field; all other forms are left
                                        ' alone.
                                        Dim lText = lForm.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                                        ' A box whose DialogResult is still None has not been
                                        ' answered, so each box's text is recorded once even
                                        ' though the timer fires every 50 ms.
                                        If lText IsNot Nothing AndAlso lForm.Visible AndAlso lForm.DialogResult = DialogResult.None Then
                                            pTexts.Add(CStr(lText.GetValue(lForm)))
                                            lForm.DialogResult = pAnswer
                                        End If
                                    Next
                                End Sub
        lTimer.Start()
        ' The caller owns the timer, and disposing it stops the answering.
        Return lTimer
    End Function

    ''' <summary>
    ''' Selects only the named columns with the primary key excluded, so each row's ItemArray holds
    ''' pColumns in order, which the tests compare directly. pWhere is raw SQL text that the tests
    ''' build by concatenation.
    ''' </summary>
    Private Shared Function Rows(ByVal pView As String, ByVal pWhere As String, ParamArray pColumns As String()) As DataTable
        Dim lSource As New afRecordSource(pView)
        For Each lColumn In pColumns
            lSource.SelectColumns.Add(lColumn)
        Next
        lSource.SelectColumns.ExcludePrimKey = True
        lSource.WhereClause = pWhere
        Return afAccessLayer.GetData(lSource)
    End Function

    <Fact>
    Public Sub NewMessageIsSavedAsDraftThenSentToTheSentFolder()
        Dim lFile = Path.Combine(Path.GetTempPath(), "mail-attachment.txt")
        ' "attached" is eight ASCII characters, and WriteAllText writes UTF-8 without a byte-order
        ' mark, so the file is 8 bytes; that is the "8" expected later as FileSize.
        File.WriteAllText(lFile, "attached")
        Dim lBoxes As New List(Of String)
        ' Every box in this test is answered No, and Using disposes both the timer and the window
        ' at the end.
        Using lTimer = AnswerBoxes(DialogResult.No, lBoxes), lMessage As New Message()
            lMessage.Attachments.Add(New Attachment(lFile))
            lMessage.Body = "<p>Hello Ada</p>"
            lMessage.Show()
            ' DoEvents lets the shown window finish loading before its controls are set.
            Application.DoEvents()
            ' A save refused for a wrong address keeps the stored message's reference for the next.
            Member(Of DevExpress.XtraEditors.TextEdit)(lMessage, "cTo").EditValue = "ada.lind"
            ' The address has no @ part, so this save is refused and a box reports it.
            Member(Of BarButtonItem)(lMessage, "cSaveAsDraft").PerformClick()
            Dim lFirstRef = lMessage.MessageRef
            ' Drops the refusal box's text, so only the boxes from the successful save and the
            ' send are counted at the end.
            lBoxes.Clear()
            ' The display name holds a comma inside quotes, so the address must not be split at
            ' that comma.
            Member(Of DevExpress.XtraEditors.TextEdit)(lMessage, "cTo").EditValue = """Lind, Ada"" <ada.lind@example.com>"
            Member(Of DevExpress.XtraEditors.TextEdit)(lMessage, "cSubject").EditValue = "Report"

            Member(Of BarButtonItem)(lMessage, "cSaveAsDraft").PerformClick()
            ' The upload dialog works modeless; "saved to drafts" shows when its files are in.
            Dim lWait = Stopwatch.StartNew()
            ' Waits at most 20 seconds and keeps pumping messages so that the modeless upload and
            ' the answering timer can run; the first box recorded after the clear ends the wait.
            While lBoxes.Count = 0 AndAlso lWait.ElapsedMilliseconds < 20000
                Application.DoEvents()
                Thread.Sleep(20)
            End While
            ' The successful save reuses the reference already taken by the refused one.
            Assert.Equal(lFirstRef, lMessage.MessageRef)
            Dim lWhere = "PrimKey = '" & lMessage.MessageRef & "'"
            Assert.Equal(Drafts, Rows("stbv_Mail_Messages", lWhere, "FolderRef").Rows(0)(0).ToString())
            Dim lFiles = Rows("stbv_Mail_MessagesFiles", "MessageRef = '" & lMessage.MessageRef & "'", "FileName", "FileSize")
            ' FileName holds only the file name, without the temporary folder, and the size is the
            ' 8 bytes written above.
            Assert.Equal({"mail-attachment.txt", "8"}, lFiles.Rows(0).ItemArray.Select(Function(v) v.ToString()))

            ' The database is checked right after the click, so the send's changes must be
            ' complete when PerformClick returns.
            Member(Of BarButtonItem)(lMessage, "cSend").PerformClick()
            Dim lSent = Rows("stbv_Mail_Messages", lWhere, "FolderRef", "Type", "Subject", "TextHtml").Rows(0)
            ' The same row has moved to the Sent folder and has the type "Sent", with the subject
            ' and HTML body unchanged.
            Assert.Equal({Sent, "Sent", "Report", "<p>Hello Ada</p>"}, lSent.ItemArray.Select(Function(v) v.ToString()))
            Assert.False(lMessage.Visible)
            Dim lRecipients As New afProcedureCall("sstp_Mail_Messages_GetMessageRecipients")
            lRecipients.Parameters.Add("MessageRef", lMessage.MessageRef)
            Dim lTo = afAccessLayer.ExecProcedure(lRecipients).Tables(0)
            ' Exactly one recipient row, with the quotes removed from the display name, then the
            ' address and the kind "To".
            Assert.Equal({"Lind, Ada", "ada.lind@example.com", "To"}, lTo.Rows.Cast(Of DataRow).Single().ItemArray.Select(Function(v) v.ToString()))
            Assert.Equal(2, lBoxes.Count) ' "saved to drafts", then "save to the shared archive?"
        End Using
    End Sub

    <Fact>
    Public Sub MessageWindowSavesADraftAndSendsThroughTheServiceSmtpServer()
        ' Port 0 lets the system pick a free loopback port, which is read back from LocalEndpoint
        ' below.
        Dim lListener As New TcpListener(IPAddress.Loopback, 0)
        lListener.Start()
        Dim lReceived As New Text.StringBuilder
        ' A minimal SMTP peer: it greets with 220 and answers each command with 250. After DATA it
        ' answers 354, reads up to the lone "." line and answers 250 queued. On QUIT it answers
        ' 221 and stops. Every received line, message text included, goes into lReceived.
        Dim lSink As New Thread(Sub()
                                    ' AutoFlush sends each reply at once, and the CRLF line ending
                                    ' is the one SMTP uses.
                                    Using lClient = lListener.AcceptTcpClient(), lStream = lClient.GetStream(), lIn As New StreamReader(lStream), lOut As New StreamWriter(lStream) With {.AutoFlush = True, .NewLine = vbCrLf}
                                        lOut.WriteLine("220 sink")
                                        Dim lLine = lIn.ReadLine()
                                        While lLine IsNot Nothing
                                            lReceived.AppendLine(lLine)
                                            If lLine.StartsWith("DATA") Then
                                                lOut.WriteLine("354 go on")
                                                Do : lLine = lIn.ReadLine() : lReceived.AppendLine(lLine) : Loop Until lLine = "."
                                            End If
                                            lOut.WriteLine(If(lLine.StartsWith("QUIT"), "221 bye", If(lLine = ".", "250 queued", "250 ok")))
                                            If lLine.StartsWith("QUIT") Then Exit While
                                            lLine = lIn.ReadLine()
                                        End While
                                    End Using
                                End Sub) With {.IsBackground = True}
        ' A background thread, so a client that never connects cannot keep the process alive.
        lSink.Start()
        ' UserSession.Service is shared with other tests, so its SMTP host and port are saved here
        ' and restored in Finally.
        Dim lServer = UserSession.Service.SMTPServer, lPort = UserSession.Service.SMTPServerPort
        UserSession.Service.SMTPServer = "127.0.0.1"
        UserSession.Service.SMTPServerPort = CType(lListener.LocalEndpoint, IPEndPoint).Port
        ' The data-level message type from the Common library, not the Win window class also named
        ' Message that the other tests use.
        Dim lMail As New Braletix.Common.Mail.Message With {.Subject = "Minutes", .Body = "<p>See you</p>",
            .From = New Mail.MailAddress("vera.velrevan@example.com", "Vera Velrevan")}
        lMail.ToRecipients.Add(New Mail.MailAddress("bo.berg@example.com", "Bo Berg"))
        Try
            Using lWindow As New Braletix.Win.Common.MailInterface.MessageWindow(lMail)
                lWindow.Show()
                Application.DoEvents()
                Member(Of BarButtonItem)(lWindow, "cButton_Save").PerformClick()
                ' The draft row is checked by folder, subject and stored priority, all as text.
                Assert.Equal({Drafts, "Minutes", "3"}, Rows("stbv_Mail_Messages", "PrimKey = '" & lMail.MessageRef.ToString() & "'", "FolderRef", "Subject", "Priority").Rows(0).ItemArray.Select(Function(v) v.ToString()))
                Member(Of BarButtonItem)(lWindow, "cButton_Send").PerformClick()
                Assert.False(lWindow.Visible)
            End Using
            ' The sink thread ends only after QUIT, so a True join within five seconds shows that
            ' the client completed the conversation.
            Assert.True(lSink.Join(5000))
            Assert.Contains("RCPT TO:<bo.berg@example.com>", lReceived.ToString())
            Assert.Contains("Subject: Minutes", lReceived.ToString())
        Finally
            UserSession.Service.SMTPServer = lServer
            UserSession.Service.SMTPServerPort = lPort
            lListener.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub StoredMessageOpensWithItsOwnPriority()
        Dim lMail As New Braletix.Common.Mail.Message With {.Subject = "Urgent", .Priority = Braletix.Common.Mail.Priority.High}
        lMail.ToRecipients.Add(New Mail.MailAddress("bo.berg@example.com", "Bo Berg"))
        ' Save reports success as "OK", and the message gets its reference, which is used below to
        ' reopen it.
        Assert.Equal("OK", lMail.Save(Braletix.Common.Mail.MessageFolderName.Draft))
        Using lMessage As New Message(lMail.MessageRef.ToString(), MailMessageModes.Reply)
            lMessage.Show()
            Application.DoEvents()
            ' The priority menu's caption must equal the high-priority item's caption, so the
            ' reopened window took the stored priority instead of a default.
            Assert.Equal(Member(Of BarButtonItem)(lMessage, "cPriorityHight").Caption, Member(Of BarSubItem)(lMessage, "cPriority").Caption)
        End Using
    End Sub

    <Fact>
    Public Sub ChangeDomainSwitchesTheUserAndClosesTheDomainsWebPages()
        Using lShell As New Form With {.IsMdiContainer = True}
            ' CR3 places pages and domain changes through these shared members, so the test's MDI
            ' form and tabbed manager are assigned before use and cleared in Finally.
            CR3.MainInstance = lShell
            CR3.MainMDIManager = New DevExpress.XtraTabbedMdi.XtraTabbedMdiManager With {.MdiParent = lShell}
            lShell.Show()
            Try
                ' Opening a page adds one browser form as an MDI child.
                CR3.OpenWebPage("about:blank")
                Assert.Single(lShell.MdiChildren.OfType(Of WebBrowserForm))
                ' CloseAllDependentForms closes the page while switching, leaving no MDI children.
                CR3.ChangeDomain(Utils.VelrevanUser.CloseFormsBehaviour.CloseAllDependentForms, "Sales")
                Assert.Equal("Sales", UserSession.User.CurrentDomain)
                Assert.Empty(lShell.MdiChildren)
            Finally
                ' Puts the domain and the CR3 shared members back, so later tests in the
                ' collection start from the same state.
                UserSession.User.SetDomain("Example")
                CR3.MainInstance = Nothing
                CR3.MainMDIManager = Nothing
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ChangeDomainSearchFindsADomainByItsName()
        Using lDialog As New ChangeDomain()
            lDialog.Show()
            Application.DoEvents()
            ' "office" is only in the Domain Name column (Name AS DomainName) of "Sales".
            Dim lSearch = Member(Of DevExpress.XtraEditors.TextEdit)(lDialog, "cSearch")
            lSearch.EditValue = "office"
            ' OnKeyUp is protected on Control, so reflection raises it on the search box as a
            ' keystroke would.
            GetType(Control).GetMethod("OnKeyUp", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(lSearch, {New KeyEventArgs(Keys.E)})
            Assert.Equal(1, Member(Of DevExpress.XtraGrid.Views.Grid.GridView)(lDialog, "cDomainsGridView").RowCount)
            ' With one row left, the dialog's selected domain is that row's.
            Assert.Equal("Sales", lDialog.SelectedDomain)
        End Using
    End Sub

    <Fact>
    Public Sub LoadedAssembliesListsTheFilesAndSkipsDynamicAssemblies()
        ' A run-only dynamic assembly has no file, and reading its Location throws, so the list
        ' must leave it out.
        Emit.AssemblyBuilder.DefineDynamicAssembly(New AssemblyName("Dynamic.Only"), Emit.AssemblyBuilderAccess.Run)
        Using lForm As New LoadedAssemblies()
            lForm.Show()
            Dim lRows = CType(Member(Of DevExpress.XtraGrid.GridControl)(lForm, "cAssemblyGrid").DataSource, DataTable).Rows.Cast(Of DataRow)
            ' The Win library appears under "Framework List" with its full name.
            Assert.Contains(lRows, Function(r) r("Type").Equals("Framework List") AndAlso r("Assembly").ToString().StartsWith("Braletix.Win,"))
        End Using
    End Sub

    <Fact>
    Public Sub HandleExceptionWritesTheErrorToTheActivityLog()
        ' The new Guid makes the text unique, so looking up Value1 finds only this run's log row.
        Dim lText = "mail test failure " & Guid.NewGuid().ToString()
        CR3.HandleException(New InvalidOperationException(lText), True, False)
        Assert.Equal("Error", Rows("stbv_System_ActivityLog", "Value1 = '" & lText & "'", "Action").Rows(0)(0).ToString())
    End Sub

    <Fact>
    Public Sub RedirectLinkIsSavedForTheCurrentDomain()
        Dim lKey = CR3.GenerateRedirectPrimKey("Example", "PersonId=e0000000-0000-0000-0000-000000000001", "Ada")
        ' The row stores the first argument as Link, the given caption, and the current domain.
        Assert.Equal({"Example", "Ada", "Example"}, Rows("sviw_System_RedirectLinks", "PrimKey = '" & lKey & "'", "Link", "TabCaption", "Domain").Rows(0).ItemArray.Select(Function(v) v.ToString()))
    End Sub

    <Fact>
    Public Sub SharingGivesAGroupAccessToAFilterAndAPivotLayout()
        ' A fresh Guid as the filter name, so permission rows from earlier runs cannot match.
        Dim lFilter = Guid.NewGuid().ToString()
        ' Both dialogs have non-public constructors and are created by reflection, Sharing with
        ' the filter and SharingDlg with a domain and a pivot layout name. Their grid and button
        ' names are the same, so one loop drives both.
        For Each lDialog As Form In {Activator.CreateInstance(GetType(Sharing), BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, New Object() {lFilter}, Nothing),
                                     Activator.CreateInstance(GetType(SharingDlg), BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, New Object() {"Example", "Salaries " & lFilter}, Nothing)}
            Using lDialog
                lDialog.Show()
                Application.DoEvents()
                Dim lGroups = Member(Of DevExpress.XtraGrid.Views.Grid.GridView)(lDialog, "AfGridView1")
                ' Single requires the "Sales team" group to appear exactly once in the grid.
                Dim lRow = Enumerable.Range(0, lGroups.DataRowCount).Single(Function(r) lGroups.GetRowCellValue(r, "Name").ToString() = "Sales team")
                ' Selection is cleared first, so only that group is added as manager.
                lGroups.ClearSelection()
                lGroups.SelectRow(lRow)
                Member(Of DevExpress.XtraEditors.SimpleButton)(lDialog, "cAddAsManager").PerformClick()
                ' Each dialog keeps its permissions in a differently named data object.
                Dim lPermissions As DataTable = Member(Of Data.afDataObject)(lDialog, If(TypeOf lDialog Is Sharing, "sviw_Database_FiltersPermissions", "sviw_WinClient_PivotsPermissions")).DataSource
                ' Exactly one permission row is expected, naming the group with the access level
                ' Manager.
                Assert.Equal({"Sales team", "Manager"}, lPermissions.Rows.Cast(Of DataRow).Select(Function(r) r("Name").ToString() & "," & r("AccessLevel").ToString()).Single().Split(","c))
            End Using
        Next
    End Sub

    <Fact>
    Public Sub SetLocalizationSwitchesTheDevExpressLocalizers()
        ' The cultures and the user's setting are saved for restoring in Finally.
        Dim lCulture = Thread.CurrentThread.CurrentCulture, lUICulture = Thread.CurrentThread.CurrentUICulture, lUser = UserSession.User.UICulture
        ' The English Yes caption read before the switch, to be compared after it.
        Dim lEnglish = DevExpress.XtraEditors.Controls.Localizer.Active.GetLocalizedString(DevExpress.XtraEditors.Controls.StringId.XtraMessageBoxYesButtonText)
        Try
            UserSession.User.UICulture = "nb-NO"
            CR3.SetLocalization()
            Assert.NotEqual(lEnglish, DevExpress.XtraEditors.Controls.Localizer.Active.GetLocalizedString(DevExpress.XtraEditors.Controls.StringId.XtraMessageBoxYesButtonText))
            Assert.Equal("Vil du redigere verdiene dine?", DevExpress.XtraGrid.Localization.GridLocalizer.Active.GetLocalizedString(DevExpress.XtraGrid.Localization.GridStringId.ColumnViewExceptionMessage))
            Assert.IsType(Of Win.Localization.NorwegianLocalizer)(Win.Localization.VelrevanLocalizer.Active)
        Finally
            UserSession.User.UICulture = lUser
            Thread.CurrentThread.CurrentCulture = lCulture
            Thread.CurrentThread.CurrentUICulture = lUICulture
            ' Clears every Active localizer the test changed, so later tests do not keep the
            ' Norwegian texts.
            DevExpress.XtraEditors.Controls.Localizer.Active = Nothing
            DevExpress.XtraGrid.Localization.GridLocalizer.Active = Nothing
            Win.Localization.VelrevanLocalizer.Active = Nothing
            Braletix.Common.Localization.VelrevanLocalizer.Active = Nothing
        End Try
    End Sub

    <Theory>
    <InlineData("""Doe, J"" <j@x.com>, k@y.com;", """Doe, J"" <j@x.com>; k@y.com")>
    <InlineData("a@x.com;b@y.com , ", "a@x.com;b@y.com")>
    Public Sub AddressesSplitOnSeparatorsOutsideQuotes(ByVal pTyped As String, ByVal pSplit As String)
        ' A private shared method of the Win Message window. In the first case the comma after ">"
        ' becomes "; " while the comma inside the quoted name stays, and the trailing ";" is
        ' dropped. In the second, the trailing " , " is dropped.
        Dim lFormat = GetType(Message).GetMethod("FormatForSplit", BindingFlags.Static Or BindingFlags.NonPublic)
        Assert.Equal(pSplit, lFormat.Invoke(Nothing, New Object() {pTyped}))
    End Sub

    <Theory>
    <InlineData("RE: Hello", True, "FW: Hello")>
    <InlineData("Invoice: 12", True, "FW: Invoice: 12")>
    <InlineData("Hello", False, "RE: Hello")>
    <InlineData("", False, "RE: ")>
    Public Sub ReplyAndForwardPrefixTheSubjectOnce(ByVal pSubject As String, ByVal pForward As Boolean, ByVal pExpected As String)
        Dim lPrefix = GetType(Message).GetMethod("PrefixSubject", BindingFlags.Instance Or BindingFlags.NonPublic)
        ' GetUninitializedObject gives an instance without running the constructor, so the
        ' instance method runs without creating a window. An existing "RE: " is replaced by "FW:
        ' ", a colon alone is not taken as a prefix, and an empty subject becomes "RE: ".
        Dim lMessage = Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(Message))
        Assert.Equal(pExpected, lPrefix.Invoke(lMessage, New Object() {pSubject, pForward}))
    End Sub

    <Fact>
    Public Sub ReplySectionQuotesTheHeaderEncoded()
        Dim lRecipients As New DataTable
        lRecipients.Columns.Add("Name")
        lRecipients.Columns.Add("Email")
        lRecipients.Rows.Add("Bo <Berg>", "bo@x.com")
        lRecipients.Rows.Add("cai@x.com", "cai@x.com")
        Dim lFrom As New DataTable
        lFrom.Columns.Add("FromName")
        lFrom.Columns.Add("FromEmail")
        lFrom.Rows.Add("Ada & Co", "ada@x.com")
        ' The first array is the To rows and the last the Cc rows. Names, addresses and subject
        ' are HTML-encoded: "&" becomes "&amp;", and the angle brackets around an address become
        ' "&lt;" and "&gt;".
        Dim lSection As String = Message.GetReplySection(New Date(2026, 1, 2, 3, 4, 0, DateTimeKind.Utc), "Q&A", {lRecipients.Rows(0), lRecipients.Rows(1)}, lFrom.Rows(0), {})
        Assert.Contains("Ada &amp; Co", lSection)
        Assert.Contains("&lt;cai@x.com&gt;", lSection)
        Assert.Contains("Q&amp;A", lSection)
        ' No Cc rows, so the Cc header is left out; the second call, with one Cc row, includes it.
        Assert.DoesNotContain("<B>Cc:</B>", lSection)
        Assert.Contains("<B>Cc:</B>", Message.GetReplySection(Date.Now, "x", {}, lFrom.Rows(0), {lRecipients.Rows(1)}))
    End Sub
End Class
