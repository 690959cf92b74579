' Turns the record source built in the designer control into Visual Basic statements that rebuild
' it, and shows them in the output box. The click handler reads the designed record source and
' writes one statement per setting. Each statement uses the object name as the variable.
' GetAggregate turns an aggregate number into its fully qualified enum name for the generated
' text.
Imports Braletix.Common
Imports Braletix.Common.Data
Imports Braletix.Common.Data.Columns
Imports Braletix.Win.Data

Namespace Data.Utils
Public Class afDataObjectRSDesignerDlg

    Private Sub cGenerate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cGenerate.Click
        Dim mrs As afRecordSource = cAfRecordSourceDesigner.GetRecordSourceWithValues
        Dim sb As New Text.StringBuilder
        Dim aggregates As New List(Of KeyValuePair(Of String, Integer))
        ' An empty object name falls back to the view name, and it is written back into the box so
        ' later clicks reuse it.
        If String.IsNullOrEmpty(cObjectName.Text) Then
            cObjectName.Text = mrs.ViewName
        End If
        ' The declaration is emitted first because every following statement refers to this
        ' variable.
        sb.Append("dim " & cObjectName.Text & " as new afRecordSource(""" & mrs.ViewName & """)" & ControlChars.NewLine)
        sb.Append(cObjectName.Text & ".UniqueTable = """ & mrs.UniqueTable & """" & ControlChars.NewLine)
        For Each s As afSelectColumn In mrs.SelectColumns
            sb.Append(cObjectName.Text & ".SelectColumns.add(""" & s.Name & """")
            ' An alias and an aggregate are never passed together to add. With an alias, the
            ' aggregate is queued and set later by a separate statement.
            If Not String.IsNullOrEmpty(s.FieldAlias) Then
                sb.Append(", """ & s.FieldAlias & """")
                If s.Aggregate > 0 Then
                    aggregates.Add(New KeyValuePair(Of String, Integer)(s.Name, s.Aggregate))
                End If
            Else
                If s.Aggregate > 0 Then
                    sb.Append(", " & GetAggregate(s.Aggregate))
                End If
            End If
            sb.Append(")" & ControlChars.NewLine)
        Next
        ' Deferred aggregates are looked up by column name, not alias. For example, column Total
        ' with alias T and SUM gives SelectColumns("Total").Aggregate =
        ' Braletix.Common.Data.Utils.Aggregates.SUM.
        For Each kvp As KeyValuePair(Of String, Integer) In aggregates
            sb.Append(cObjectName.Text & ".SelectColumns(""" & kvp.Key & """).Aggregate = " & GetAggregate(kvp.Value) & ControlChars.NewLine)
        Next
        For Each oc As afOrderByColumn In mrs.OrderByColumns
            sb.Append(cObjectName.Text & ".OrderByColumns.add(""" & oc.Name & """")
            sb.Append(", " & CStr(oc.Direction))
            sb.Append(")" & ControlChars.NewLine)
        Next
        For Each gc As afGroupByColumn In mrs.GroupByColumns
            sb.Append(cObjectName.Text & ".GroupByColumns.add(""" & gc.Name & """")
            sb.Append(")" & ControlChars.NewLine)
        Next
        If Not String.IsNullOrEmpty(mrs.WhereClause) Then
            sb.Append(cObjectName.Text & ".WhereClause = """ & mrs.WhereClause & """" & ControlChars.NewLine)
        End If
        If Not String.IsNullOrEmpty(mrs.FilterString) Then
            sb.Append(cObjectName.Text & ".FilterString = """ & mrs.FilterString & """" & ControlChars.NewLine)
        End If
        If mrs.DistinctRows Then : sb.Append(cObjectName.Text & ".DistinctRows =  true" & ControlChars.NewLine) : End If
        ' Only a positive limit is emitted; zero leaves MaxRecords out.
        If mrs.MaxRecords > 0 Then
            sb.Append(cObjectName.Text & ".MaxRecords = " & mrs.MaxRecords & ControlChars.NewLine)
        End If

        cGeneratedcode.Text = sb.ToString()
    End Sub

    ''' <summary>
    ''' Returns Nothing for any value outside the five listed aggregates.
    ''' </summary>
    Private Function GetAggregate(ByVal pAggregate As Integer) As String
        Dim retval As String
        Select Case pAggregate
            Case Global.Braletix.Common.Data.Utils.Aggregates.MAX : retval = "Braletix.Common.Data.Utils.Aggregates.MAX"
            Case Global.Braletix.Common.Data.Utils.Aggregates.MIN : retval = "Braletix.Common.Data.Utils.Aggregates.MIN"
            Case Global.Braletix.Common.Data.Utils.Aggregates.SUM : retval = "Braletix.Common.Data.Utils.Aggregates.SUM"
            Case Global.Braletix.Common.Data.Utils.Aggregates.AVG : retval = "Braletix.Common.Data.Utils.Aggregates.AVG"
            Case Global.Braletix.Common.Data.Utils.Aggregates.COUNT : retval = "Braletix.Common.Data.Utils.Aggregates.COUNT"
            Case Else
                retval = Nothing
        End Select
        Return retval

    End Function


End Class
End Namespace
