' Provides a filter editor dialog whose columns come from a field-alias table loaded per view.
' Users build filters with translated field names, while callers get and set filters with the
' underlying field names. Setting ViewName drops the cached alias table, and GetFilterColumns
' reloads it once per view, limited to the fields listed in GridColumns. The FilterString setter
' rewrites [FieldName] tokens to [FieldAlias] for display, and the getter rewrites them back. On
' Load, LoadFiltersAndFields clears the column menu and adds filter columns from the alias rows,
' choosing a lookup, date, check or text editor from each row's value list and data type.
Imports DevExpress.XtraEditors.Filtering
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.Data.Filtering.Helpers
Imports System.Reflection

Public Class afGridFilterEditorDlg

    Private gViewName As String
    Private gFilterString As String
    Private gFilterName As String
    Private gDefaultFilter As String
    Private gGridColumns As String
    Private gForm As String
    Private gProjectName As String
    Private gLoadingCompleted As Object = False
    Private gIsFilterSaved As Object = False

    ''' <summary>
    ''' Cached result of the alias query, one row per field; Nothing means GetFilterColumns must
    ''' load it again.
    ''' </summary>
    Private gFieldAliases As DataTable

    Public Property ViewName() As String
        Get
            Return gViewName
        End Get
        Set(ByVal value As String)
            gViewName = value
            ' Clearing the cache forces the next GetFilterColumns call to query the aliases for
            ' the new view.
            gFieldAliases = Nothing

        End Set
    End Property

    Public Property DefaultFilter() As String
        Get
            Return gDefaultFilter
        End Get
        Set(ByVal value As String)
            gDefaultFilter = value
        End Set
    End Property

    Public Property GridColumns() As String
        Get
            Return gGridColumns
        End Get
        Set(ByVal value As String)
            gGridColumns = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the alias-form string stored when FilterString was last set; later edits in the
    ''' control do not change it.
    ''' </summary>
    Public ReadOnly Property LocalizedFilterString() As String
        Get
            Return gFilterString
        End Get

    End Property

    Public Property FilterString() As String
        Get
            ' Each alias row's [FieldAlias] token is replaced with its [FieldName], one row at a
            ' time in table order. For example, a field Name with alias Label turns "[Label] =
            ' 'x'" into "[Name] = 'x'". Without an alias table, the control's string is returned
            ' unchanged.
            Dim s As String = cFilterControl.FilterString

            'Workaround for language dependent filter. 
            'On save: convert names with translation back to names with english alias
            Dim r As DataRow
            If Not gFieldAliases Is Nothing Then
                For Each r In gFieldAliases.Rows
                    s = s.Replace("[" + r.Item("FieldAlias") + "]", "[" + r.Item("FieldName") + "]")
                Next
            End If

            Return s
        End Get
        Set(ByVal value As String)

            ' A Nothing value leaves both the stored string and the control untouched.
            If value Is Nothing Then
                Return
            End If

            ' Loads the alias table first, so the translation below works even when the setter is
            ' called before the dialog's Load event.
            GetFilterColumns()

            'On Open: convert names with english alias to names with translation based on datatable (containing fields with translation)
            Dim s As String = value
            Dim r As DataRow
            If Not gFieldAliases Is Nothing Then
                For Each r In gFieldAliases.Rows
                    s = s.Replace("[" + r.Item("FieldName") + "]", "[" + r.Item("FieldAlias") + "]")
                Next
            End If

            gFilterString = s

            Me.cFilterControl.FilterString = s

        End Set
    End Property

    Private Sub cCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cOk.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub afGridFilterEditorDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        LoadFiltersAndFields()
    End Sub

    Private Sub GetFilterColumns()

        ' Queries only when a view name is set and no table is cached, so repeated calls for the
        ' same view reuse the first result.
        If Not String.IsNullOrEmpty(gViewName) AndAlso gFieldAliases Is Nothing Then

            Dim whereclause As String = ""
            whereclause = GenerateColumnWhereClause()

            Dim d As Braletix.Win.Data.afCurrentDB = New Braletix.Win.Data.afCurrentDB
            ' Rows are matched by DBObjectID equal to the view name (quotes doubled for the SQL
            ' literal) plus the field-list clause, and are ordered by FieldName.
            gFieldAliases = d.GetData("sviw_Database_MY_FieldsWithAlias", "FieldAlias, UICulture, DBObjectID, FieldName, DataType, ValueListRecordSource, ValueListValueMember", _
              "DBObjectID = '" + Me.ViewName.Replace("'", "''") + "'" + whereclause, "FieldName")

        End If

    End Sub

    ''' <summary>
    ''' Builds the field-list clause from the pipe-separated GridColumns, which must not be Nothing;
    ''' "Name|City" gives " AND FieldName in ('Name', 'City')". The leading space separates it from
    ''' the DBObjectID literal it is appended to. An empty GridColumns still splits into one empty
    ''' item and gives " AND FieldName in ('')".
    ''' </summary>
    Private Function GenerateColumnWhereClause() As String

        Dim whereclause As String = "AND 1=1"
        Dim arGridColumns As String() = Me.GridColumns.Split("|")
        Dim i As Integer
        Dim Prefix As Boolean = False

        If arGridColumns.Length > 0 Then

            whereclause = " AND FieldName in ("

            For i = 0 To arGridColumns.Length - 1
                ' Prefix is False only for the first item, so a comma goes before each later item.
                If Prefix Then
                    whereclause += ", '" + arGridColumns(i).Replace("'", "''") + "'"
                Else
                    whereclause += "'" + arGridColumns(i).Replace("'", "''") + "'"
                End If

                Prefix = True

            Next

            whereclause += ")"

        End If

        Return whereclause

    End Function

    ''' <summary>
    ''' Public so callers can rebuild the columns after changing ViewName or GridColumns, as Clear
    ''' does. Any error is passed to CR3.HandleException, and gLoadingCompleted is then not set to
    ''' True.
    ''' </summary>
    Public Sub LoadFiltersAndFields()

        Dim r As DataRow
        Dim ColName As String
        Dim ColType As Type

        Try

            ClearColumnMenu()
            GetFilterColumns()


            If Not gFieldAliases Is Nothing Then

                For Each r In gFieldAliases.Rows

                    'create column
                    ColName = r.Item("FieldAlias").ToString()

                    ' SQL type names map to .NET types for the filter column: "numeric" becomes
                    ' Double, "bit" becomes Int32, and unknown names fall back to String.
                    Select Case r.Item("DataType").ToString()
                        Case "nvarchar"
                            ColType = GetType(System.String)
                        Case "varchar"
                            ColType = GetType(System.String)
                        Case "datetime"
                            ColType = GetType(System.DateTime)
                        Case "decimal", "numeric", "float"
                            ColType = GetType(System.Double)
                        Case "int", "bit"
                            ColType = GetType(System.Int32)
                        Case Else
                            ColType = GetType(System.String)
                    End Select

                    ' A non-null but empty ValueListRecordSource adds no filter column at all for
                    ' that field.
                    If Not IsDBNull(r.Item("ValueListRecordSource")) Then

                        Dim s As String = r.Item("ValueListRecordSource")
                        If Not String.IsNullOrEmpty(s) Then
                            Try

                                Dim rep As Braletix.Win.Controls.Utils.afGridLookup.afGridLookupRepositoryItem = New Braletix.Win.Controls.Utils.afGridLookup.afGridLookupRepositoryItem

                                ' The stored record source is deserialized, its primary key column
                                ' is excluded, and its row limit is set to -1 for the lookup.
                                rep.RecordSource = Braletix.Common.Serialization.DeSerializeObject(s, GetType(Braletix.Common.Data.afRecordSource))
                                rep.RecordSource.SelectColumns.ExcludePrimKey = True
                                rep.RecordSource.MaxRecords = -1

                                Dim c As Braletix.Common.Data.Columns.afSelectColumn
                                Dim n As String
                                ' Each lookup column is fixed at width 45, so the popup width is
                                ' 45 times the column count, for example 135 for three columns.
                                ' The value member is set to the column whose alias, or name if it
                                ' has no alias, matches the field alias ignoring case.
                                For Each c In rep.RecordSource.SelectColumns
                                    n = IIf(String.IsNullOrEmpty(c.FieldAlias), c.Name, c.FieldAlias)
                                    If n.Equals(ColName, StringComparison.InvariantCultureIgnoreCase) Then
                                        rep.ValueMember = ColName
                                    End If
                                    c.DisplayWidth = 45
                                Next
                                rep.ForceReloadPopup = True
                                rep.PopUpWidth = 45 * rep.RecordSource.SelectColumns.Count
                                cFilterControl.FilterColumns.Add(New UnboundFilterColumn(ColName, ColName, ColType, rep, FilterColumnClauseClass.String))

                            Catch ex As Exception
                                ' A failure here skips only this field; the loop continues with
                                ' the next alias row.
                                CR3.HandleException(ex)
                            End Try
                        End If

                    Else
                        If ColType Is GetType(System.DateTime) Then

                            Dim rep As RepositoryItemDateEdit = New RepositoryItemDateEdit()

                            cFilterControl.FilterColumns.Add(New UnboundFilterColumn(ColName, ColName, ColType, rep, FilterColumnClauseClass.Generic))

                        ElseIf r.Item("DataType").ToString = "bit" Then
                            'DataType bit:
                            '0 nCheckState represents the uncheck state.
                            '1 nCheckState represents the check state.
                            '2 nCheckState represents the null state. 
                            'For details, see the RepositoryItemCheckEdit.ThreeState property.

                            Dim rep As RepositoryItemCheckEdit = New RepositoryItemCheckEdit()

                            ' Null values are shown as unchecked in the check editor.
                            rep.NullStyle = StyleIndeterminate.Unchecked

                            cFilterControl.FilterColumns.Add(New UnboundFilterColumn(ColName, ColName, ColType, rep, FilterColumnClauseClass.Generic))


                        Else
                            cFilterControl.FilterColumns.Add(New UnboundFilterColumn(ColName, ColName, ColType, New RepositoryItemTextEdit(), FilterColumnClauseClass.String))
                        End If
                    End If

                Next

            End If

            gLoadingCompleted = True

        Catch ex As Exception
            CR3.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Calls the filter control's non-public ClearColumnMenu through reflection. If the library has
    ''' no such method, GetMethod returns Nothing and Invoke throws, which LoadFiltersAndFields
    ''' catches.
    ''' </summary>
    Public Sub ClearColumnMenu()

        Dim mt As Type
        Dim mi As MethodInfo

        mt = GetType(DevExpress.XtraEditors.Filtering.FilterControlViewInfo)
        mi = mt.GetMethod("ClearColumnMenu", BindingFlags.Instance Or BindingFlags.NonPublic)

        mi.Invoke(cFilterControl.FilterViewInfo, Nothing)

    End Sub


    ''' <summary>
    ''' Maps the value's text to a check state: True, Yes and 1 check; False, No and 0 uncheck;
    ''' anything else is indeterminate. Setting Handled stops the editor from applying its own
    ''' mapping.
    ''' </summary>
    Private Sub QueryCheckStateByValue(ByVal sender As Object, ByVal e As DevExpress.XtraEditors.Controls.QueryCheckStateByValueEventArgs)

        Dim s As String = e.Value.ToString()

        Select Case s

            Case "True", "Yes", "1"
                e.CheckState = CheckState.Checked

            Case "False", "No", "0"
                e.CheckState = CheckState.Unchecked

            Case Else
                e.CheckState = CheckState.Indeterminate

        End Select

        e.Handled = True

        'http://www.devexpress.com/Support/Center/KB/p/A2416.aspx

    End Sub

    ''' <summary>
    ''' Setting ViewName to an empty string drops the alias table, and GetFilterColumns then skips
    ''' the query, so the reload leaves the control with no filter columns.
    ''' </summary>
    Public Sub Clear()

        Me.cFilterControl.FilterColumns.Clear()
        Me.ViewName = ""
        cFilterControl.FilterString = ""
        LoadFiltersAndFields()

    End Sub
End Class
