Imports System.IO

Namespace Global.Braletix.Common.Data.Utils

    Public Enum eDescAsc
        Asc = 0
        Desc = 1
        ''' <summary>
        ''' Ascending and Descending are aliases sharing the values 0 and 1, so either pair of names
        ''' can be used.
        ''' </summary>
        Ascending = 0
        Descending = 1
    End Enum

    Public Enum Aggregates
        MAX = 1
        MIN = 2
        SUM = 3
        AVG = 4
        COUNT = 5
    End Enum

    ''' <summary>Aggregate codes to and from the names the designer shows.</summary>
    Public Class afAggregates
        Public Shared Function GetAggregateNumeric(ByVal pAggregate As String) As Integer
            Dim lValue As Aggregates
            ' TryParse ignores case, so "sum" gives 3. Unknown names, empty text and Nothing give
            ' 0. A digit string such as "7" also parses, to 7.
            If [Enum].TryParse(pAggregate, True, lValue) Then Return lValue
            Return 0
        End Function

        Public Shared Function GetAggregateString(ByVal pAggregate As Integer) As String
            ' Only defined codes have names: 4 gives "AVG", while 0 or 9 give an empty string.
            If [Enum].IsDefined(GetType(Aggregates), pAggregate) Then Return CType(pAggregate, Aggregates).ToString()
            Return String.Empty
        End Function
    End Class

    Public Class SQLHelper
        ''' <summary>The DbType of a SQL Server type name such as "nvarchar" or "int".</summary>
        Public Shared Function GetDbTypeFromSQLType(ByVal pTypeName As String) As DbType
            ' Lower-casing makes "NVarChar" and "nvarchar" equal. Unlisted names such as nvarchar,
            ' nchar, ntext and sql_variant fall to DbType.String, and a Nothing argument throws.
            Select Case pTypeName.ToLowerInvariant()
                Case "bigint" : Return DbType.Int64
                Case "int" : Return DbType.Int32
                Case "smallint" : Return DbType.Int16
                Case "tinyint" : Return DbType.Byte
                Case "bit" : Return DbType.Boolean
                Case "decimal", "numeric", "money", "smallmoney" : Return DbType.Decimal
                Case "float" : Return DbType.Double
                Case "real" : Return DbType.Single
                Case "date" : Return DbType.Date
                Case "time" : Return DbType.Time
                Case "datetime", "smalldatetime", "datetime2" : Return DbType.DateTime
                Case "datetimeoffset" : Return DbType.DateTimeOffset
                Case "uniqueidentifier" : Return DbType.Guid
                Case "binary", "varbinary", "image", "timestamp", "rowversion" : Return DbType.Binary
                Case "char", "varchar", "text" : Return DbType.AnsiString
                Case "xml" : Return DbType.Xml
                Case Else : Return DbType.String
            End Select
        End Function

        Public Shared Function GetTypeFromDbType(ByVal pDbType As DbType) As Type
            ' Date, DateTime and DateTime2 all map to DateTime. Unlisted kinds such as AnsiString
            ' and Xml map to String.
            Select Case pDbType
                Case DbType.Int64 : Return GetType(Long)
                Case DbType.Int32 : Return GetType(Integer)
                Case DbType.Int16 : Return GetType(Short)
                Case DbType.Byte : Return GetType(Byte)
                Case DbType.Boolean : Return GetType(Boolean)
                Case DbType.Decimal, DbType.Currency : Return GetType(Decimal)
                Case DbType.Double : Return GetType(Double)
                Case DbType.Single : Return GetType(Single)
                Case DbType.Date, DbType.DateTime, DbType.DateTime2 : Return GetType(DateTime)
                Case DbType.Time : Return GetType(TimeSpan)
                Case DbType.DateTimeOffset : Return GetType(DateTimeOffset)
                Case DbType.Guid : Return GetType(Guid)
                Case DbType.Binary : Return GetType(Byte())
                Case Else : Return GetType(String)
            End Select
        End Function
    End Class

    ''' <summary>A DataTable in a form that survives remoting: its schema and its rows.</summary>
    <Serializable()>
    Public Class DataTableSurrogate
        ''' <summary>
        ''' Column data is kept in parallel arrays, all indexed by column position.
        ''' </summary>
        Private ReadOnly gTableName As String
        Private ReadOnly gColumnNames() As String
        Private ReadOnly gColumnTypes() As String
        Private ReadOnly gAllowDBNull() As Boolean
        Private ReadOnly gMaxLength() As Integer
        Private ReadOnly gRows()() As Object

        Public Sub New(ByVal pTable As DataTable)
            gTableName = pTable.TableName
            Dim lCount = pTable.Columns.Count
            ' A table with no columns gives ReDim x(-1), which leaves empty arrays rather than
            ' failing.
            ReDim gColumnNames(lCount - 1), gColumnTypes(lCount - 1), gAllowDBNull(lCount - 1), gMaxLength(lCount - 1)
            For i = 0 To lCount - 1
                Dim lColumn = pTable.Columns(i)
                gColumnNames(i) = lColumn.ColumnName
                ' The assembly-qualified name lets Type.GetType find the column type again on the
                ' receiving side, even when it comes from another assembly.
                gColumnTypes(i) = lColumn.DataType.AssemblyQualifiedName
                gAllowDBNull(i) = lColumn.AllowDBNull
                gMaxLength(i) = lColumn.MaxLength
            Next
            ReDim gRows(pTable.Rows.Count - 1)
            For i = 0 To pTable.Rows.Count - 1
                ' ItemArray returns a new array of the row's values, so later edits to the source
                ' table do not reach the surrogate.
                gRows(i) = pTable.Rows(i).ItemArray
            Next
        End Sub

        Public Function ConvertToDataTable() As DataTable
            Dim lTable As New DataTable(gTableName)
            For i = 0 To gColumnNames.Length - 1
                Dim lColumn = lTable.Columns.Add(gColumnNames(i), Type.GetType(gColumnTypes(i)))
                lColumn.AllowDBNull = gAllowDBNull(i)
                ' MaxLength is restored only for String columns, because DataColumn rejects it on
                ' other types.
                If lColumn.DataType Is GetType(String) Then lColumn.MaxLength = gMaxLength(i)
            Next
            ' BeginLoadData suspends notifications and constraint checks during the bulk load.
            ' LoadDataRow with True leaves each row Unchanged, as if freshly filled.
            lTable.BeginLoadData()
            For Each lRow In gRows
                lTable.LoadDataRow(lRow, True)
            Next
            lTable.EndLoadData()
            Return lTable
        End Function
    End Class

    <Serializable()>
    Public Class DataSetSurrogate
        Private ReadOnly gDataSetName As String
        Private ReadOnly gTables As New List(Of DataTableSurrogate)

        Public Sub New(ByVal pDataSet As DataSet)
            gDataSetName = pDataSet.DataSetName
            For Each lTable As DataTable In pDataSet.Tables
                gTables.Add(New DataTableSurrogate(lTable))
            Next
        End Sub

        Public Function ConvertToDataSet() As DataSet
            Dim lDataSet As New DataSet(gDataSetName)
            For Each lTable In gTables
                Dim lNewTable = lTable.ConvertToDataTable()
                ' Unnamed result sets come back as Table, Table1, ... as SqlDataAdapter names them.
                If String.IsNullOrEmpty(lNewTable.TableName) OrElse lDataSet.Tables.Contains(lNewTable.TableName) Then
                    ' The new name is based on the number of tables already added. For example,
                    ' three unnamed tables become Table, Table1 and Table2, and a second table
                    ' named Orders becomes Table1.
                    lNewTable.TableName = "Table" & If(lDataSet.Tables.Count = 0, "", CStr(lDataSet.Tables.Count))
                End If
                lDataSet.Tables.Add(lNewTable)
            Next
            Return lDataSet
        End Function
    End Class

    ''' <summary>
    ''' A file in the file store between the chunk calls: the row it belongs to and, while it
    ''' is written, the server's temporary file that collects the chunks.
    ''' </summary>
    <Serializable()>
    Public Class FileStoreFileData
        ''' <summary>
        ''' Passed between the chunk calls. TempPath names the server's temporary file while the
        ''' chunks are collected.
        ''' </summary>
        Public Property ViewName As String
        Public Property PrimKey As String
        Public Property FileName As String
        Public Property FileSize As Long
        Public Property ConnectionString As String
        Public Property TempPath As String
    End Class

    ''' <summary>CRC-32 (IEEE 802.3, reflected, polynomial EDB88320) of a file.</summary>
    Public Class CRC32
        Private Shared ReadOnly gTable As UInteger() = CreateTable()

        Private Shared Function CreateTable() As UInteger()
            Dim lTable(255) As UInteger
            ' Each table entry is its byte value shifted right eight times, XOR-ing in the
            ' polynomial whenever the low bit is 1.
            For i As UInteger = 0 To 255
                Dim lValue = i
                For j = 0 To 7
                    lValue = If((lValue And 1UI) <> 0, (lValue >> 1) Xor &HEDB88320UI, lValue >> 1)
                Next
                lTable(i) = lValue
            Next
            Return lTable
        End Function

        Public Function GetCrc32(ByVal pFilePath As String) As Int32
            ' The register starts at all ones and is inverted again at the end, as CRC-32
            ' requires. An empty file therefore gives 0.
            Dim lCrc = &HFFFFFFFFUI
            Dim lBuffer(65535) As Byte
            Using lStream = File.OpenRead(pFilePath)
                Dim lRead = lStream.Read(lBuffer, 0, lBuffer.Length)
                Do While lRead > 0
                    For i = 0 To lRead - 1
                        ' The low byte of the register XOR the data byte selects a table entry,
                        ' which is XOR-ed with the register shifted right eight bits.
                        lCrc = gTable(CInt((lCrc Xor lBuffer(i)) And &HFFUI)) Xor (lCrc >> 8)
                    Next
                    lRead = lStream.Read(lBuffer, 0, lBuffer.Length)
                Loop
            End Using
            ' The unsigned result is returned with the same bits as an Int32, so values above
            ' &H7FFFFFFF come out negative. For example, "123456789" gives &HCBF43926, which
            ' returns as -873187034.
            Return BitConverter.ToInt32(BitConverter.GetBytes(lCrc Xor &HFFFFFFFFUI), 0)
        End Function
    End Class

End Namespace
