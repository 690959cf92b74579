' Settings holder for the afGridLookup popup editor, built on the DevExpress popup container item.
' The constructor docks an afGridLookupContainer inside a PopupContainerControl and makes that the
' popup. When the container reports a selection, afLookup_EditValueChanged stores the row,
' re-raises EditValueChangedAf, hides the popup and moves focus. The Popup and CloseUp handlers
' carry the last search text from one opening to the next. The record source is persisted as XML
' through RecordSourceXML, whose setter deserializes it into RecordSource, and the shared
' constructor registers the editor name with DevExpress.
Imports System.ComponentModel
Imports System.Windows.Forms.Design
Imports Braletix.Win.Controls.Utils.afGridLookup

Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Design
Imports DevExpress.XtraEditors.Registrator
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.ViewInfo
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Drawing
Imports Braletix.Common.Data

Namespace Controls.Utils.afGridLookup
''' <summary>
''' The attribute names RegisterCustomEdit as the registration method for this item.
''' </summary>
<UserRepositoryItem("RegisterCustomEdit")> _
    Public Class afGridLookupRepositoryItem
        Inherits RepositoryItemPopupContainerEdit

        ''' <summary>
        ''' Raised after the container reports a selection; e is passed on unchanged from the
        ''' container.
        ''' </summary>
        Public Event EditValueChangedAf(ByVal sender As Object, ByVal e As System.Windows.Forms.ConvertEventArgs)

        Private gLookupContainer As afGridLookupContainer
        Private gDataRow As DataRow
        Dim gPopupContainer As PopupContainerControl
        ''' <summary>
        ''' Search text saved at CloseUp and restored at the next Popup; empty means the next
        ''' opening reloads everything.
        ''' </summary>
        Dim gPreviuosSearchValue As String = ""
        Dim gRecordSource As afRecordSource
        ''' <summary>
        ''' Default popup size is 450 wide by 350 high until these properties are set.
        ''' </summary>
        Private gPopUpHeight As Integer = 350
        Private gPopUpWidth As Integer = 450
        Private gValueMember As String
        Private gDisplayMember As String
        Private gDropDown As DataRow
        Private gRecordSourceXML As String
        Private gGridLookupColWidthCollection As afGridLookupColWidthCollection
        Private gForceReloadPopup As Boolean

        Public Const CustomPopupEditName As String = "afGridLookup"

        <Category("VelrevanR3"), _
  DesignerSerializationVisibility(DesignerSerializationVisibility.Content), _
  Editor(GetType(afGridLookupEditorType), GetType(System.Drawing.Design.UITypeEditor))> _
  Public Property RecordSource() As afRecordSource
            Get
                ' Created lazily, so this getter never returns Nothing, even after Nothing was
                ' assigned.
                If gRecordSource Is Nothing Then
                    gRecordSource = New afRecordSource
                End If

                Return gRecordSource
            End Get
            Set(ByVal Value As afRecordSource)
                gRecordSource = Value
            End Set
        End Property
        ''' <summary>
        ''' Hidden serialized form of the record source; the getter ensures a RecordSource exists
        ''' but returns the stored string, which may be Nothing.
        ''' </summary>
        <Browsable(False)> _
        Public Property RecordSourceXML As String
            Get
                If gRecordSource Is Nothing Then
                    gRecordSource = New afRecordSource
                End If

                Return gRecordSourceXML
            End Get
            Set(value As String)
                gRecordSourceXML = value
                If Not gRecordSourceXML Is Nothing Then
                    ' Assigning XML replaces RecordSource with a newly deserialized object, so the
                    ' XML decides what RecordSource holds after load or after a designer edit.
                    RecordSource = Braletix.Common.Serialization.DeSerializeObject(gRecordSourceXML, GetType(afRecordSource))
                Else
                    ' Assigning Nothing leaves RecordSource unchanged and shows a message naming
                    ' its ViewName.
                    MessageBox.Show("Please notify system administrator: Lookup " & RecordSource.ViewName & " needs to be converted.")
                End If
            End Set
        End Property

        <Category("VelrevanR3")> _
        Public Property PopUpHeight() As Integer
            Get
                Return gPopUpHeight
            End Get
            Set(value As Integer)
                gPopUpHeight = value
                ' Resizes the existing popup at once, so size changes show without waiting for
                ' initialization.
                If Not gPopupContainer Is Nothing Then
                    gPopupContainer.Size = New System.Drawing.Size(Me.PopUpWidth, Me.PopUpHeight)
                End If
            End Set
        End Property
        <Category("VelrevanR3")> _
        Public Property PopUpWidth() As Integer
            Get
                Return gPopUpWidth
            End Get
            Set(value As Integer)
                gPopUpWidth = value

                If Not gPopupContainer Is Nothing Then
                    gPopupContainer.Size = New System.Drawing.Size(Me.PopUpWidth, Me.PopUpHeight)
                End If
            End Set
        End Property
        <Category("VelrevanR3")> _
        Public Property ValueMember() As String
            Get
                Return gValueMember
            End Get
            Set(value As String)
                gValueMember = value
            End Set
        End Property
        ''' <summary>
        ''' Typed Object but stored in a String field, so an assigned value is converted to String
        ''' when stored.
        ''' </summary>
        <Category("VelrevanR3")> _
        Public Property DisplayMember() As Object
            Get
                Return gDisplayMember
            End Get
            Set(value As Object)
                gDisplayMember = value
            End Set
        End Property

        <Browsable(False)> Public ReadOnly Property LookupContainer() As afGridLookupContainer
            Get
                Return gLookupContainer
            End Get
        End Property

        Public Property afGridLookupColWidthCollection() As afGridLookupColWidthCollection
            Get
                Return gGridLookupColWidthCollection
            End Get
            Set(value As afGridLookupColWidthCollection)
                gGridLookupColWidthCollection = value
            End Set
        End Property

        Public Property ForceReloadPopup As Boolean
            Get
                Return gForceReloadPopup
            End Get
            Set(value As Boolean)
                gForceReloadPopup = value
            End Set
        End Property

        ''' <summary>
        ''' Shadowed only to attach DefaultValue Standard, matching the constructor, so the designer
        ''' writes no code for the default style.
        ''' </summary>
        <Category("Behavior"), DefaultValue(TextEditStyles.Standard), Description("Gets or sets whether the text box is visible and enabled.")> _
        Public Shadows Property TextEditStyle As TextEditStyles
            Get
                Return MyBase.TextEditStyle
            End Get
            Set(value As TextEditStyles)
                MyBase.TextEditStyle = value
            End Set
        End Property


        ''' <summary>
        ''' Runs once, before the first instance, so the editor name is registered before any
        ''' control asks for it.
        ''' </summary>
        Shared Sub New()
            RegisterCustomEdit()
        End Sub
        Sub New()
            MyBase.New()
            Me.TextEditStyle = TextEditStyles.Standard
            ' The container is given this item and is docked to fill the popup panel.
            gLookupContainer = New afGridLookupContainer(Me)
            gPopupContainer = New PopupContainerControl()
            gLookupContainer.Dock = DockStyle.Fill
            gPopupContainer.Controls.Add(gLookupContainer)
            AddHandler gLookupContainer.EditValueChangedAf, AddressOf afLookup_EditValueChanged
            ' DevExpress shows this panel as the dropdown.
            Me.PopupControl = gPopupContainer
        End Sub

        ''' <summary>
        ''' Returns a new deserialized record source when XML is stored; otherwise it falls back to
        ''' the live RecordSource, which the getter creates if missing.
        ''' </summary>
        Public Function LoadRecordSourceFromXML() As afRecordSource
            If RecordSourceXML Is Nothing Then
                If Not RecordSource Is Nothing Then Return RecordSource
                Return Nothing
            End If
            Return Braletix.Common.Serialization.DeSerializeObject(Me.RecordSourceXML, GetType(afRecordSource))
        End Function

        Public Shared Sub RegisterCustomEdit()
            ' Pairs the name "afGridLookup" with the control type, this item type, the popup
            ' container view info and a button painter.
            EditorRegistrationInfo.Default.Editors.Add(New EditorClassInfo(CustomPopupEditName, _
                        GetType(Controls.afGridLookup), GetType(afGridLookupRepositoryItem), _
                        GetType(PopupContainerEditViewInfo), New ButtonEditPainter, True))
        End Sub

        ''' <summary>
        ''' Must match the name registered in RegisterCustomEdit so DevExpress finds this item for
        ''' the editor.
        ''' </summary>
        Public Overrides ReadOnly Property EditorTypeName() As String
            Get
                Return CustomPopupEditName
            End Get
        End Property

        Public Overrides Sub BeginInit()
            MyBase.BeginInit()
            ' The stored size is applied again when initialization begins and after load,
            ' whichever order the properties were set in.
            gPopupContainer.Size = New System.Drawing.Size(Me.PopUpWidth, Me.PopUpHeight)
        End Sub
        Protected Overrides Sub OnLoaded()
            MyBase.OnLoaded()
            gPopupContainer.Size = New System.Drawing.Size(Me.PopUpWidth, Me.PopUpHeight)
        End Sub

        ''' <summary>
        ''' Order: store the row, notify listeners, close the popup, then move focus. The popup is
        ''' hidden only when it is attached to an edit, and focus goes to the parent of the last
        ''' control that changed value unless that control's type name is TreeList.
        ''' </summary>
        Protected Sub afLookup_EditValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ConvertEventArgs)
            gDataRow = e.Value
            RaiseEvent EditValueChangedAf(sender, e)
            If Not Me.PopupControl Is Nothing AndAlso Not Me.PopupControl.OwnerEdit Is Nothing Then
                Me.PopupControl.Parent.Hide()
            End If
            If Not gParent Is Nothing Then
                If StrComp(gParent.GetType.Name, "TreeList") <> 0 Then
                    gParent.Parent.Focus()
                End If
            End If
        End Sub
        ''' <summary>
        ''' Forces a reload with the flag True, as when no search text is kept.
        ''' </summary>
        Public Sub ReloadContainer()
            gLookupContainer.ReloadData(True)
        End Sub

        ''' <summary>
        ''' Last sender of EditValueChanged; it stays Nothing until the first change, and until then
        ''' the focus move is skipped.
        ''' </summary>
        Private gParent As Control
        Private Sub afGridLookupRepositoryItem_EditValueChanged(sender As System.Object, e As System.EventArgs) Handles Me.EditValueChanged
            gParent = sender
        End Sub
        ''' <summary>
        ''' Handles CloseUp despite its name and keeps the container's current search text for the
        ''' next opening.
        ''' </summary>
        Private Sub afGridLookupRepositoryItem_Leave(sender As Object, e As System.EventArgs) Handles Me.CloseUp
            gPreviuosSearchValue = gLookupContainer.PreviousSearch
        End Sub
        ''' <summary>
        ''' With kept search text, the text is restored and the reload uses False; otherwise the
        ''' reload uses True.
        ''' </summary>
        Private Sub afGridLookupRepositoryItem_Popup(sender As Object, e As System.EventArgs) Handles Me.Popup
            If gPreviuosSearchValue <> "" Then
                gLookupContainer.SetSearchValue(gPreviuosSearchValue)
                gLookupContainer.ReloadData(False)
            Else
                gLookupContainer.ReloadData(True)
            End If
        End Sub
    End Class

End Namespace
