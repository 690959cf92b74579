Imports System.Data.SqlClient
Imports Braletix.Common
Imports Braletix.Common.Data
Imports Braletix.Common.Utils

''' <summary>
''' xUnit runs the classes of one collection one after another. These tests change the shared
''' UserSession and afAccessLayer state, so they must not run in parallel.
''' </summary>
<Collection("Database")>
Public Class CommonTests

    <Fact>
    Public Sub EncryptionCompressionAndSerializationRoundTrip()
        ' The encrypted text must differ from the plain text and must decrypt back to it exactly.
        Dim lSecret = Encryption.Encrypt("Data Source=db;Password=x")
        Assert.NotEqual("Data Source=db;Password=x", lSecret)
        Assert.Equal("Data Source=db;Password=x", Encryption.Decrypt(lSecret))

        ' 10000 repeated characters compress well, so the packed array must be shorter than the
        ' original and must unpack byte for byte.
        Dim lBytes = Text.Encoding.UTF8.GetBytes(New String("a"c, 10000))
        Dim lPacked = Compression.Compress(lBytes)
        Assert.True(lPacked.Length < lBytes.Length)
        Assert.Equal(lBytes, Compression.Decompress(lPacked))

        Dim lRecordSource As New afRecordSource("stbv_Example_Persons") With {.WhereClause = "IsActive = 1"}
        ' Serialises the record source and reads it back, checking that WhereClause survives the
        ' round trip.
        Dim lBack = CType(Serialization.DeSerializeObject(Serialization.SerializeObject(lRecordSource), GetType(afRecordSource)), afRecordSource)
        Assert.Equal("IsActive = 1", lBack.WhereClause)
    End Sub

    <Fact>
    Public Sub AccessMethodHelperMapsBothWays()
        Dim lHelper As New afAccessLayer.AccessMethodHelper()
        ' Each access method must survive a round trip through its string name.
        For Each lMethod In {afAccessLayer.eAccessMethod.SqlServer, afAccessLayer.eAccessMethod.SqlRemoting, afAccessLayer.eAccessMethod.WebService}
            Assert.Equal(lMethod, lHelper.AccessMethodFromString(lHelper.AccessMethodToString(lMethod)))
        Next
        ' Nothing falls back to SqlServer, and Remoting is written as SqlRemoting.
        Assert.Equal(afAccessLayer.eAccessMethod.SqlServer, lHelper.AccessMethodFromString(Nothing))
        Assert.Equal("SqlRemoting", lHelper.AccessMethodToString(afAccessLayer.eAccessMethod.Remoting))
    End Sub

    <Fact>
    Public Sub ConnectionStringFollowsTheAuthenticationMode()
        ' These values go into the shared session. The last line of the test puts the mode back to
        ' SQLServer so that later tests do not inherit Impersonate.
        UserSession.Service.Server = "127.0.0.1,1433"
        UserSession.Service.Database = "Velrevan"
        UserSession.User.Username = "velrevan"
        UserSession.User.Password = "secret"
        UserSession.Service.AuthenticationMode = AuthenticationMode.SQLServer
        ' Parsing with SqlConnectionStringBuilder lets the test compare each key on its own,
        ' whatever order the string has.
        Dim lSql As New SqlConnectionStringBuilder(UserSession.ConnectionString)
        Assert.Equal("velrevan", lSql.UserID)
        Assert.Equal("secret", lSql.Password)
        Assert.False(lSql.IntegratedSecurity)
        Assert.Equal("Velrevan", lSql.InitialCatalog)

        UserSession.Service.AuthenticationMode = AuthenticationMode.Windows
        Dim lWindows As New SqlConnectionStringBuilder(UserSession.ConnectionString)
        Assert.True(lWindows.IntegratedSecurity)
        ' In Windows mode no user id is written.
        Assert.Equal("", lWindows.UserID)

        UserSession.Service.AuthenticationMode = AuthenticationMode.Impersonate
        ' In Impersonate mode no connection string can be built, so reading it throws.
        Assert.Throws(Of Exception)(Function() UserSession.ConnectionString)
        UserSession.Service.AuthenticationMode = AuthenticationMode.SQLServer
    End Sub

End Class
