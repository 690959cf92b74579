' Provides a DevExpress combo box repository item whose list entries are loaded from a data view
' described by an afRecordSource. The shared constructor registers the editor under
' CustomPopupEditName, and EditorTypeName returns that same name, which ties the control type to
' this item. The record source can be assigned directly or as an XML string; the XML is
' deserialized into RecordSource, and the designer smart tag writes it that way. OnLoaded calls
' LoadData, which queries afAccessLayer and fills Items. The where clause of the last load is kept
' so the query runs again only when that clause changes or ForceReloadPopup is set.
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports System.Design
Imports System.ComponentModel
Imports Braletix.Common
Imports Braletix.Common.Data
Imports DevExpress.XtraEditors.Registrator
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.ViewInfo
Imports DevExpress.XtraEditors.Drawing

Namespace Controls.Utils.afComboBox

  <Obsolete("Please replace afComboBoxRepositoryItem with DevExpress-ComboBoxRepositoryItem or afGridLookupEditRepositoryItem")> _
    Public Class afComboBoxRepositoryItem
    Inherits RepositoryItemComboBox

    ''' <summary>
    ''' Created lazily by the RecordSource getter, so reads through that property never see Nothing.
    ''' </summary>
    Private gRecordSource As afRecordSource
    ''' <summary>
    ''' The defaults for PopUpHeight and PopUpWidth become the popup's minimum size in OnLoaded, 450
    ''' by 350 unless changed.
    ''' </summary>
    Private gPopUpHeight As Integer = 350
    Private gPopUpWidth As Integer = 450
    Private gDropDown As DataRow
    ''' <summary>
    ''' Holds the where clause of the last load; it stays Nothing until the first load, and that
    ''' forces the first query.
    ''' </summary>
    Private gPrevWhere As String
    Private gForceReloadPopup As Boolean
    Private gDisplayMember As String
    Private gValueMember As String
    'Collecting XML string from RecordSource Property
    ' this is directly set by DeSerialization process and can be used to set the record source without actual property.
    Private gRecordSourceXML As String

    Public Const CustomPopupEditName As String = "afCombobox"

    ''' <summary>
    ''' Content serialization makes the designer write out the members of the record source instead
    ''' of replacing the object.
    ''' </summary>
    <Category("VelrevanR3"), Editor(GetType(afComboBoxEditorType), GetType(UITypeEditor)), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> Public Property RecordSource() As afRecordSource
      Get
        If gRecordSource Is Nothing Then
          gRecordSource = New afRecordSource
        End If
        Return gRecordSource
      End Get
      Set(ByVal Value As afRecordSource)
        gRecordSource = Value
      End Set
    End Property

    <Category("VelrevanR3")> Public Property PopUpHeight() As Integer
      Get
        Return gPopUpHeight
      End Get
      Set(ByVal Value As Integer)
        gPopUpHeight = Value
      End Set
    End Property

    <Category("VelrevanR3")> Public Property PopUpWidth() As Integer
      Get
        Return gPopUpWidth
      End Get
      Set(ByVal Value As Integer)
        gPopUpWidth = Value
      End Set
    End Property

    <Category("VelrevanR3")> Public Property ForceReloadPopup() As Boolean
      Get
        Return gForceReloadPopup
      End Get
      Set(ByVal Value As Boolean)
        gForceReloadPopup = Value
      End Set
    End Property

    <Category("VelrevanR3")> Public Property DisplayMember() As Object
      Get
        Return gDisplayMember
      End Get
      Set(ByVal Value As Object)
        gDisplayMember = Value
      End Set
    End Property

    <Category("VelrevanR3")> Public Property ValueMember() As Object
      Get
        Return gValueMember
      End Get
      Set(ByVal Value As Object)
        gValueMember = Value
      End Set
    End Property

    <Browsable(False)> Public Property RecordSourceXML() As String
      Get
        ' The getter makes sure gRecordSource exists but returns only the XML string, which stays
        ' Nothing until something sets it.
        If gRecordSource Is Nothing Then
          gRecordSource = New afRecordSource
        End If
        Return gRecordSourceXML
      End Get
      Set(ByVal Value As String)
        gRecordSourceXML = Value
        'Load RecordSource from XML String
        If gRecordSourceXML IsNot Nothing Then
          'first de-serialize the record source and set it as a member
          Dim lXML As afRecordSource = DirectCast(Serialization.DeSerializeObject(gRecordSourceXML, GetType(afRecordSource)), afRecordSource)
          ' Replaces whatever RecordSource held before, so whichever of the two properties is
          ' assigned last wins.
          RecordSource = lXML
        End If
      End Set
    End Property

#Region "Custom editor"

    ''' <summary>
    ''' Runs once before the type is first used, so the editor name is registered before anything
    ''' resolves it.
    ''' </summary>
    Shared Sub New()
      'register the custom popup editor
      RegisterCustomEdit()
    End Sub

    Public Shared Sub RegisterCustomEdit()
      EditorRegistrationInfo.Default.Editors.Add(New EditorClassInfo(CustomPopupEditName, GetType(Braletix.Win.Controls.afComboBox), GetType(afComboBoxRepositoryItem), GetType(ComboBoxViewInfo), New ButtonEditPainter(), True))
    End Sub

    Public Overrides ReadOnly Property EditorTypeName() As String
      Get
        ' Must equal the name used in RegisterCustomEdit, or DevExpress cannot match this item to
        ' its registration.
        Return CustomPopupEditName
      End Get
    End Property

#End Region

    Protected Overrides Sub OnLoaded()
      MyBase.OnLoaded()

      LoadData()
      ' The size is applied after LoadData, and it uses the current PopUpWidth and PopUpHeight.
      PopupFormMinSize = New Size(PopUpWidth, PopUpHeight)
    End Sub

    Public Function LoadRecordSourceFromXML() As afRecordSource
      If RecordSourceXML Is Nothing Then
        If RecordSource IsNot Nothing Then
          Return RecordSource
        End If
        Return Nothing
      Else
        'first de-serialize the record source and return it
        Dim lXML As afRecordSource = DirectCast(Serialization.DeSerializeObject(RecordSourceXML, GetType(afRecordSource)), afRecordSource)
        Return lXML
      End If
    End Function

    Public Sub LoadData()
      ' A forced reload needs only a view name. Otherwise a load also needs at least one select
      ' column, plus a where clause that differs from the last one or no previous load. VB treats
      ' Nothing and "" as equal in <>, so the Is Nothing check is what makes the first load
      ' happen. Example: previous "A=1", current "A=1", not forced, so the method exits.
      If gForceReloadPopup AndAlso (Not String.IsNullOrEmpty(RecordSource.ViewName)) Then
        'Load the data always
      ElseIf Not String.IsNullOrEmpty(RecordSource.ViewName) AndAlso RecordSource.SelectColumns.Count > 0 AndAlso ((gPrevWhere <> gRecordSource.WhereClause) Or (gPrevWhere Is Nothing)) Then
        ' Data Source is set and the where clause has changed
      Else
        Exit Sub
      End If

      ' Create a recordsource with where condition applied (WhereCondition can be set in the Table)
      Dim lWhereCondition As String = gRecordSource.WhereClause
      ' Only the settings listed below are copied into the query object; anything else keeps
      ' afRecordSource defaults.
      Dim lTypeSafeRS As New afRecordSource()
      lTypeSafeRS.SelectColumns = gRecordSource.SelectColumns
      lTypeSafeRS.WhereClause = lWhereCondition
      lTypeSafeRS.OrderByColumns = gRecordSource.OrderByColumns
      lTypeSafeRS.GroupByColumns = gRecordSource.GroupByColumns
      lTypeSafeRS.MaxRecords = gRecordSource.MaxRecords
      lTypeSafeRS.ViewName = gRecordSource.ViewName
      lTypeSafeRS.IgnoreDesignTimeMaxRecords = gRecordSource.IgnoreDesignTimeMaxRecords
      lTypeSafeRS.DistinctRows = gRecordSource.DistinctRows

      'Get the popup data-table
      Dim dt As DataTable = afAccessLayer.GetData(lTypeSafeRS)
      'Clear the Item List
      Items.Clear()
      'Fill the item list from the first column
      For Each dr As DataRow In dt.Rows
        ' Only the first column of each row becomes an entry; other selected columns are not
        ' shown.
        Items.Add(dr(0))
      Next
      ' This is recorded only after the fill, so if GetData throws, the old value stays and the
      ' next call tries again.
      gPrevWhere = gRecordSource.WhereClause
    End Sub

  End Class

End Namespace
