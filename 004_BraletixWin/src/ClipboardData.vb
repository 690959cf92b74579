Imports System.IO
Imports System.Text
Imports System.Xml

''' <summary>
''' Copies rows of cells to and from the clipboard as an Excel "XML Spreadsheet" (with a
''' tab-separated text copy for other programs).
''' </summary>
Public NotInheritable Class ClipboardData

    Private Const cXmlFormat As String = "XML Spreadsheet"
    ''' <summary>
    ''' The same namespace is the default one and the ss prefix, so unprefixed elements and ss:
    ''' attributes both resolve to it.
    ''' </summary>
    Private Const cSpreadsheetNs As String = "urn:schemas-microsoft-com:office:spreadsheet"

    ''' <summary>
    ''' Only shared members are used, so no instance is created.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>Puts Header (when not Nothing, a row of cells) and Rows on the clipboard.</summary>
    Public Shared Sub SetXmlSpreadsheet(ByVal Header As Object, ByVal Rows As List(Of Object()))
        Dim lRows As New List(Of Object())
        ' Only an Object() header adds a row, and Nothing or any other value adds none. A Nothing
        ' Rows then gives a header-only or empty table.
        If TypeOf Header Is Object() Then lRows.Add(CType(Header, Object()))
        If Rows IsNot Nothing Then lRows.AddRange(Rows)

        Dim lXml As New StringBuilder
        ' ReadSpreadsheet looks up Worksheet, Table, Row and Cell under this namespace, which the
        ' unprefixed elements get through the default declaration.
        lXml.Append("<?xml version=""1.0""?><Workbook xmlns=""").Append(cSpreadsheetNs).Append(""" xmlns:ss=""").Append(cSpreadsheetNs).Append("""><Worksheet ss:Name=""Sheet1""><Table>")
        Dim lText As New StringBuilder
        For Each lRow As Object() In lRows
            lXml.Append("<Row>")
            For i As Integer = 0 To lRow.Length - 1
                Dim lValue As Object = lRow(i)
                ' CellType and CellText must agree on each value, for example True gives Type
                ' Boolean with text 1.
                lXml.Append("<Cell><Data ss:Type=""").Append(CellType(lValue)).Append(""">").Append(Security.SecurityElement.Escape(CellText(lValue))).Append("</Data></Cell>")
                If i > 0 Then lText.Append(vbTab)
                ' The text copy uses the value's own string, not CellText, and DBNull becomes
                ' empty. Line breaks and tabs become spaces so each row stays one line with the
                ' same cell count, for example a tab-b becomes "a b".
                lText.Append(Convert.ToString(If(IsDBNull(lValue), Nothing, lValue)).Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbTab, " "))
            Next
            lXml.Append("</Row>")
            lText.Append(vbCrLf)
        Next
        lXml.Append("</Table></Worksheet></Workbook>")

        Dim lData As New DataObject
        ' The XML goes on the clipboard as a UTF-8 stream, the form GetXmlSpreadsheet reads back
        ' as a Stream.
        lData.SetData(cXmlFormat, New MemoryStream(Encoding.UTF8.GetBytes(lXml.ToString)))
        lData.SetData(DataFormats.UnicodeText, lText.ToString)
        lData.SetData(DataFormats.Text, lText.ToString)
        ' True keeps the data on the clipboard after the application exits.
        Clipboard.SetDataObject(lData, True)
    End Sub

    ''' <summary>
    ''' The rows of cells on the clipboard: from an XML Spreadsheet when there is one, else from
    ''' tab-separated text; Nothing when the clipboard holds neither.
    ''' </summary>
    Public Shared Function GetXmlSpreadsheet() As List(Of Object())
        Dim lData As IDataObject = Clipboard.GetDataObject
        If lData Is Nothing Then Return Nothing
        If lData.GetDataPresent(cXmlFormat) Then
            Dim lStream As Stream = TryCast(lData.GetData(cXmlFormat), Stream)
            ' A spreadsheet format that is not a Stream falls through to the text path.
            If lStream IsNot Nothing Then Return ReadSpreadsheet(lStream)
        End If
        If lData.GetDataPresent(DataFormats.UnicodeText) OrElse lData.GetDataPresent(DataFormats.Text) Then
            ' UnicodeText is preferred, and Text is used only when UnicodeText gives Nothing.
            Dim lText As String = CStr(If(lData.GetData(DataFormats.UnicodeText), lData.GetData(DataFormats.Text)))
            If lText Is Nothing Then Return Nothing
            Dim lRows As New List(Of Object())
            ' CRLF is turned into LF so both line endings split the same way.
            Dim lLines As String() = lText.Replace(vbCrLf, vbLf).Split(ChrW(10))
            For i As Integer = 0 To lLines.Length - 1
                ' The text ends with a line break, which gives no row.
                If i = lLines.Length - 1 AndAlso lLines(i).Length = 0 Then Exit For
                Dim lParts As String() = lLines(i).Split(ChrW(9))
                ' Cells on this path stay strings with no type conversion, and an empty line gives
                ' one empty-string cell.
                Dim lCells(lParts.Length - 1) As Object
                Array.Copy(lParts, lCells, lParts.Length)
                lRows.Add(lCells)
            Next
            Return lRows
        End If
        Return Nothing
    End Function

    Private Shared Function ReadSpreadsheet(ByVal Stream As Stream) As List(Of Object())
        Dim lDoc As New XmlDocument
        lDoc.Load(Stream)
        Dim lNs As New XmlNamespaceManager(lDoc.NameTable)
        lNs.AddNamespace("ss", cSpreadsheetNs)
        Dim lRows As New List(Of Object())
        ' Only the first matching table is read, and a missing table gives an empty list, not
        ' Nothing.
        Dim lTable As XmlNode = lDoc.SelectSingleNode("//ss:Worksheet/ss:Table", lNs)
        If lTable Is Nothing Then Return lRows
        For Each lRow As XmlElement In lTable.SelectNodes("ss:Row", lNs)
            Dim lCells As New List(Of Object)
            For Each lCell As XmlElement In lRow.SelectNodes("ss:Cell", lNs)
                ' ss:Index skips empty cells.
                Dim lIndex As String = lCell.GetAttribute("Index", cSpreadsheetNs)
                If lIndex.Length > 0 Then
                    ' Index is 1-based. For example, with one cell already read, Index 4 pads two
                    ' Nothings, so the cell lands at position 3, the fourth column.
                    While lCells.Count < CInt(lIndex) - 1
                        lCells.Add(Nothing)
                    End While
                End If
                ' A cell without a Data element becomes Nothing.
                Dim lDataNode As XmlElement = CType(lCell.SelectSingleNode("ss:Data", lNs), XmlElement)
                lCells.Add(If(lDataNode Is Nothing, Nothing, CellValue(lDataNode.GetAttribute("Type", cSpreadsheetNs), lDataNode.InnerText)))
            Next
            lRows.Add(lCells.ToArray)
        Next
        Return lRows
    End Function

    Private Shared Function CellType(ByVal Value As Object) As String
        If TypeOf Value Is Boolean Then Return "Boolean"
        If TypeOf Value Is DateTime Then Return "DateTime"
        If TypeOf Value Is Byte OrElse TypeOf Value Is Short OrElse TypeOf Value Is Integer OrElse TypeOf Value Is Long _
            OrElse TypeOf Value Is Single OrElse TypeOf Value Is Double OrElse TypeOf Value Is Decimal Then Return "Number"
        ' Every other value, including Nothing and DBNull, is typed String.
        Return "String"
    End Function

    Private Shared Function CellText(ByVal Value As Object) As String
        If Value Is Nothing OrElse IsDBNull(Value) Then Return ""
        ' The invariant ISO-like format is the one CellValue parses back with InvariantCulture.
        If TypeOf Value Is DateTime Then Return CDate(Value).ToString("yyyy-MM-ddTHH:mm:ss.fff", Globalization.CultureInfo.InvariantCulture)
        If TypeOf Value Is Boolean Then Return If(CBool(Value), "1", "0")
        ' The invariant culture keeps the decimal point a period, which matches the invariant
        ' parse in CellValue.
        If TypeOf Value Is IFormattable Then Return CType(Value, IFormattable).ToString(Nothing, Globalization.CultureInfo.InvariantCulture)
        Return Value.ToString
    End Function

    Private Shared Function CellValue(ByVal Type As String, ByVal Text As String) As Object
        Select Case Type
            Case "Number"
                Dim lNumber As Decimal
                ' Every Number comes back as a Decimal, so 3 returns 3D. Float also accepts
                ' exponents, for example 1E3 gives 1000.
                If Decimal.TryParse(Text, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, lNumber) Then Return lNumber
            Case "DateTime"
                Dim lDate As DateTime
                ' A number or date that does not parse falls through and returns the raw text.
                If DateTime.TryParse(Text, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, lDate) Then Return lDate
            Case "Boolean"
                ' Only "1" or "true" in any case gives True, and any other text gives False.
                Return Text = "1" OrElse Text.Equals("true", StringComparison.OrdinalIgnoreCase)
        End Select
        ' String and unknown types return the text unchanged.
        Return Text
    End Function
End Class
