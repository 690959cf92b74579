Imports Braletix.Common.Remoting

''' <summary>
''' Validate returns nothing and refuses a filter only by throwing ArgumentException.
''' </summary>
Public Class ValidatorTests

    <Theory>
    <InlineData("[FirstName] LIKE N'%an%' AND [Born] >= #2020-01-01#")>
    <InlineData("([Salary] > 10 OR [LastName] IS NULL) AND [DepartmentRef] IN ('a', 'b')")>
    <InlineData("[DepartmentRef] NOT  IN ('a', 'b')")>
    Public Sub CriteriaValidatorAcceptsFilters(ByVal pFilter As String)
        ' Each filter here must pass without an exception, including LIKE, date literals, IS NULL
        ' and NOT IN written with a double space.
        Call New CriteriaValidator().Validate(pFilter)
    End Sub

    <Theory>
    <InlineData("[FirstName] = 'x'; DROP TABLE stbl_Example_Persons")>
    <InlineData("[FirstName] IN (SELECT Login FROM stbl_System_Users)")>
    <InlineData("[FirstName] = 'x' EXEC xp_cmdshell 'dir'")>
    <InlineData("[Salary] > 10 AND ")>
    <InlineData("[DepartmentRef] IN ('a', 'b'")>
    Public Sub CriteriaValidatorRejectsInjectedSql(ByVal pFilter As String)
        ' Statement separators, subqueries, EXEC, a trailing AND and an unclosed parenthesis must
        ' all be refused.
        Assert.Throws(Of ArgumentException)(Sub() Call New CriteriaValidator().Validate(pFilter))
    End Sub

    <Fact>
    Public Sub SimpleCriteriaValidatorChecksWhereClauses()
        Dim lValidator As New SimpleCriteriaValidator()
        ' The semicolon and the word select are inside a string literal here, so they are
        ' accepted.
        lValidator.Validate("Login = SUSER_SNAME() AND Project = 'select; go'")
        Assert.Throws(Of ArgumentException)(Sub() lValidator.Validate("1=1; DELETE FROM stbl_System_Users"))
        Assert.Throws(Of ArgumentException)(Sub() lValidator.Validate("1=1) DELETE FROM stbl_System_Users WHERE (1=1"))
        Assert.Throws(Of ArgumentException)(Sub() lValidator.Validate("EXISTS (SELECT 1 FROM x)"))
        Assert.Throws(Of ArgumentException)(Sub() lValidator.Validate("Name = USER_NAME()"))
    End Sub

End Class
