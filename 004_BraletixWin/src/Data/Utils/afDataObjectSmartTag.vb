' A dialog for editing a data object's settings: its record source, an optional master data
' object, the master/child field pairs that link the two, and a name. The constructor fills the
' master choices from the component collection, keeps the loaded record source and master, and
' restores existing link pairs into the two selected-field lists. On load it hands the record
' source to the record source control and fills the available field lists by querying the column
' names of the master view and of the view chosen in that control. The user moves fields between
' available and selected lists. OK rejects lists of unequal length; otherwise it writes
' RecordSource, LinkFields and ObjectName back and closes with DialogResult.OK, so callers read
' those properties afterwards.
Namespace Data.Utils
Public Class afDataObjectSmartTag
    Private gComponentCollection As ComponentModel.ComponentCollection
    Private gRecordSource As Global.Braletix.Common.Data.afRecordSource
    Private gMasterRecordSource As afDataObject
    Private gLinkFields As System.Collections.Generic.List(Of MasterChild)
    Private gObjectName As String

    ''' <summary>
    ''' Created lazily, so FillLinkedFields can Clear and Add without a null check; if the setter
    ''' stores Nothing, the next Get returns a fresh empty list.
    ''' </summary>
    Public Property LinkFields() As System.Collections.Generic.List(Of MasterChild)
        Get
            If gLinkFields Is Nothing Then
                gLinkFields = New Collections.Generic.List(Of MasterChild)
            End If
            Return gLinkFields
        End Get
        Set(ByVal value As System.Collections.Generic.List(Of MasterChild))
            gLinkFields = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the record source loaded in the constructor until OK replaces it with the one read
    ''' back from the record source control; Cancel leaves the loaded value.
    ''' </summary>
    Public Property RecordSource() As Global.Braletix.Common.Data.afRecordSource
        Get
            Return gRecordSource
        End Get
        Set(ByVal value As Global.Braletix.Common.Data.afRecordSource)
            gRecordSource = value
        End Set
    End Property

    ''' <summary>
    ''' Follows the master combo: the chosen data object, or Nothing when "(none)" or no master is
    ''' selected.
    ''' </summary>
    Public Property MasterRecordSource() As afDataObject
        Get
            Return gMasterRecordSource
        End Get
        Set(ByVal value As afDataObject)
            gMasterRecordSource = value
        End Set
    End Property

    Public Property ObjectName() As String
        Get
            Return gObjectName
        End Get
        Set(ByVal value As String)
            gObjectName = value
        End Set

    End Property

    ''' <summary>
    ''' InitializeComponent must run first because the next steps fill controls it creates. Link
    ''' pairs are added to both selected lists in the same order, so index i of each list forms pair
    ''' i again, which is the pairing FillLinkedFields relies on.
    ''' </summary>
    Public Sub New(ByVal pafDataObject As afDataObject, ByVal pComponentCollection As ComponentModel.ComponentCollection, ByVal pObjectName As String)
        InitializeComponent()
        LoadMasterRecordData(pComponentCollection)
        gRecordSource = pafDataObject.LoadRecordSourceFromXML
        gMasterRecordSource = pafDataObject.MasterDataSource
        gObjectName = pObjectName
        If Not pafDataObject.LinkFields Is Nothing Then
            For i As Integer = 0 To pafDataObject.LinkFields.Length - 1
                cSelectedMasterFields.Items.Add(pafDataObject.LinkFields(i).Master)
                cSelectedChildFields.Items.Add(pafDataObject.LinkFields(i).Child)
            Next
        End If
    End Sub

    Private Sub SmartTag_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        AfRecordSourceControl1.RecordSource = gRecordSource
        AfRecordSourceControl1.Initialize()
        cObjectName.Text = ObjectName
        ' With a master, only the available lists are reloaded and the pairs restored by the
        ' constructor stay. Without one, the Nothing branch clears the selected lists as well,
        ' dropping those pairs.
        If Not gMasterRecordSource Is Nothing Then
            cMasterList.EditValue = gMasterRecordSource
            LoadDataIntoLists(gMasterRecordSource.RecordSource.ViewName)
        Else
            cMasterList.EditValue = Nothing
            LoadDataIntoLists(Nothing)
        End If

        ' Attached only after Initialize and after the name box is set. Only later changes to the
        ' view lookup overwrite the name typed or loaded here.
        AddHandler AfRecordSourceControl1.cSelectViewLookUp.EditValueChanged, AddressOf ViewChanged
    End Sub

    Private Sub cOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cOk.Click
        ' Unequal master and child lists are refused before anything is changed, so the dialog
        ' stays open with RecordSource and LinkFields as they were.
        If cSelectedMasterFields.Items.Count <> cSelectedChildFields.Items.Count Then
            Windows.Forms.MessageBox.Show("Can not add linked fields, number of items selected is not correct")
            Return
        End If
        RecordSource = AfRecordSourceControl1.GetRecordSourceWithValues
        FillLinkedFields()
        ObjectName = cObjectName.Text
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub cCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub cMasterList_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cMasterList.EditValueChanged
        ' The "(none)" entry is a plain string, so choosing it takes the Else branch, which clears
        ' the master and all four field lists.
        If TypeOf (DirectCast(sender, DevExpress.XtraEditors.ComboBoxEdit).SelectedItem) Is afDataObject Then
            MasterRecordSource = DirectCast(DirectCast(sender, DevExpress.XtraEditors.ComboBoxEdit).SelectedItem, afDataObject)
            LoadDataIntoLists(MasterRecordSource.RecordSource.ViewName)
        Else
            MasterRecordSource = Nothing
            LoadDataIntoLists(Nothing)
        End If
    End Sub

    Private Sub cAddMasterField_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles cAddMasterField.LinkClicked
        AddFromMasterField()
    End Sub

    Private Sub cRemoveMasterField_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles cRemoveMasterField.LinkClicked
        RemoveFromSelectedMasterField()
    End Sub

    Private Sub cChildFieldsAdd_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles cChildFieldsAdd.LinkClicked
        AddFromChildField()
    End Sub

    Private Sub cChildFieldsRemove_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles cChildFieldsRemove.LinkClicked
        RemoveFromSelectedChildField()
    End Sub

    ''' <summary>
    ''' Each selected available field is appended unless it is already in the list; both branches
    ''' together mean "add if absent". Example: selection {A, B} with list [A] gives [A, B]. The new
    ''' field's position decides which child field it is paired with.
    ''' </summary>
    Private Sub AddFromMasterField()
        Dim oSelectedItems As DevExpress.XtraEditors.BaseListBoxControl.SelectedItemCollection
        oSelectedItems = cMasterFields.SelectedItems
        For i As Integer = 0 To oSelectedItems.Count - 1
            If cSelectedMasterFields.Items.Count > 0 AndAlso Not cSelectedMasterFields.Items.Contains(oSelectedItems.Item(i)) Then
                cSelectedMasterFields.Items.Add(oSelectedItems.Item(i))
            ElseIf cSelectedMasterFields.Items.Count = 0 Then
                cSelectedMasterFields.Items.Add(oSelectedItems.Item(i))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Items are gathered first and then removed by value, because removing while walking
    ''' SelectedIndices would shift the remaining indices. Removing a master moves every later
    ''' master up one place, which changes their child partners at OK.
    ''' </summary>
    Private Sub RemoveFromSelectedMasterField()
        Dim iSelectedItems As New ArrayList
        For Each i As Integer In cSelectedMasterFields.SelectedIndices
            iSelectedItems.Add(cSelectedMasterFields.Items.Item(i))
        Next
        For Each Item As Object In iSelectedItems
            cSelectedMasterFields.Items.Remove(Item)
        Next

    End Sub
    ''' <summary>
    ''' Same rule as the master side: duplicates are skipped and new fields go to the end, which
    ''' sets their pairing position.
    ''' </summary>
    Private Sub AddFromChildField()
        Dim oSelectedItems As DevExpress.XtraEditors.BaseListBoxControl.SelectedItemCollection
        oSelectedItems = cChildFields.SelectedItems
        For i As Integer = 0 To oSelectedItems.Count - 1
            If Not cSelectedChildFields.Items.Contains(oSelectedItems.Item(i)) Then
                cSelectedChildFields.Items.Add(oSelectedItems.Item(i))
            End If
        Next
    End Sub
    Private Sub RemoveFromSelectedChildField()
        Dim iSelectedItems As New ArrayList
        For Each i As Integer In cSelectedChildFields.SelectedIndices
            iSelectedItems.Add(cSelectedChildFields.Items.Item(i))
        Next
        For Each Item As Object In iSelectedItems
            cSelectedChildFields.Items.Remove(Item)
        Next
    End Sub

    ''' <summary>
    ''' The child list shows columns of the view currently in the record source control's lookup;
    ''' the master list shows columns of pViewName. Each query reads "name" from the system columns
    ''' view, ordered by column_id, capped at 1500 rows. Single quotes are doubled for the SQL
    ''' literal, so O'Hara becomes 'O''Hara'. Changing the lookup later only updates the name box
    ''' through ViewChanged; the child list is refreshed only when this method runs again.
    ''' </summary>
    Private Sub LoadDataIntoLists(ByVal pViewName As String)
        If Not pViewName Is Nothing Then
            Dim oDataRecordSource As New Global.Braletix.Common.Data.afRecordSource
            oDataRecordSource.SelectColumns.Add("name")
            oDataRecordSource.OrderByColumns.Add("column_id", Global.Braletix.Common.Data.Utils.eDescAsc.Asc)
            oDataRecordSource.ViewName = "sviw_System_ViewsColumns"
            oDataRecordSource.MaxRecords = 1500
            oDataRecordSource.WhereClause = "ViewName='" & Replace(AfRecordSourceControl1.cSelectViewLookUp.Text, "'", "''") & "'"
            oDataRecordSource.IgnoreDesignTimeMaxRecords = True
            Dim oTable As DataTable = Nothing
            ' A failed query is ignored: oTable stays Nothing, so the list is cleared and left
            ' empty, with no message.
            Try
                oTable = Global.Braletix.Common.Data.afAccessLayer.GetData(oDataRecordSource)
            Catch ex As Exception
            End Try
            Dim aItem1 As DevExpress.XtraEditors.Controls.ListBoxItemCollection = cChildFields.Items
            aItem1.Clear()
            If Not oTable Is Nothing Then
                For Each colRow As DataRow In oTable.Rows
                    aItem1.Add(colRow("name").ToString)
                Next
            End If

            oDataRecordSource = New Global.Braletix.Common.Data.afRecordSource
            oDataRecordSource.SelectColumns.Add("name")
            oDataRecordSource.OrderByColumns.Add("column_id", Global.Braletix.Common.Data.Utils.eDescAsc.Asc)
            oDataRecordSource.ViewName = "sviw_System_ViewsColumns"
            oDataRecordSource.MaxRecords = 1500
            oDataRecordSource.WhereClause = "ViewName='" & Replace(pViewName, "'", "''") & "'"
            oDataRecordSource.IgnoreDesignTimeMaxRecords = True
            ' Reset so that a failed second query cannot leave the first query's rows in the
            ' master list.
            oTable = Nothing
            Try
                oTable = Global.Braletix.Common.Data.afAccessLayer.GetData(oDataRecordSource)
            Catch ex As Exception
            End Try
            Dim aItem2 As DevExpress.XtraEditors.Controls.ListBoxItemCollection = cMasterFields.Items
            aItem2.Clear()
            If Not oTable Is Nothing Then
                For Each colRow As DataRow In oTable.Rows
                    aItem2.Add(colRow("name").ToString)
                Next
            End If
        Else
            cMasterFields.Items.Clear()
            cChildFields.Items.Clear()
            cSelectedChildFields.Items.Clear()
            cSelectedMasterFields.Items.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Only afDataObject components are offered, in collection order. "(none)" is appended last,
    ''' and only when at least one was found, so with none the combo stays empty.
    ''' </summary>
    Private Sub LoadMasterRecordData(ByVal pComponentList As ComponentModel.ComponentCollection)
        With cMasterList.Properties
            For i As Integer = 0 To pComponentList.Count - 1
                If TypeOf pComponentList.Item(i) Is afDataObject Then
                    .Items.Add(pComponentList.Item(i))
                End If
            Next
            If .Items.Count > 0 Then .Items.Add("(none)")
        End With
    End Sub

    ''' <summary>
    ''' The list is rebuilt from scratch on every OK, using each item's ToString. Example: masters
    ''' [Id, Code] and children [ParentId, ParentCode] give the pairs (Id, ParentId) and (Code,
    ''' ParentCode).
    ''' </summary>
    Private Sub FillLinkedFields()
        LinkFields.Clear()
        If cSelectedMasterFields.Items.Count = cSelectedChildFields.Items.Count Then
            For i As Integer = 0 To cSelectedMasterFields.Items.Count - 1
                Dim linkItem As New MasterChild
                linkItem.Master = cSelectedMasterFields.Items.Item(i).ToString
                linkItem.Child = cSelectedChildFields.Items.Item(i).ToString
                LinkFields.Add(linkItem)
            Next
        Else
            ' Both lists are paired by position, so the nth master field links to the nth child
            ' field. cOk_Click refuses unequal lists first, so it never reaches this.
            Throw New Exception("Can not add linked fields, number of items selected is not correct")
        End If

    End Sub

    ''' <summary>
    ''' Copies the lookup's EditValue, the chosen view name, into the name box.
    ''' </summary>
    Private Sub ViewChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        cObjectName.Text = CStr(CType(sender, Braletix.Win.Controls.afGridLookup).EditValue)
    End Sub

    ''' <summary>
    ''' Only a left double-click adds here; the other double-click handlers react to any mouse
    ''' button.
    ''' </summary>
    Private Sub cMasterFields_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cMasterFields.MouseDoubleClick
        If e.Button = Windows.Forms.MouseButtons.Left Then
            AddFromMasterField()
        End If
    End Sub

    Private Sub cSelectedMasterFields_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cSelectedMasterFields.MouseDoubleClick
        RemoveFromSelectedMasterField()
    End Sub

    Private Sub cSelectedChildFields_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cSelectedChildFields.MouseDoubleClick
        RemoveFromSelectedChildField()
    End Sub

    Private Sub cChildFields_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cChildFields.MouseDoubleClick
        AddFromChildField()
    End Sub
End Class
End Namespace
