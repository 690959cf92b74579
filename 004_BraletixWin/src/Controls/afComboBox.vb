Imports System.ComponentModel

Namespace Controls
    ''' <summary>
    ''' A ComboBoxEdit whose items are read through a record source (afComboBoxRepositoryItem).
    ''' </summary>
    Public Class afComboBox
        Inherits DevExpress.XtraEditors.ComboBoxEdit

        ''' <summary>
        ''' The shared constructor registers the custom repository item once, before the first
        ''' afComboBox exists, so the editor name returned below can be resolved.
        ''' </summary>
        Shared Sub New()
            Utils.afComboBox.afComboBoxRepositoryItem.RegisterCustomEdit()
        End Sub

        Public Sub New()
            MyBase.New()
        End Sub

        Public Overrides ReadOnly Property EditorTypeName() As String
            Get
                Return Utils.afComboBox.afComboBoxRepositoryItem.CustomPopupEditName
            End Get
        End Property

        ''' <summary>
        ''' Content serialization makes the designer write the item's own settings rather than an
        ''' object reference. TryCast gives Nothing when the base Properties is of another type.
        ''' </summary>
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        Public Shadows ReadOnly Property Properties() As Utils.afComboBox.afComboBoxRepositoryItem
            Get
                Return TryCast(MyBase.Properties, Utils.afComboBox.afComboBoxRepositoryItem)
            End Get
        End Property
    End Class
End Namespace
