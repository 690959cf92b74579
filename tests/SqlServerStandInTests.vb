Imports System.Data.SqlClient

''' <summary>The database the jobs rest on, through Mono's SqlClient against the stand-in loaded with db/.</summary>
Public Class SqlServerStandInTests

    ''' <summary>
    ''' Runs a parameterized TOP query and checks that the server filters on a bit parameter and a
    ''' uniqueidentifier parameter, and returns decimal and datetime columns as their .NET types.
    ''' </summary>
    <Fact>
    Public Sub LogsOnAndRunsParameterizedSelect()
        Using lConnection As New SqlConnection(TestDatabase.ConnectionString)
            lConnection.Open()
            ' AddWithValue infers the SQL types from the values: True gives a bit and the Guid a
            ' uniqueidentifier. Only one active row of that department is expected, so TOP (10)
            ' cuts nothing.
            Dim lCommand As New SqlCommand("SELECT TOP (10) [FirstName],[Salary],[Born] FROM [stbv_Example_Persons] WHERE ([IsActive] = @p0) AND ([DepartmentRef] = @mc0) ORDER BY [FirstName]", lConnection)
            lCommand.Parameters.AddWithValue("@p0", True)
            lCommand.Parameters.AddWithValue("@mc0", New Guid("d0000000-0000-0000-0000-000000000002"))
            Dim lTable As New DataTable()
            Using lAdapter As New SqlDataAdapter(lCommand)
                lAdapter.Fill(lTable)
            End Using
            Assert.Equal(1, lTable.Rows.Count)
            Assert.Equal("Bo", lTable.Rows(0)("FirstName"))
            ' The column types are checked as well as the values, because a server that sent
            ' Salary as text would still pass the row count.
            Assert.Equal(GetType(Decimal), lTable.Columns("Salary").DataType)
            Assert.Equal(47500.5D, CDec(lTable.Rows(0)("Salary")))
            Assert.Equal(GetType(DateTime), lTable.Columns("Born").DataType)
        End Using
    End Sub

    <Fact>
    Public Sub StoredProcedureWithParametersReturnsItsRows()
        Using lConnection As New SqlConnection(TestDatabase.ConnectionString)
            lConnection.Open()
            ' With CommandType.StoredProcedure the name is called as a procedure, and the three
            ' parameters go to it by name rather than inside SQL text.
            Dim lCommand As New SqlCommand("sstp_System_Authenticate", lConnection) With {.CommandType = CommandType.StoredProcedure}
            lCommand.Parameters.Add("@ClientType", SqlDbType.VarChar).Value = "Windows"
            lCommand.Parameters.Add("@ClientName", SqlDbType.VarChar).Value = "VelrevanCR3"
            lCommand.Parameters.Add("@ClientVersion", SqlDbType.VarChar).Value = "3"
            Dim lData As New DataSet()
            Using lAdapter As New SqlDataAdapter(lCommand)
                lAdapter.Fill(lData)
            End Using
            ' Only the first row of the first result set is read; Fill puts any further result
            ' sets into the DataSet as further tables.
            Dim lUser = lData.Tables(0).Rows(0)
            Assert.Equal("Vera", lUser("FirstName"))
            Assert.Equal("en-US", lUser("UICultureName"))
            ' Reading through ToString and Boolean.Parse holds whether the column arrives as a bit
            ' or as True/False text.
            Assert.False(Boolean.Parse(lUser("IsDeveloper").ToString()))
        End Using
    End Sub

    <Fact>
    Public Sub InsertInRolledBackTransactionLeavesNothing()
        Using lConnection As New SqlConnection(TestDatabase.ConnectionString)
            lConnection.Open()
            Dim lKey As Object
            Dim lCount As New SqlCommand("SELECT COUNT(*) FROM [stbv_Example_Persons] WHERE [PrimKey] = @k", lConnection)
            Using lTransaction = lConnection.BeginTransaction()
                Dim lInsert As New SqlCommand("INSERT INTO [stbv_Example_Persons] ([FirstName],[LastName]) OUTPUT INSERTED.[PrimKey] VALUES (@p0,@p1)", lConnection, lTransaction)
                lInsert.Parameters.AddWithValue("@p0", "Rolled")
                lInsert.Parameters.AddWithValue("@p1", "Back")
                lKey = lInsert.ExecuteScalar()
                ' The count command must join the open transaction, because SqlClient refuses to
                ' run a command without it while the connection has a pending local transaction.
                lCount.Transaction = lTransaction
                lCount.Parameters.AddWithValue("@k", lKey)
                Assert.Equal(1, lCount.ExecuteScalar())
                lTransaction.Rollback()
            End Using
            ' The transaction is disposed by now, so the same command runs without one and sees
            ' the state after Rollback.
            lCount.Transaction = Nothing
            Assert.Equal(0, lCount.ExecuteScalar())
        End Using
    End Sub

    <Fact>
    Public Sub WrongPasswordFailsWithLoginError()
        Dim lBuilder As New SqlConnectionStringBuilder(TestDatabase.ConnectionString) With {.Password = "wrong"}
        ' The builder copies the connection string and changes only the password, so Open must
        ' fail with the login error number 18456.
        Dim lError = Assert.Throws(Of SqlException)(Sub() Call New SqlConnection(lBuilder.ConnectionString).Open())
        Assert.Equal(18456, lError.Number)
    End Sub

    <Fact>
    Public Sub DuplicateKeyFailsWithViolationError()
        Using lConnection As New SqlConnection(TestDatabase.ConnectionString)
            lConnection.Open()
            ' The key is one that the test data already holds, so the insert must fail with the
            ' key violation number 2627.
            Dim lInsert As New SqlCommand("INSERT INTO [stbv_Example_Departments] ([PrimKey],[Name]) VALUES (@p0,@p1)", lConnection)
            lInsert.Parameters.AddWithValue("@p0", New Guid("d0000000-0000-0000-0000-000000000001"))
            lInsert.Parameters.AddWithValue("@p1", "Another")
            Dim lError = Assert.Throws(Of SqlException)(Sub() lInsert.ExecuteNonQuery())
            Assert.Equal(2627, lError.Number)
        End Using
    End Sub
End Class
