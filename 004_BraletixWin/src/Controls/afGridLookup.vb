' A popup-container editor exposes its settings as an afGridLookupRepositoryItem and re-raises
' that item's EditValueChangedAf event as its own. The shared constructor runs RegisterCustomEdit
' once, before any instance is built. The second namespace holds a serializable field-name/width
' pair and a collection of those pairs. The collection refuses a second entry with the same
' FieldName on every Add path.
Imports Braletix.Win.Controls.Utils
Imports System.ComponentModel
Imports DevExpress.XtraEditors.Controls

Namespace Controls
<Designer(GetType(Utils.afGridLookup.afGridLookupSmartTagDesigner))> _
Public Class afGridLookup
  Inherits DevExpress.XtraEditors.PopupContainerEdit
  Public Event EditValueChangedAf(ByVal sender As Object, ByVal e As System.Windows.Forms.ConvertEventArgs)


  <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
  Public Shadows ReadOnly Property Properties() As Utils.afGridLookup.afGridLookupRepositoryItem
    Get
      ' Returns Nothing when the underlying repository item is of another type.
      Return TryCast(MyBase.Properties, Utils.afGridLookup.afGridLookupRepositoryItem)
    End Get
  End Property

  Public Overrides ReadOnly Property EditorTypeName() As String
    Get
      Return "afGridLookup"
    End Get
  End Property


  ''' <summary>
  ''' Runs once per application domain, before the first instance or shared member access, so the
  ''' registration precedes every constructor call.
  ''' </summary>
  Shared Sub New()
    Utils.afGridLookup.afGridLookupRepositoryItem.RegisterCustomEdit()
  End Sub
  Public Sub New()
    Text = Nothing
    ' Because of this handler, subscribers to the editor receive the repository item's event
    ' unchanged, with the item as sender.
    AddHandler Properties.EditValueChangedAf, AddressOf afLookup_EditValueChanged
  End Sub

  Public Sub afLookup_EditValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ConvertEventArgs)
    RaiseEvent EditValueChangedAf(sender, e)
  End Sub
  Private Sub afGridLookup_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.EditValueChanged
  End Sub
  Private Sub afGridLookup_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Popup
  End Sub

  ''' <summary>
  ''' Only stored and returned here; this class does not attach the binding anywhere.
  ''' </summary>
  Private gDataBinding As Windows.Forms.Binding
  <Category("VelrevanR3")> Public Property DataBinding() As Windows.Forms.Binding
    Get
      Return gDataBinding
    End Get
    Set(ByVal value As Windows.Forms.Binding)
      gDataBinding = value
    End Set
  End Property
End Class
End Namespace

Namespace Controls.Utils.afGridLookup
<System.Serializable()> _
Public NotInheritable Class afGridLookupColWidth
  Private vFieldName As String = ""
  Private gWidth As Integer = 0
  <Category("Braletix")> Public Property FieldName() As String
    Get
      Return vFieldName
    End Get
    Set(ByVal Value As String)
      vFieldName = Value
    End Set
  End Property
  ''' <summary>
  ''' Exposed as Double but kept as Integer. CInt rounds halves to even, so 12.5 is stored as 12 and
  ''' 13.5 as 14. The getter then returns the whole number.
  ''' </summary>
  <Category("Braletix"), DefaultValue(0)> Public Property Width() As Double
    Get
      Return gWidth
    End Get
    Set(ByVal Value As Double)
      gWidth = CInt(Value)
    End Set
  End Property
End Class

<System.Serializable()> _
Public NotInheritable Class afGridLookupColWidthCollection
  Inherits CollectionBase

  Default Public Property Item(ByVal index As Integer) As afGridLookupColWidth
    Get
      Return CType(List(index), afGridLookupColWidth)
    End Get
    Set(ByVal Value As afGridLookupColWidth)
      List(index) = Value
    End Set
  End Property
  ''' <summary>
  ''' A linear scan that returns the first entry whose FieldName matches, or Nothing when no entry
  ''' matches.
  ''' </summary>
  Default Public ReadOnly Property Item(ByVal FieldName As String) As afGridLookupColWidth
    Get
      Dim afAdapter As afGridLookupColWidth = Nothing
      For Each afAdapter In Me
        If afAdapter.FieldName = FieldName Then
          Return afAdapter
        End If
      Next
      Return Nothing
    End Get
  End Property

  Public Sub New()
  End Sub

  ''' <summary>
  ''' Throws when an entry with the same FieldName already exists. Otherwise it returns the new
  ''' zero-based index.
  ''' </summary>
  Public Function Add(ByVal afSelectColumn As afGridLookupColWidth) As Integer
    If (Me.Contains(afSelectColumn.FieldName)) Then
      Throw New Exception("Column already exists in the collection")
    End If
    Return List.Add(afSelectColumn)
  End Function
  Public Function Add(ByVal Name As String) As Integer
    Dim afCol As New afGridLookupColWidth
    afCol.FieldName = Name
    Return Add(afCol)
  End Function
  ''' <summary>
  ''' Like the single-name overload, this routes through the checked Add, so duplicates throw here
  ''' too.
  ''' </summary>
  Public Function Add(ByVal FieldName As String, ByVal Width As Integer) As Integer
    Dim afCol As New afGridLookupColWidth
    afCol.FieldName = FieldName
    afCol.Width = Width
    Return Add(afCol)
  End Function
  ''' <summary>
  ''' There is no rollback. For {"A","B","A"}, A and B stay in the collection and then the third Add
  ''' throws.
  ''' </summary>
  Public Sub AddRange(ByVal FieldName() As String)
    Dim this As afGridLookupColWidth
    For Each s As String In FieldName
      this = New afGridLookupColWidth
      this.FieldName = s
      Add(this)
    Next
  End Sub
  ''' <summary>
  ''' Removes by object reference, not by FieldName.
  ''' </summary>
  Public Sub Remove(ByVal afSelectColumn As afGridLookupColWidth)
    List.Remove(afSelectColumn)
  End Sub
  Public Function Contains(ByVal FieldName As String) As Boolean
    Dim afAdapter As afGridLookupColWidth = Nothing
    For Each afAdapter In Me
      If afAdapter.FieldName = FieldName Then
        Return True
      End If
    Next
    Return False
  End Function

End Class

End Namespace
