Imports System.Xml
Imports System.Xml.Linq
Imports System.Xml.Schema
Imports System.Xml.Serialization
Imports Braletix.Common.Data.Utils

Namespace Global.Braletix.Common.Data.Columns

    ''' <summary>
    ''' The XmlInclude attributes let XmlSerializer write and read the three subclasses wherever an
    ''' afColumn is declared.
    ''' </summary>
    <Serializable()>
    <XmlInclude(GetType(afSelectColumn)), XmlInclude(GetType(afOrderByColumn)), XmlInclude(GetType(afGroupByColumn))>
    Public Class afColumn
        Public Property Name As String

        ''' <summary>
        ''' Returns Name, which is Nothing until it is set.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    <Serializable()>
    Public Class afSelectColumn
        Inherits afColumn

        ''' <summary>The name the column is read under (Name AS FieldAlias).</summary>
        Public Property FieldAlias As String
        ''' <summary>
        ''' A new column reads as a nullable Unicode string until these are changed.
        ''' </summary>
        Public Property DataType As DbType = DbType.String
        ''' <summary>-1 is max.</summary>
        Public Property Size As Double
        Public Property Nullable As Boolean = True
        ''' <summary>0 none, else an Aggregates value.</summary>
        Public Property Aggregate As Integer
        Public Property DisplayWidth As Integer
        Public Property DisplayFormatType As Integer
        Public Property DisplayFormatString As String
        Public Property DisplayAlignment As Integer
        Public Property Hidden As Boolean

        ''' <summary>
        ''' XmlSerializer needs this parameterless constructor to deserialize a column.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(ByVal pName As String)
            Name = pName
        End Sub

        Public Sub New(ByVal pName As String, ByVal pFieldAlias As String)
            Name = pName
            FieldAlias = pFieldAlias
        End Sub
    End Class

    ''' <summary>
    ''' The columns to read; empty means all. PrimKey is read as well unless ExcludePrimKey.
    ''' Its XML holds the items and ExcludePrimKey.
    ''' </summary>
    <Serializable()>
    Public Class afSelectColumnCollection
        Implements IEnumerable(Of afSelectColumn), IXmlSerializable

        Public Property Items As New List(Of afSelectColumn)
        Public Property ExcludePrimKey As Boolean

        Default Public ReadOnly Property Item(ByVal pIndex As Integer) As afSelectColumn
            Get
                Return Items(pIndex)
            End Get
        End Property

        ''' <summary>
        ''' Lookup ignores case and returns the first match, or Nothing when there is none. For
        ''' example, "primkey" finds a column named "PrimKey".
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal pName As String) As afSelectColumn
            Get
                Return Items.Find(Function(c) String.Equals(c.Name, pName, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Public Sub Add(ByVal pColumn As afSelectColumn)
            Items.Add(pColumn)
        End Sub

        Public Sub Add(ByVal pName As String)
            Items.Add(New afSelectColumn(pName))
        End Sub

        Public Sub Add(ByVal pName As String, ByVal pFieldAlias As String)
            Items.Add(New afSelectColumn(pName, pFieldAlias))
        End Sub

        Public Sub Add(ByVal pName As String, ByVal pFieldAlias As String, ByVal pDataType As DbType)
            Items.Add(New afSelectColumn(pName, pFieldAlias) With {.DataType = pDataType})
        End Sub

        Public Sub AddRange(ByVal pNames() As String)
            For Each lName In pNames
                Add(lName)
            Next
        End Sub

        Public Sub Remove(ByVal pColumn As afSelectColumn)
            Items.Remove(pColumn)
        End Sub

        Public Sub Clear()
            Items.Clear()
        End Sub

        ''' <summary>
        ''' Uses the same case-insensitive lookup as Item(String).
        ''' </summary>
        Public Function Contains(ByVal pName As String) As Boolean
            Return Item(pName) IsNot Nothing
        End Function

        Public Function GetEnumerator() As IEnumerator(Of afSelectColumn) Implements IEnumerable(Of afSelectColumn).GetEnumerator
            Return Items.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function

        ''' <summary>
        ''' Built once and shared by every instance. ReadXml and WriteXml use it for each
        ''' afSelectColumn element.
        ''' </summary>
        Private Shared ReadOnly gItemSerializer As New XmlSerializer(GetType(afSelectColumn))

        Private Function GetSchema() As XmlSchema Implements IXmlSerializable.GetSchema
            Return Nothing
        End Function

        Private Sub ReadXml(ByVal pReader As XmlReader) Implements IXmlSerializable.ReadXml
            ' XNode.ReadFrom reads the whole current element and moves the reader past it, as
            ' IXmlSerializable.ReadXml must.
            Dim lElement = CType(XNode.ReadFrom(pReader), XElement)
            ' A missing ExcludePrimKey element is read as False, so XML written without it still
            ' loads.
            ExcludePrimKey = CBool(If(lElement.Element("ExcludePrimKey"), New XElement("ExcludePrimKey", False)))
            ' Items are cleared first, so reading replaces the contents instead of appending to
            ' them.
            Items.Clear()
            ' A missing Items element leaves the collection empty, which means all columns are
            ' read.
            If lElement.Element("Items") IsNot Nothing Then
                For Each lItem In lElement.Element("Items").Elements()
                    Items.Add(CType(gItemSerializer.Deserialize(lItem.CreateReader()), afSelectColumn))
                Next
            End If
        End Sub

        Private Sub WriteXml(ByVal pWriter As XmlWriter) Implements IXmlSerializable.WriteXml
            pWriter.WriteStartElement("Items")
            ' Each column is written as its own element inside Items, which ReadXml later
            ' deserializes one child at a time.
            For Each lItem In Items
                gItemSerializer.Serialize(pWriter, lItem)
            Next
            pWriter.WriteEndElement()
            ' XmlConvert writes "true"/"false", the form the XElement-to-Boolean conversion in
            ' ReadXml expects.
            pWriter.WriteElementString("ExcludePrimKey", XmlConvert.ToString(ExcludePrimKey))
        End Sub

        ''' <summary>
        ''' Joins the names with commas, for example "Id,Name". An empty collection gives "".
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Join(",", Items.Select(Function(c) c.Name))
        End Function
    End Class

    <Serializable()>
    Public Class afOrderByColumn
        Inherits afColumn

        ''' <summary>
        ''' Ascending unless set otherwise, so Add(name) sorts ascending.
        ''' </summary>
        Public Property Direction As eDescAsc = eDescAsc.Asc

        Public Sub New()
        End Sub

        Public Sub New(ByVal pName As String, ByVal pDirection As eDescAsc)
            Name = pName
            Direction = pDirection
        End Sub
    End Class

    <Serializable()>
    Public Class afOrderByColumnCollection
        Inherits List(Of afOrderByColumn)

        Public Overloads Sub Add(ByVal pName As String)
            Add(New afOrderByColumn(pName, eDescAsc.Asc))
        End Sub

        Public Overloads Sub Add(ByVal pName As String, ByVal pDirection As eDescAsc)
            Add(New afOrderByColumn(pName, pDirection))
        End Sub

        Default Public Overloads ReadOnly Property Item(ByVal pName As String) As afOrderByColumn
            Get
                ' Ignores case and returns Nothing when no column has that name.
                Return Find(Function(c) String.Equals(c.Name, pName, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

        Public Overloads Function Contains(ByVal pName As String) As Boolean
            Return Exists(Function(c) String.Equals(c.Name, pName, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Overrides Function ToString() As String
            ' Appends " DESC" only to descending columns. For example, Name ascending and Date
            ' descending give "Name,Date DESC".
            Return String.Join(",", Me.Select(Function(c) c.Name & If(c.Direction = eDescAsc.Desc, " DESC", "")))
        End Function
    End Class

    <Serializable()>
    Public Class afGroupByColumn
        Inherits afColumn
    End Class

End Namespace
