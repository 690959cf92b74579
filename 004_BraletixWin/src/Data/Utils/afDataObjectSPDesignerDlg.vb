' A dialog that writes Visual Basic source for calling a chosen stored procedure. The constructor
' points the procedure picker at a system procedures view. Picking a procedure loads its
' parameters into a grid with two added editable columns. On OK, the handler reads those rows and
' puts a Try/Catch block that creates, fills and runs the procedure call into the generated code
' box. gFieldList is filled by the selection handler, so OK reads whatever the last selection
' loaded.
Imports System.Text
Imports System.Windows.Forms
Imports Braletix.Common.Data

Namespace Data.Utils
Public Class afDataObjectSPDesignerDlg

    ''' <summary>
    ''' Parameter rows of the selected procedure plus the user's Variable and Value entries;
    ''' replaced on each new selection.
    ''' </summary>
    Dim gFieldList As DataTable

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The default columns are cleared first so the picker shows and returns only the procedure
        ' name, sorted ascending, with up to 1500 rows even at design time.
        cStoredProcedure.Properties.RecordSource.OrderByColumns.Clear()
        cStoredProcedure.Properties.RecordSource.SelectColumns.Clear()
        cStoredProcedure.Properties.RecordSource.SelectColumns.Add("name")
        cStoredProcedure.Properties.RecordSource.OrderByColumns.Add("name", Global.Braletix.Common.Data.Utils.eDescAsc.Asc)
        cStoredProcedure.Properties.RecordSource.ViewName = "sviw_System_Procedures"
        cStoredProcedure.Properties.RecordSource.IgnoreDesignTimeMaxRecords = True
        cStoredProcedure.Properties.RecordSource.MaxRecords = 1500
        cStoredProcedure.Properties.RecordSource.SelectColumns.ExcludePrimKey = True
        cStoredProcedure.Properties.ValueMember = "name"

    End Sub

    Private Sub cStoredProcedure_EditValueChangedAf(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ConvertEventArgs) Handles cStoredProcedure.EditValueChangedAf
        ' Only fills an empty name, so a name the user typed survives picking another procedure.
        If String.IsNullOrEmpty(cProcName.Text) Then cProcName.Text = e.Value("name")

        Dim lrs As New afRecordSource("sviw_System_ProceduresParameters")
        lrs.SelectColumns.Add("ParamName")
        lrs.SelectColumns.Add("TypeName")
        lrs.SelectColumns.Add("has_default_value")
        lrs.SelectColumns.Add("default_value")
        ' Single quotes are doubled to keep the name inside the SQL literal, e.g. O'Brien becomes
        ' 'O''Brien'.
        lrs.WhereClause = "ProcName = '" & Replace(Convert.ToString(e.Value("name")), "'", "''") & "'"

        gFieldList = afAccessLayer.GetData(lrs)
        ' The added columns start as DBNull in every row, which is why the OK handler tests
        ' IsDBNull before reading them.
        gFieldList.Columns.Add("Variable", GetType(Boolean))
        gFieldList.Columns.Add("Value", GetType(String))

        cProcParametersGrid.DataSource = gFieldList
    End Sub

    Private Sub cOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cOk.Click
        If Not String.IsNullOrEmpty(cStoredProcedure.EditValue) Then
            Try
                Dim sb As New System.Text.StringBuilder
                If String.IsNullOrEmpty(cProcName.Text) Then cProcName.Text = cStoredProcedure.EditValue

                sb.Append("Try" & vbCrLf & "Dim " & cProcName.Text & " As New Braletix.Common.Data.afProcedureCall(" & Chr(34) & cStoredProcedure.EditValue & Chr(34) & ")" & vbCrLf)
                For Each Row In gFieldList.Rows
                    ' When Variable is ticked, Value is written unquoted as an expression;
                    ' otherwise ConvertValue quotes it by SQL type. A row with no value and no
                    ' default gets an empty second argument to be filled in by hand, and a row
                    ' with a default is left out.
                    If Not IsDBNull(Row("value")) AndAlso Not String.IsNullOrEmpty(Row("value")) Then
                        If Not IsDBNull(Row("Variable")) AndAlso Row("Variable") Then
                            sb.Append(cProcName.Text & ".Parameters.Add(" & Chr(34) & Row("ParamName") & Chr(34) & ", " & Row("Value") & ")" & vbCrLf)
                        Else
                            sb.Append(cProcName.Text & ".Parameters.Add(" & Chr(34) & Row("ParamName") & Chr(34) & ", ")
                            sb.Append(ConvertValue(Row("Value"), Row("TypeName")) & ")" & vbCrLf)
                        End If
                    ElseIf Not Row("has_default_value") Then
                        sb.Append(cProcName.Text & ".Parameters.Add(" & Chr(34) & Row("ParamName") & Chr(34) & ",  )" & vbCrLf)
                    End If
                Next
                sb.Append("Braletix.Common.Data.afAccessLayer.ExecProcedure(" & cProcName.Text & ")")
                sb.Append(Chr(13) & Chr(10) & "Catch ex As Exception" & vbCrLf)
                sb.Append(" CR3.HandleException(ex)" & vbCrLf)
                sb.Append("End Try")
                cGeneratedcode.EditValue = sb.ToString
            Catch ex As System.Exception
                CR3.HandleException(ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' String-like types become quoted literals with embedded quotes doubled, e.g. a"b gives
    ''' "a""b". Other types, such as an int 42, pass through as 42.
    ''' </summary>
    Private Function ConvertValue(ByVal pValue As String, ByVal pType As String) As String
        Select Case pType
            Case "uniqueidentifier"
                Return Chr(34) & "{" & pValue & "}" & Chr(34)
            Case "varchar", "nchar", "ntext", "sysname", "xml"
                Return Chr(34) & Replace(pValue, Chr(34), Chr(34) & Chr(34)) & Chr(34)
            Case "nvarchar"
                Return Chr(34) & Replace(pValue, Chr(34), Chr(34) & Chr(34)) & Chr(34)
            Case "char"
                Return Chr(34) & Replace(pValue, Chr(34), Chr(34) & Chr(34)) & Chr(34)
            Case "text"
                Return Chr(34) & Replace(pValue, Chr(34), Chr(34) & Chr(34)) & Chr(34)
            Case Else
                Return pValue
        End Select
    End Function

End Class
End Namespace
