Imports System.IO
Imports Braletix.Common
Imports Braletix.Common.Data
Imports Braletix.Common.Data.Columns
Imports Braletix.Common.Data.Utils

''' <summary>The data-access jobs through afAccessLayer, initialised as log-on does, against the stand-in.</summary>
<Collection("Database")>
Public Class DataAccessTests

    ''' <summary>
    ''' Key of the department whose persons the child-criteria and SUM checks below count.
    ''' </summary>
    Private Shared ReadOnly gDepartment2 As New Guid("d0000000-0000-0000-0000-000000000002")

    ''' <summary>
    ''' xUnit makes a new instance for each test, so every test starts logged on.
    ''' </summary>
    Public Sub New()
        TestSession.LogOn()
    End Sub

    <Fact>
    Public Sub LogOnFillsTheUserAndAWrongPasswordFails()
        ' Log-on fills the user's name, current domain and developer flag from the database.
        Assert.Equal("Vera", UserSession.User.FirstName)
        Assert.Equal("Example", UserSession.User.CurrentDomain)
        Assert.False(UserSession.User.IsDeveloper)

        ' Initialized is cleared before the call so that InitAccessLayerSql does a full log-on
        ' with the wrong password.
        UserSession.User.Password = "wrong"
        afAccessLayer.Initialized = False
        Try
            Dim lError = Assert.ThrowsAny(Of Exception)(Sub() afAccessLayer.InitAccessLayerSql(UserSession.ConnectionString))
            Assert.Contains("Login failed for user 'velrevan'", lError.Message)
            ' A failed log-on leaves the layer uninitialised, so the next one authenticates again.
            Assert.False(afAccessLayer.Initialized)
        Finally
            ' Runs even when an assertion fails, so the tests that follow still find a logged-on
            ' session.
            afAccessLayer.Initialized = False
            TestSession.LogOn()
        End Try
    End Sub

    <Fact>
    Public Sub GetDataReadsWhatTheRecordSourceAsks()
        ' WhereClause is SQL, while FilterString uses the bracketed filter syntax. Both apply
        ' together, along with the ordering and the limit of 5.
        Dim lRecordSource As New afRecordSource("stbv_Example_Persons")
        lRecordSource.SelectColumns.Add("FirstName")
        lRecordSource.SelectColumns.Add("Salary", "Pay")
        lRecordSource.WhereClause = "IsActive = 1"
        lRecordSource.FilterString = "[Salary] > 40000"
        lRecordSource.OrderByColumns.Add("FirstName", eDescAsc.Desc)
        lRecordSource.MaxRecords = 5
        Dim lTable = afAccessLayer.GetData(lRecordSource)
        ' Two rows pass both filters, and they come back in descending FirstName order.
        Assert.Equal({"Bo", "Ada"}, lTable.Rows.Cast(Of DataRow).Select(Function(r) r("FirstName").ToString()))
        ' The alias Pay replaces Salary, and PrimKey is added after the requested columns even
        ' though nobody asked for it.
        Assert.Equal({"FirstName", "Pay", "PrimKey"}, lTable.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        Assert.Equal(GetType(Decimal), lTable.Columns("Pay").DataType)

        ' MaxRecords caps the rows read: 1 gives one row.
        lRecordSource.MaxRecords = 1
        Assert.Equal(1, afAccessLayer.GetData(lRecordSource).Rows.Count)

        Dim lChildren As New afRecordSource("stbv_Example_Persons")
        ' Each criterion pairs a column name with a value, which keeps only the rows of that
        ' department.
        lChildren.MasterChildCriteria.Add(New KeyValuePair(Of String, Object)("DepartmentRef", gDepartment2))
        lChildren.OrderByColumns.Add("FirstName")
        Assert.Equal({"Bo", "Cai"}, afAccessLayer.GetData(lChildren).Rows.Cast(Of DataRow).Select(Function(r) r("FirstName").ToString()))
    End Sub

    <Fact>
    Public Sub DistinctAndAggregatesLeavePrimKeyOutAndGroup()
        ' With DistinctRows, PrimKey is not added, because a unique key would make every row
        ' distinct. The result is one row for each of the 3 departments.
        Dim lDistinct As New afRecordSource("stbv_Example_Persons") With {.DistinctRows = True}
        lDistinct.SelectColumns.Add("DepartmentRef")
        Dim lTable = afAccessLayer.GetData(lDistinct)
        Assert.Equal(3, lTable.Rows.Count)
        Assert.False(lTable.Columns.Contains("PrimKey"))

        Dim lSums As New afRecordSource("stbv_Example_Persons")
        lSums.SelectColumns.Add("DepartmentRef")
        ' SUM together with a GROUP BY on DepartmentRef gives one row per department. The
        ' department's salaries add up to 108500.5.
        lSums.SelectColumns.Add(New afSelectColumn("Salary") With {.Aggregate = Aggregates.SUM})
        lSums.GroupByColumns.Add(New afGroupByColumn With {.Name = "DepartmentRef"})
        ' DataTable.Select compares the Guid column as text, so the key is quoted.
        Dim lRow = afAccessLayer.GetData(lSums).Select("DepartmentRef = '" & gDepartment2.ToString() & "'")(0)
        Assert.Equal(108500.5D, Convert.ToDecimal(lRow("Salary")))

        Dim lMax As New afRecordSource("stbv_Example_Persons")
        ' MAX without grouping yields a single value, which GetDataScalar returns.
        lMax.SelectColumns.Add(New afSelectColumn("Salary") With {.Aggregate = Aggregates.MAX})
        Assert.Equal(61000D, Convert.ToDecimal(afAccessLayer.GetDataScalar(lMax)))
        Assert.Equal(3, afAccessLayer.GetRecordCount("stbv_Example_Departments"))
    End Sub

    <Fact>
    Public Sub SchemasHaveTheColumnsAndNoRows()
        ' GetSchema returns the view's columns and types with no rows. DepartmentRef comes back as
        ' Guid.
        Dim lSchema = afAccessLayer.GetSchema("stbv_Example_Persons")
        Assert.Equal(0, lSchema.Rows.Count)
        Assert.Equal(GetType(Guid), lSchema.Columns("DepartmentRef").DataType)
        Dim lRecordSource As New afRecordSource("stbv_Example_Persons")
        lRecordSource.SelectColumns.Add("Born")
        ' The record-source schema holds only the selected columns plus the added PrimKey.
        Dim lRecordSourceSchema = afAccessLayer.GetRecordSourceSchema(lRecordSource)
        Assert.Equal(0, lRecordSourceSchema.Rows.Count)
        Assert.Equal({"Born", "PrimKey"}, lRecordSourceSchema.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
    End Sub

    <Fact>
    Public Sub MaxRecordsRulesOfGetData()
        ' A MaxRecords of 0 on the record source lets the layer's own MaxRecords apply, which here
        ' is 2.
        Dim lRecordSource As New afRecordSource("stbv_Example_Persons") With {.MaxRecords = 0}
        afAccessLayer.MaxRecords = 2
        Try
            Assert.Equal(2, afAccessLayer.GetData(lRecordSource).Rows.Count)
            ' A record source with both DisableAutoLoad and InitMode reads no rows.
            Dim lSuppressed As New afRecordSource("stbv_Example_Persons") With {.DisableAutoLoad = True, .InitMode = True}
            Assert.Equal(0, afAccessLayer.GetData(lSuppressed).Rows.Count)
        Finally
            ' Resets the layer-wide limit so that 2 does not carry over into other tests.
            afAccessLayer.MaxRecords = -1
        End Try
    End Sub

    ''' <summary>
    ''' Turns alternating name and value arguments into field pairs. For example, Fields("A", 1,
    ''' "B", 2) gives (A, 1) and (B, 2). An odd count fails at pPairs(i + 1).
    ''' </summary>
    Private Shared Function Fields(ParamArray pPairs() As Object) As List(Of KeyValuePair(Of String, Object))
        Dim lFields As New List(Of KeyValuePair(Of String, Object))
        For i = 0 To pPairs.Length - 1 Step 2
            lFields.Add(New KeyValuePair(Of String, Object)(CStr(pPairs(i)), pPairs(i + 1)))
        Next
        Return lFields
    End Function

    <Fact>
    Public Sub AddPutAndDeleteReturnWhatWasSaved()
        ' Columns the save returns from the stored row, besides PrimKey.
        Dim lColumns As New afSelectColumnCollection
        lColumns.Add("FirstName")
        lColumns.Add("LastName")
        ' Reads through the view and writes the table. It returns the saved row, including its new
        ' PrimKey.
        Dim lAdded = afAccessLayer.AddData("stbv_Example_Persons", Fields("FirstName", "Eva", "LastName", "Added", "DepartmentRef", gDepartment2), lColumns, "stbl_Example_Persons")
        Dim lKey = CType(lAdded.Rows(0)("PrimKey"), Guid)
        Assert.Equal("Eva", lAdded.Rows(0)("FirstName"))

        Dim lPut = afAccessLayer.PutData("stbv_Example_Persons", Fields("LastName", "Changed"), lKey.ToString(), Nothing, lColumns, "stbl_Example_Persons")
        Assert.Equal("Changed", lPut.Rows(0)("LastName"))

        ' A key passed as text, as the grid does, deletes that row.
        Assert.Equal(1, afAccessLayer.DelData("stbv_Example_Persons", lKey.ToString()))
        ' The row is already gone, so deleting it again by Guid returns 0 and does not throw.
        Assert.Equal(0, afAccessLayer.DelData("stbv_Example_Persons", lKey))
    End Sub

    <Fact>
    Public Sub BulkCopyReturnsTheRowsAndDeleteByFilterRemovesThem()
        Dim lRows As New DataTable()
        lRows.Columns.Add("FirstName", GetType(String))
        lRows.Columns.Add("LastName", GetType(String))
        ' A column the table does not have does not make the copy fail.
        lRows.Columns.Add("NotInTheTable", GetType(String))
        lRows.Rows.Add("Pia", "Bulk", "x")
        lRows.Rows.Add("Ola", "Bulk", "y")
        Dim lRecordSource As New afRecordSource("stbv_Example_Persons")
        lRecordSource.SelectColumns.Add("FirstName")
        ' Copies the rows, then returns them read back through the record source, with PrimKey.
        Dim lCopied = afAccessLayer.BulkCopy(lRows, "stbl_Example_Persons", lRecordSource)
        Assert.Equal(2, lCopied.Rows.Count)
        Assert.True(lCopied.Columns.Contains("PrimKey"))

        Dim lMore As New DataTable()
        lMore.Columns.Add("FirstName", GetType(String))
        lMore.Columns.Add("LastName", GetType(String))
        lMore.Rows.Add("Kai", "Bulk")
        afAccessLayer.BulkInsert(lMore, "stbl_Example_Persons")

        ' The filter form of DelData removes all three Bulk rows: two from BulkCopy and one from
        ' BulkInsert.
        Assert.Equal(3, afAccessLayer.DelData("stbv_Example_Persons", "[LastName] = 'Bulk'"))
    End Sub

    <Fact>
    Public Sub SqlErrorsBecomeTheProjectsMessages()
        ' The missing FirstName breaks a not-null rule, and the SQL error becomes the project's
        ' message.
        Dim lNull = Assert.ThrowsAny(Of Exception)(Function() afAccessLayer.AddData("stbv_Example_Persons", Fields("LastName", "NoFirstName"), Nothing, "stbl_Example_Persons"))
        Assert.Contains("The field 'FirstName' must have a value.", lNull.Message)

        ' An Email already in use breaks a unique rule.
        Dim lDuplicate = Assert.ThrowsAny(Of Exception)(Function() afAccessLayer.AddData("stbv_Example_Persons", Fields("FirstName", "Twin", "Email", "ada.lind@example.com"), Nothing, "stbl_Example_Persons"))
        Assert.Contains("The record already exists.", lDuplicate.Message)

        ' Pointing an existing person at a random department breaks the foreign key.
        Dim lForeignKey = Assert.ThrowsAny(Of Exception)(Function() afAccessLayer.PutData("stbv_Example_Persons", Fields("DepartmentRef", Guid.NewGuid()), "e0000000-0000-0000-0000-000000000004", Nothing, Nothing, "stbl_Example_Persons"))
        Assert.Contains("The department does not exist.", lForeignKey.Message)
    End Sub

    <Fact>
    Public Sub InjectedSqlIsRefusedBeforeTheDatabase()
        ' A second statement after a semicolon is refused with ArgumentException. The count of 4
        ' persons at the end shows that none of these statements reached the database.
        Dim lFilter As New afRecordSource("stbv_Example_Persons") With {.FilterString = "[FirstName] = 'x'; DROP TABLE stbl_Example_Persons"}
        Assert.Throws(Of ArgumentException)(Function() afAccessLayer.GetData(lFilter))
        Dim lWhere As New afRecordSource("stbv_Example_Persons") With {.WhereClause = "1=1; DELETE FROM stbl_Example_Persons"}
        Assert.Throws(Of ArgumentException)(Function() afAccessLayer.GetData(lWhere))
        Assert.Throws(Of ArgumentException)(Function() afAccessLayer.DelData("stbv_Example_Persons", "1=1 OR EXISTS (SELECT 1)"))
        Assert.Equal(4, afAccessLayer.GetRecordCount("stbv_Example_Persons"))
    End Sub

    <Fact>
    Public Sub ProceduresRunTypedInOneTransaction()
        ' The three calls run in a single transaction. Parameters can be given a SQL type and a
        ' size.
        Dim lSetDomain As New afProcedureCall("sstp_System_SetDomain")
        lSetDomain.Parameters.Add("Domain", "Projects", SqlDbType.NVarChar, 128)
        Dim lAuthenticate As New afProcedureCall("sstp_System_Authenticate")
        Dim lMessage As New afProcedureCall("sstp_Database_GetConstraintError")
        lMessage.Parameters.Add("ConstraintName", "FK_stbl_Example_Persons_Departments", SqlDbType.NVarChar)
        ' A parameter may also be given without a type.
        lMessage.Parameters.Add("Action", "D")
        Dim lResults = afAccessLayer.ExecProcedures({lSetDomain, lAuthenticate, lMessage})
        ' Three calls return two tables, so the result holds only the tables the procedures
        ' return. The domain set by the first call is already visible to the second.
        Assert.Equal(2, lResults.Tables.Count)
        Assert.Equal("Projects", lResults.Tables(0).Rows(0)("CurrentDomain"))
        Assert.Equal("The department still has persons and cannot be deleted.", lResults.Tables(1).Rows(0)(0))

        ' A failing call undoes the calls before it.
        Dim lBack As New afProcedureCall("sstp_System_SetDomain")
        lBack.Parameters.Add("Domain", "Example")
        ' Puts the domain back outside any batch, before the failing batch below.
        afAccessLayer.ExecProcedure(lBack)
        ' The missing procedure fails the batch, which rolls back the domain switch. The next line
        ' shows the domain is still Example.
        Assert.ThrowsAny(Of Exception)(Function() afAccessLayer.ExecProcedures({lSetDomain, New afProcedureCall("sstp_Missing")}))
        Assert.Equal("Example", afAccessLayer.ExecProcedure(lAuthenticate).Tables(0).Rows(0)("CurrentDomain"))
    End Sub

    <Fact>
    Public Sub ActivityLogAndDebugQueueRecordTheCalls()
        Dim lSeen As New List(Of String)
        ' Execute is raised for each access call with its function name. The handler is removed in
        ' Finally because the event is shared.
        Dim lHandler As afSqlAccessLayer.ExecuteEventHandler = Sub(i) lSeen.Add(i.FunctionName)
        AddHandler afSqlAccessLayer.Execute, lHandler
        Try
            afAccessLayer.LogActivity("D6 test", "first", "second", 1.5D)
        Finally
            RemoveHandler afSqlAccessLayer.Execute, lHandler
        End Try
        Assert.Contains("LogActivity", lSeen)
        Dim lLog As New afRecordSource("stbv_System_ActivityLog") With {.WhereClause = "Action = 'D6 test'"}
        lLog.SelectColumns.Add("Login")
        lLog.SelectColumns.Add("Value2")
        Dim lRow = afAccessLayer.GetData(lLog).Rows(0)
        ' The entry is written under the logged-on user's login.
        Assert.Equal("velrevan", lRow("Login"))
        Assert.Equal("second", lRow("Value2"))
        ' The debug queue holds the last call, which is the GetData just above, together with its
        ' text.
        Assert.Equal("GetData", afSqlAccessLayer.DebugQueue.Last().FunctionName)
        Assert.Contains("stbv_System_ActivityLog", afSqlAccessLayer.DebugQueue.Last().Text)
    End Sub

    <Fact>
    Public Sub WithRemotingTheCallsGoThroughTheWebApplication()
        ' Switches to remoting. Finally logs on again in the usual way for the tests that follow.
        afAccessLayer.Initialized = False
        Try
            afAccessLayer.InitAccessLayerRemoteSql(UserSession.ConnectionString)
            Assert.Equal(afAccessLayer.eAccessMethod.SqlRemoting, afAccessLayer.AccessMethod)
            Assert.Equal("Vera", UserSession.User.FirstName)
            Assert.Equal(3, afAccessLayer.GetData(New afRecordSource("stbv_Example_Departments")).Rows.Count)
            ' The SQL error number crosses the boundary, so the same messages come back.
            Dim lDuplicate = Assert.ThrowsAny(Of Exception)(Function() afAccessLayer.AddData("stbv_Example_Persons", Fields("FirstName", "Twin", "Email", "ada.lind@example.com"), Nothing, "stbl_Example_Persons"))
            Assert.Contains("The record already exists.", lDuplicate.Message)
        Finally
            afAccessLayer.Initialized = False
            TestSession.LogOn()
        End Try
    End Sub

    <Fact>
    Public Sub WithAnInternalRemotingHostTheWebApplicationForwardsToTheSecondTier()
        ' The front web application: 003 with InternalRemotingHost set, and Remoting2 in its bin.
        Dim lSite = Path.Combine(Path.GetTempPath(), "front-" & Guid.NewGuid().ToString("N"))
        ' The front site is a temporary copy of the remoting web application's bin folder and
        ' web.config.
        Dim lOwnSite = Path.Combine(TestDatabase.RepositoryRoot, "003_BraletixCommonRemotingLoader", "src")
        Directory.CreateDirectory(Path.Combine(lSite, "bin"))
        For Each lFile In Directory.GetFiles(Path.Combine(lOwnSite, "bin"), "*.dll")
            File.Copy(lFile, Path.Combine(lSite, "bin", Path.GetFileName(lFile)))
        Next
        ' Adds the second-tier assembly to the copied site.
        File.Copy(GetType(Braletix.Common.Remoting2.afRemoteSqlAccessLayer2).Assembly.Location, Path.Combine(lSite, "bin", "Braletix.Common.Remoting2.dll"))
        ' Filling in the empty InternalRemotingHost makes the front site forward every call to the
        ' test's remoting host.
        File.WriteAllText(Path.Combine(lSite, "web.config"), File.ReadAllText(Path.Combine(lOwnSite, "web.config")).Replace(
            "key=""InternalRemotingHost"" value=""""", "key=""InternalRemotingHost"" value=""" & TestSession.RemotingHost & """"))
        Dim lPort = TestDatabase.FreePort()
        TestDatabase.StartServer("serve-web", String.Format("""{0}"" {1} {2} --parent {3}", lSite, TestDatabase.Server, lPort, Diagnostics.Process.GetCurrentProcess().Id))

        ' Saved so that Finally can restore the host the other tests use.
        Dim lHost = UserSession.Service.RemotingHost
        afAccessLayer.Initialized = False
        UserSession.Service.RemotingHost = String.Format("http://{0}:{1}/", TestDatabase.Server, lPort)
        Try
            afAccessLayer.InitAccessLayerRemoteSql(UserSession.ConnectionString)
            Assert.Equal("Vera", UserSession.User.FirstName)
            ' A count, then a bulk insert and a delete below, all cross both tiers.
            Assert.Equal(4, afAccessLayer.GetRecordCount("stbv_Example_Persons"))
            Dim lRows As New DataTable()
            lRows.Columns.Add("FirstName", GetType(String))
            lRows.Columns.Add("LastName", GetType(String))
            lRows.Rows.Add("Tia", "Tier")
            afAccessLayer.BulkInsert(lRows, "stbl_Example_Persons")
            Assert.Equal(1, afAccessLayer.DelData("stbv_Example_Persons", "[LastName] = 'Tier'"))
        Finally
            UserSession.Service.RemotingHost = lHost
            afAccessLayer.Initialized = False
            TestSession.LogOn()
        End Try
    End Sub

    <Fact>
    Public Sub AFileGoesIntoARowAndComesBackIdentical()
        ' VB array bounds are upper indexes, so this holds 300 * 1024 + 1 = 307201 bytes.
        Dim lData(300 * 1024) As Byte
        ' Seed 7 gives the same bytes on every run.
        Call New Random(7).NextBytes(lData)
        Dim lPath = Path.Combine(Path.GetTempPath(), "filestore-test.bin")
        File.WriteAllBytes(lPath, lData)
        ' The row has to exist before a file goes in. Its FileName "pending" is replaced, because
        ' the check below finds the row by the file's name.
        Dim lKey = afAccessLayer.AddData("stbv_Example_Files", Fields("FileName", "pending"), New afSelectColumnCollection(), "stbl_Example_Files").Rows(0)("PrimKey").ToString()

        Dim lFiles As New afFileStoreLayer()
        ' The counter ends at the file's own size: the last block counts the bytes read.
        Dim lProgress As New List(Of Integer)
        AddHandler lFiles.ProgressUpdated, Sub(pProgress As Integer, pText As String, pRate As String, ByRef pCancel As Boolean) lProgress.Add(pProgress)
        lFiles.InsertFile(lPath, "stbv_Example_Files", lKey)
        ' Progress always ends at 100.
        Assert.Equal(100, lProgress.Last())
        Dim lBack As New MemoryStream()
        lFiles.GetFile(lBack, "stbv_Example_Files", lKey)
        Assert.Equal(lData, lBack.ToArray())

        Dim lRow As New afRecordSource("stbv_Example_Files") With {.WhereClause = "FileName = 'filestore-test.bin'"}
        lRow.SelectColumns.Add("FileSize")
        lRow.SelectColumns.Add("CRC")
        Dim lStored = afAccessLayer.GetData(lRow).Rows(0)
        ' The stored size and CRC match the source file.
        Assert.Equal(CLng(lData.Length), CLng(lStored("FileSize")))
        Assert.Equal(New CRC32().GetCrc32(lPath), CInt(lStored("CRC")))

        ' A stream that gives fewer bytes than asked, as a network stream does, is read to its end.
        lFiles.InsertFile(New ShortReadStream(lData), "filestore-test.bin", "stbv_Example_Files", lKey)
        ' Empties the stream so it can be reused for the second download.
        lBack.SetLength(0)
        lFiles.GetFile(lBack, "stbv_Example_Files", lKey)
        Assert.Equal(lData, lBack.ToArray())
        ' A download replaces a longer file that is already there.
        File.WriteAllBytes(lPath, New Byte(400 * 1024) {})
        lFiles.GetFile(lPath, "stbv_Example_Files", lKey)
        Assert.Equal(lData, File.ReadAllBytes(lPath))
        File.Delete(lPath)
        ' A bare file name goes into the working folder.
        Dim lBare = "filestore-test-" & Guid.NewGuid().ToString("N") & ".bin"
        lFiles.GetFile(lBare, "stbv_Example_Files", lKey)
        Assert.Equal(lData, File.ReadAllBytes(lBare))
        File.Delete(lBare)
        ' A download that a progress handler cancels keeps no file and does not complete.
        Dim lCompleted As Boolean
        AddHandler lFiles.FileCompleted, Sub(pPath As String) lCompleted = True
        ' The second handler cancels as soon as progress passes 0. The file was deleted just
        ' before, so its absence afterwards shows the download kept nothing.
        AddHandler lFiles.ProgressUpdated, Sub(pProgress As Integer, pText As String, pRate As String, ByRef pCancel As Boolean) pCancel = pProgress > 0
        lFiles.GetFile(lPath, "stbv_Example_Files", lKey)
        Assert.False(File.Exists(lPath))
        Assert.False(lCompleted)
    End Sub

    ''' <summary>
    ''' Each Read returns at most 1000 bytes, so the 307201 bytes take 308 reads, the last of them
    ''' 201 bytes.
    ''' </summary>
    Private Class ShortReadStream
        Inherits MemoryStream

        Public Sub New(ByVal pData As Byte())
            MyBase.New(pData)
        End Sub

        Public Overrides Function Read(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
            Return MyBase.Read(buffer, offset, Math.Min(count, 1000))
        End Function
    End Class

End Class
