' Adds a design-time smart tag to an ImageCollection subclass that opens an icon picker and
' appends the chosen icons. The designer supplies one action list. Its Search for Icon item calls
' ShowImageLoader, which picks a size filter from the collection's first image and shows the
' afImageLocator dialog. On OK it sets ImageSize from the dialog's gIconSize before adding the
' selected icons.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Collections.Generic
Imports System.ComponentModel.Design
Imports DevExpress.Utils

Namespace Controls

	''' <summary>
	''' The Designer attribute attaches afImageCollectionDesigner, so the design surface offers its
	''' action list for this component.
	''' </summary>
	<Designer(GetType(Utils.afImageCollection.afImageCollectionDesigner))> _
	Public Class afImageCollection
		Inherits ImageCollection

	End Class
End Namespace

Namespace Controls.Utils.afImageCollection
	Public Class afImageCollectionDesigner
		Inherits ComponentDesigner


        Public Overrides ReadOnly Property ActionLists() As DesignerActionListCollection
            Get
                Dim listCollection As New DesignerActionListCollection()
                ' Passes the designed component on, so the action methods act on that
                ' ImageCollection.
                listCollection.Add(New afImageCollectionDesignerActionList(Component))
                Return listCollection
            End Get
        End Property
    End Class
    Public Class afImageCollectionDesignerActionList
        Inherits DesignerActionList

        Public Sub New(ByVal component As IComponent)
            MyBase.New(component)
            ' With AutoShow off, the smart-tag panel does not open by itself when the component is
            ' added.
            AutoShow = False
        End Sub


        ''' <summary>Returns the collection of DesignerActionItem objects contained in the list.</summary>
        Public Overrides Function GetSortedActionItems() As DesignerActionItemCollection
            Dim item As New DesignerActionItemCollection()
            ' Method names are given as strings and resolved by name on this list, so renaming
            ' ShowImageLoader or Browse needs these strings changed too.
            item.Add(New DesignerActionMethodItem(Me, "ShowImageLoader", "Search for Icon"))
            item.Add(New DesignerActionMethodItem(Me, "Browse", "Browser for Icon"))
            Return item

        End Function
        Private Sub ShowImageLoader()
            Dim imgLoader As afImageLocator = Nothing

            ' An empty collection has no size to match, so all supported icon sizes are offered.
            If CType(Me.Component, ImageCollection).Images.Count = 0 Then
                ' Set the Image Locator so that it can get an image of any supported size
                imgLoader = New afImageLocator(afImageLocator.SupportedIconSizes.All)
            Else
                ' let's see if we can infer the size from the contained images in the collection
                If CType(Component, ImageCollection).Images(0).Size.Height = 16 Then
                    ' Only the first image's height is checked: 16 selects small icons, 24 selects
                    ' large, and width is ignored.
                    imgLoader = New afImageLocator(afImageLocator.SupportedIconSizes.Small)
                ElseIf CType(Component, ImageCollection).Images(0).Size.Height = 24 Then
                    imgLoader = New afImageLocator(afImageLocator.SupportedIconSizes.Large)
                Else
                    ' Any other height leaves imgLoader as Nothing, so no dialog opens.
                    MessageBox.Show("We only support 16 and 24 icons")
                End If
            End If

            ' ImageSize is set from gIconSize before adding icons, so the collection size matches
            ' the pick; a gIconSize of 24, for example, gives 24x24.
            If Not imgLoader Is Nothing AndAlso imgLoader.ShowDialog() = DialogResult.OK Then

                ' Set the image size so that it matches the selected img size
                CType(Me.Component, ImageCollection).ImageSize = New Size(imgLoader.gIconSize, imgLoader.gIconSize)

                ' If SelectedIcons is Nothing after OK, nothing is added, but ImageSize has
                ' already changed.
                If Not imgLoader.SelectedIcons Is Nothing Then CType(Me.Component, ImageCollection).Images.AddRange(imgLoader.SelectedIcons)

            End If
        End Sub

        Public Sub Browse()

        End Sub
    End Class
End Namespace
