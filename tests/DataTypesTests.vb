Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.Serialization
Imports Braletix.Common.Data
Imports Braletix.Common.Data.Columns
Imports Braletix.Common.Data.Utils

Public Class DataTypesTests

    ''' <summary>
    ''' Sets every part that AssertSame checks: a plain column, an aliased column with a type,
    ''' primary-key exclusion, a descending order, a group, a where clause, a filter and a row cap.
    ''' Each round trip below starts from this source, so a part left out here goes unchecked.
    ''' </summary>
    Private Shared Function SampleRecordSource() As afRecordSource
        Dim lRecordSource As New afRecordSource("stbv_Example_Persons")
        lRecordSource.SelectColumns.Add("FirstName")
        lRecordSource.SelectColumns.Add("Salary", "Pay", DbType.Decimal)
        lRecordSource.SelectColumns.ExcludePrimKey = True
        lRecordSource.OrderByColumns.Add("LastName", eDescAsc.Desc)
        lRecordSource.GroupByColumns.Add(New afGroupByColumn With {.Name = "FirstName"})
        lRecordSource.WhereClause = "IsActive = 1"
        lRecordSource.FilterString = "[FirstName] LIKE 'A%'"
        lRecordSource.MaxRecords = 10
        Return lRecordSource
    End Function

    ''' <summary>
    ''' Several checks use fixed values ("Pay", Decimal, Desc, 10) rather than pExpected, so this
    ''' only fits sources built by SampleRecordSource. SelectColumns(1) is the second column added,
    ''' "Salary".
    ''' </summary>
    Private Shared Sub AssertSame(ByVal pExpected As afRecordSource, ByVal pActual As afRecordSource)
        Assert.Equal(pExpected.ViewName, pActual.ViewName)
        Assert.Equal(pExpected.SelectColumns.ToString(), pActual.SelectColumns.ToString())
        Assert.Equal("Pay", pActual.SelectColumns("Salary").FieldAlias)
        Assert.Equal(DbType.Decimal, pActual.SelectColumns(1).DataType)
        Assert.True(pActual.SelectColumns.ExcludePrimKey)
        Assert.Equal(eDescAsc.Desc, pActual.OrderByColumns("LastName").Direction)
        Assert.Equal("FirstName", pActual.GroupByColumns(0).Name)
        Assert.Equal(pExpected.WhereClause, pActual.WhereClause)
        Assert.Equal(pExpected.FilterString, pActual.FilterString)
        Assert.Equal(10, pActual.MaxRecords)
    End Sub

    <Fact>
    Public Sub RecordSourceSurvivesXmlAndClone()
        Dim lRecordSource = SampleRecordSource()
        ' The XML that ToXML writes is read back with a plain XmlSerializer for the type, so ToXML
        ' must produce exactly what XmlSerializer expects for afRecordSource.
        Dim lFromXml = CType(New XmlSerializer(GetType(afRecordSource)).Deserialize(New StringReader(lRecordSource.ToXML())), afRecordSource)
        AssertSame(lRecordSource, lFromXml)

        ' Criteria are added only after the XML check, so only Clone is checked for carrying them.
        lRecordSource.MasterChildCriteria.Add(New KeyValuePair(Of String, Object)("DepartmentRef", Guid.Empty))
        Dim lClone = lRecordSource.Clone()
        AssertSame(lRecordSource, lClone)
        Assert.Equal("DepartmentRef", lClone.MasterChildCriteria(0).Key)
        ' The original stays without "Email", which shows that the clone got its own column
        ' collection and does not share the original's.
        lClone.SelectColumns.Add("Email")
        Assert.False(lRecordSource.SelectColumns.Contains("Email"))
    End Sub

    <Fact>
    Public Sub FilterChangedFiresOnNewFilterOnlyAndIsNotCloned()
        Dim lRecordSource = SampleRecordSource()
        Dim lFilters As New List(Of String)
        ' Records each filter the event reports, in the order raised.
        AddHandler lRecordSource.FilterChanged, Sub(s, e) lFilters.Add(e.Filter)
        lRecordSource.FilterString = "[LastName] = 'B'"
        ' Assigning the same filter again must not raise the event a second time, so the list
        ' holds exactly one entry.
        lRecordSource.FilterString = "[LastName] = 'B'"
        Assert.Equal({"[LastName] = 'B'"}, lFilters)
        ' The handler stays behind, so a clone with a window's handler still serializes.
        lRecordSource.Clone().FilterString = Nothing
        Assert.Single(lFilters)
    End Sub

    <Fact>
    Public Sub SurrogatesKeepTypesNullsAndRowsThroughBinaryFormatter()
        ' The columns mix value types with string and byte-array columns, so the surrogate must
        ' keep each column's type and not only its values.
        Dim lTable As New DataTable()
        lTable.Columns.Add("PrimKey", GetType(Guid))
        lTable.Columns.Add("Name", GetType(String))
        lTable.Columns.Add("Born", GetType(DateTime))
        lTable.Columns.Add("Salary", GetType(Decimal))
        lTable.Columns.Add("Data", GetType(Byte()))
        lTable.Rows.Add(Guid.NewGuid(), "Ann", New DateTime(1990, 5, 1), 12.5D, New Byte() {1, 2})
        ' Every column but the key is DBNull, which checks that nulls come back as DBNull rather
        ' than as default values.
        lTable.Rows.Add(Guid.NewGuid(), DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value)
        Dim lFormatter As New BinaryFormatter()
        Dim lStream As New MemoryStream()
        lFormatter.Serialize(lStream, New DataTableSurrogate(lTable))
        lStream.Position = 0
        ' A table outside any data set comes back through its own surrogate still without a name.
        Assert.Equal("", CType(lFormatter.Deserialize(lStream), DataTableSurrogate).ConvertToDataTable().TableName)

        Dim lDataSet As New DataSet()
        ' Adding an unnamed table to a DataSet gives it a generated name, and the TableName check
        ' below compares against that name.
        lDataSet.Tables.Add(lTable)
        ' A new stream, because the first one is positioned after the first graph.
        lStream = New MemoryStream()
        lFormatter.Serialize(lStream, New DataSetSurrogate(lDataSet))
        lStream.Position = 0
        Dim lBack = CType(lFormatter.Deserialize(lStream), DataSetSurrogate).ConvertToDataSet().Tables(0)

        Assert.Equal(lTable.TableName, lBack.TableName)
        Assert.Equal(GetType(Decimal), lBack.Columns("Salary").DataType)
        Assert.Equal(GetType(Byte()), lBack.Columns("Data").DataType)
        Assert.Equal(2, lBack.Rows.Count)
        Assert.Equal(lTable.Rows(0)("PrimKey"), lBack.Rows(0)("PrimKey"))
        Assert.Equal(New DateTime(1990, 5, 1), lBack.Rows(0)("Born"))
        Assert.True(IsDBNull(lBack.Rows(1)("Name")))
        ' Rows come back as Unchanged, so the surrogate restores them as accepted rows and not as
        ' newly added ones.
        Assert.Equal(DataRowState.Unchanged, lBack.Rows(0).RowState)
    End Sub

    <Fact>
    Public Sub Crc32MatchesTheStandardCheckValue()
        ' GetCrc32 takes a file path, so the input goes through a temporary file.
        Dim lPath = Path.GetTempFileName()
        File.WriteAllText(lPath, "123456789")
        ' "123456789" is the customary CRC-32 check input; in VB the hex literal is already a
        ' negative Integer, so the comparison is on the 32-bit pattern.
        Assert.Equal(CInt(&HCBF43926), New CRC32().GetCrc32(lPath))
        File.Delete(lPath)
    End Sub

End Class
