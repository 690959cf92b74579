' Defines a grid lookup editor repository item that registers itself under a custom editor name
' and keeps edit values aligned with the value column of its lookup table. When the item is
' attached to a grid column through Connect, it hooks the CustomRowCellEdit event of the grid's
' first view. OnDataBindGridControl then rewrites each non-null cell in that column to the
' matching ValueMember value from the lookup DataTable. RaiseEditValueChangedCore does the same
' lookup for the editor's own value before the base event fires. Both paths expect DataSource to
' be an afDataObject wrapping a DataTable, and they filter it with a quoted string expression on
' ValueMember.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Drawing
Imports DevExpress.XtraEditors.ViewInfo
Imports DevExpress.XtraEditors.Registrator
Imports DevExpress.XtraEditors.Repository
Imports Braletix.Win.Data
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports System.Data
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Web
Imports Braletix.Win.Controls.Utils.afGrid
Imports Braletix.Win.Controls.Utils.afBandedGrid
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid

Namespace Controls.Utils.afGridLookupEdit
    ' This class defines the editor's repository item. 
    <UserRepositoryItem("RegisterCustomEdit")> _
    Public Class afGridLookupEditRepositoryItem
        Inherits RepositoryItemGridLookUpEdit

        ''' <summary>
        ''' Key under which the editor is registered; EditorTypeName returns the same string, so the
        ''' registry entry and the repository item stay paired.
        ''' </summary>
        Public Const CustomPopupEditName As String = "afGridLookupEdit"
        ''' <summary>
        ''' Column passed to Connect; OnDataBindGridControl compares its Name with the column of
        ''' each cell event, so cells match even when ColumnEdit is another item instance.
        ''' </summary>
        Private gGridColumn As GridColumn

        Public Sub New()
            MyBase.New()
            ' Standard keeps the text box visible and editable; the shadowed TextEditStyle
            ' declares this same value as its default.
            MyBase.TextEditStyle = TextEditStyles.Standard
            MyBase.NullText = Nothing
        End Sub

        <Category("Behavior"), Description("Gets or sets whether the text box is visible and enabled."), DefaultValue(TextEditStyles.Standard)> _
        Public Shadows Property TextEditStyle() As TextEditStyles
            Get
                Return MyBase.TextEditStyle
            End Get
            Set(ByVal value As TextEditStyles)
                MyBase.TextEditStyle = value
            End Set
        End Property


        ' Registers the custom editor and its repository item.
        Shared Sub New()
            ' A shared constructor runs once, before the first instance or shared member is used,
            ' so the editor is registered before anything can look it up by name.
            RegisterCustomEdit()
        End Sub
        Public Shared Sub RegisterCustomEdit()
            EditorRegistrationInfo.Default.Editors.Add( _
            New EditorClassInfo( _
            CustomPopupEditName, _
            GetType(Braletix.Win.Controls.afGridLookupEdit), _
            GetType(afGridLookupEditRepositoryItem), _
            GetType(GridLookUpEditBaseViewInfo), _
            New ButtonEditPainter, _
            True _
            ) _
            )
        End Sub

        ' Returns the editor's name.
        Public Overrides ReadOnly Property EditorTypeName() As String
            Get
                Return CustomPopupEditName
            End Get
        End Property

        Protected Overrides Sub RaiseEditValueChangedCore(ByVal e As EventArgs)


            ' Without a data source there is nothing to look up, so only the base event is raised.
            If Me.DataSource IsNot Nothing Then
                Dim RowIndex As DataRow() = Nothing
                Try
                    ' Builds a filter such as ValueMember = 'O''Brien' for the value O'Brien;
                    ' doubling single quotes keeps the value one string literal. A DataSource that
                    ' is not an afDataObject over a DataTable throws here and falls into the
                    ' Catch.
                    RowIndex = CType(CType(Me.DataSource, afDataObject).DataSource, DataTable).Select(Me.ValueMember & " = '" & Convert.ToString(CType(Me.OwnerEdit, GridLookUpEdit).EditValue).Replace("'", "''") & "'")
                    ' Rewrites only when a row matched, the value is non-empty, and its text
                    ' differs from the matched row's first column; for example, an edit value of
                    ' "5" against a stored 5 is left alone.
                    If RowIndex.Length > 0 AndAlso Not String.IsNullOrEmpty(Convert.ToString(CType(Me.OwnerEdit, GridLookUpEdit).EditValue)) AndAlso Not Convert.ToString(CType(Me.OwnerEdit, GridLookUpEdit).EditValue).Equals(Convert.ToString(RowIndex(0)(0)), StringComparison.InvariantCulture) Then
                        ' Stores the ValueMember object from the matched row, so the editor holds
                        ' the table's own value type.
                        CType(Me.OwnerEdit, GridLookUpEdit).EditValue = RowIndex(0)(Me.ValueMember)
                    End If
                Catch ex As Exception
                    ' Any cast or filter failure clears the edit value instead of propagating.
                    CType(Me.OwnerEdit, GridLookUpEdit).EditValue = Nothing
                End Try

                MyBase.OnContainerLoaded()
            End If
            ' The base event is raised after alignment, so listeners see the adjusted value.
            MyBase.RaiseEditValueChangedCore(e)

        End Sub
        ''' <summary>
        ''' A connector that is not a GridColumn throws at the cast, so base Connect is skipped and
        ''' the exception goes to CR3.HandleException.
        ''' </summary>
        Public Overrides Sub Connect(ByVal connector As Object)
            Try


                Me.gGridColumn = CType(connector, GridColumn)
                If CType(connector, GridColumn).View IsNot Nothing Then
                    Dim GridCtrl As DevExpress.XtraGrid.GridControl = CType(connector, GridColumn).View.GridControl
                    ' Only the grid's first view is hooked, and only when it is an afGridView or
                    ' an afBandedGridView; other view types get no per-cell alignment.
                    If TypeOf GridCtrl.Views(0) Is afGridView Then
                        ' Removing before adding keeps a single subscription when Connect runs
                        ' again for the same grid, because delegates with the same target and
                        ' method compare equal.
                        RemoveHandler DirectCast(CType(GridCtrl, Braletix.Win.Controls.afGrid).Views(0), afGridView).CustomRowCellEdit, New DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventHandler(AddressOf OnDataBindGridControl)
                        AddHandler DirectCast(CType(GridCtrl, Braletix.Win.Controls.afGrid).Views(0), afGridView).CustomRowCellEdit, New DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventHandler(AddressOf OnDataBindGridControl)

                    ElseIf TypeOf GridCtrl.Views(0) Is afBandedGridView Then
                        RemoveHandler DirectCast(CType(GridCtrl, Braletix.Win.Controls.afGrid).Views(0), afBandedGridView).CustomRowCellEdit, New DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventHandler(AddressOf OnDataBindGridControl)
                        AddHandler DirectCast(CType(GridCtrl, Braletix.Win.Controls.afGrid).Views(0), afBandedGridView).CustomRowCellEdit, New DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventHandler(AddressOf OnDataBindGridControl)
                    End If
                End If

                MyBase.Connect(connector)
            Catch ex As Exception
                CR3.HandleException(ex)
            End Try
        End Sub

        Private Sub OnDataBindGridControl(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventArgs)
            Try
                ' Acts only for this item's column and only on data rows, since negative handles
                ' are not data rows. It also needs both member names set and a non-empty grid
                ' table, read through a late-bound DataSource.DataSource.Rows chain.
                If (e.Column.ColumnEdit Is Me OrElse e.Column.Name.Equals(Me.gGridColumn.Name, StringComparison.InvariantCultureIgnoreCase)) AndAlso Me.DataSource IsNot Nothing AndAlso e.RowHandle > -1 AndAlso Not String.IsNullOrEmpty(Me.ValueMember) AndAlso Not String.IsNullOrEmpty(Me.DisplayMember) AndAlso e.Column.View.GridControl.Views(0).DataSource.DataSource.Rows.Count > 0 Then
                    ' DBNull cells are skipped, so empty cells keep their null.
                    If Not TypeOf CType(e.Column.View.GridControl.Views(0), Object).GetRowCellValue(e.RowHandle, e.Column) Is DBNull Then
                        ' Same quoted-filter lookup as in RaiseEditValueChangedCore, keyed on the
                        ' cell value read back from the first view.
                        Dim RowIndex As DataRow() = CType(CType(Me.DataSource, afDataObject).DataSource, DataTable).Select(Me.ValueMember & " = '" & CType(e.Column.View.GridControl.Views(0), Object).GetRowCellValue(e.RowHandle, e.Column).ToString().Replace("'", "''") & "'")
                        ' Writes back only when the cell text differs from the matched ValueMember
                        ' text; after one write the values match, so later events for the cell do
                        ' not write again.
                        If RowIndex.Length > 0 AndAlso Not String.IsNullOrEmpty(Convert.ToString(e.CellValue)) AndAlso Not Convert.ToString(e.CellValue).Equals(Convert.ToString(RowIndex(0)(Me.ValueMember)), StringComparison.InvariantCulture) Then
                            e.Column.View.GridControl.Views(0).SetRowCellValue(e.RowHandle, e.Column, RowIndex(0)(Me.ValueMember))
                        End If
                        MyBase.OnContainerLoaded()
                    End If
                End If
            Catch ex As Exception
                CR3.HandleException(ex)
            End Try
        End Sub


        ' This handler is executed when the end-user presses a key.
        Private Sub afGridLookupEditRepositoryItem_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
            ' Checks whether the pressed key is DELETE and whether the editor is not read-only.
            ' If so, the editor value is cleared.
            If e.KeyCode = Keys.Delete AndAlso Not sender.Properties.ReadOnly Then
                ' The cleared value is an empty string rather than Nothing.
                sender.EditValue = ""
                ' Suppressing the key press stops Delete from also editing the text in the box.
                If e IsNot Nothing Then e.SuppressKeyPress = True
            End If
        End Sub


    End Class
End Namespace
