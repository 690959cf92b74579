' Lists every assembly loaded in the current application domain that has a file on disk, sorted
' into form, framework and system rows, and shows them in a grid. The list is built when the form
' loads and again on each refresh click. A right-click on the grid opens a menu that saves the
' grid's contents to a file in the chosen format.
Partial Public Class LoadedAssemblies
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Builds a new DataTable on every call and replaces the grid's data source, so a refresh shows
    ''' only the assemblies loaded at that moment.
    ''' </summary>
    Private Sub ListAssemblies(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cRefresh.Click, MyBase.Load

        Dim asmInfos As New System.Collections.Generic.List(Of String)
        Dim appInfos As New System.Collections.Generic.List(Of String)
        Dim frameworkInfos As New System.Collections.Generic.List(Of String)
        Dim dt As New DataTable

        dt.Columns.Add("Type", GetType(String))
        dt.Columns.Add("Assembly", GetType(String))

        For Each asm As System.Reflection.Assembly In AppDomain.CurrentDomain.GetAssemblies
            ' Dynamic assemblies (and, on .NET, those loaded from bytes, whose module name is
            ' "<Unknown>") have no file on disk, so they are skipped.
            If asm.IsDynamic OrElse asm.ManifestModule.Name.Equals("<Unknown>") Then Continue For

            ' CodeBase is a file URI, and LocalPath turns it into a plain file system path for the
            ' version and size lookups below.
            Dim _asmX As String = New Uri(asm.CodeBase).LocalPath
            Dim _FileVersionInfo As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(_asmX)
            Dim fi As New System.IO.FileInfo(_asmX)
            ' Length is in bytes, so 2048 bytes gives 2.0 KB; it is kept as a Double and formatted
            ' only for system rows.
            Dim FileSize As Double = fi.Length / 1024
            Dim Version As String = asm.GetName.Version.ToString
            Dim Name As String = asm.GetName.Name

            Dim newRow As DataRow = dt.NewRow

            ' A row counts as a form only if its file lies under the store's private bin path and
            ' its name starts with "App." or "Sys."; a "Braletix." name outside that rule falls to
            ' the framework branch.
            If _asmX.StartsWith(Braletix.Win.AssemblyLoader.AssemblyStore.PrivateBinPath) _
            AndAlso (Name.StartsWith("App.") OrElse Name.StartsWith("Sys.")) Then
                newRow("Type") = "Form List"
                ' Takes the version from the file name, not the assembly metadata:
                ' "App.Orders.v2.1.dll" becomes "App.Orders, Version=2.1".
                newRow("Assembly") = System.IO.Path.GetFileNameWithoutExtension(_asmX).Replace(".v", ", Version=")
            ElseIf Name.StartsWith("Braletix.") Then
                newRow("Type") = "Framework List"
                newRow("Assembly") = _
                    String.Format("{0}, Version={1}, File Version={2}", _
                                  Name, _
                                  Version, _
                                  _FileVersionInfo.FileVersion)
            Else
                newRow("Type") = "System List"
                ' The custom format rounds the size to whole kilobytes and separates digit groups
                ' with spaces.
                newRow("Assembly") = String.Format("{0}, Version={1}, File Version={2}, File Size={3}", _
                               Name, Version, _FileVersionInfo.FileVersion, FileSize.ToString("# ### ###") & " KB")
            End If

            dt.Rows.Add(newRow)
        Next

        cAssemblyGrid.DataSource = dt

        ' Called after binding so that any grouping on the view opens with all groups expanded.
        cAssemblyGridView.ExpandAllGroups()

    End Sub

    Private Sub cAssemblyGridView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cAssemblyGridView.MouseUp
        ' Cursor.Position is in screen coordinates, which is what the popup needs.
        If e.Button = Windows.Forms.MouseButtons.Right Then cMenu.ShowPopup(Windows.Forms.Cursor.Position)
    End Sub

    ''' <summary>
    ''' One handler serves all five export items and picks the export by the item's Name, so each
    ''' item's Name must match a Case below.
    ''' </summary>
    Private Sub cMenu_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles cMHT.ItemClick, cPDF.ItemClick, cHTML.ItemClick, cExcel.ItemClick, cTXT.ItemClick
        Select Case e.Item.Name
            Case "cExcel"
                Dim frm As New System.Windows.Forms.SaveFileDialog
                frm.Filter = "*.xls|*.xls"
                ' If the dialog is cancelled, nothing is written.
                If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    cAssemblyGridView.ExportToXls(frm.FileName)
                End If
            Case "cPDF"
                Dim frm As New System.Windows.Forms.SaveFileDialog
                frm.Filter = "*.pdf|*.pdf"
                If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    cAssemblyGridView.ExportToPdf(frm.FileName)
                End If
            Case "cHTML"
                Dim frm As New System.Windows.Forms.SaveFileDialog
                frm.Filter = "*.html|*.html"
                If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    cAssemblyGridView.ExportToHtml(frm.FileName)
                End If
            Case "cMHT"
                Dim frm As New System.Windows.Forms.SaveFileDialog
                frm.Filter = "*.mht|*.mht"
                If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    cAssemblyGridView.ExportToMht(frm.FileName)
                End If
            Case "cTXT"
                Dim frm As New System.Windows.Forms.SaveFileDialog
                frm.Filter = "*.txt|*.txt"
                If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                    cAssemblyGridView.ExportToText(frm.FileName)
                End If
        End Select
    End Sub

End Class
