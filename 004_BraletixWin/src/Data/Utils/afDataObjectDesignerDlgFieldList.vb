' Provides a design-time dialog that lists the columns of an afDataObject's record source and
' inserts a DevExpress label and matching editor for each selected column into a chosen container
' on the form being designed. On load, GetFields fills the field list and LoadTargetDropDown fills
' the target list from the components of the designer host found through the data object's site.
' The insert button passes the chosen container to AddControls, which lays out one row per
' selected field inside a designer transaction. AddToParentControl creates and binds each pair,
' and GetUniqueControlName picks free component names.
Imports DevExpress.XtraEditors

Namespace Data.Utils
Public Class afDataObjectDesignerDlgFieldList
    ''' <summary>
    ''' Pairs the caption shown in the target list with the container object that new controls are
    ''' added to.
    ''' </summary>
    Public Class TargetItem
        Private gDisplay As String
        Private gValue As Object
        Public ReadOnly Property Display() As String
            Get
                Return gDisplay
            End Get
        End Property
        Public ReadOnly Property Value() As Object
            Get
                Return gValue
            End Get
        End Property
        Public Sub New(ByVal Display As String, ByVal Value As Object)
            gDisplay = Display
            gValue = Value
        End Sub
    End Class
    ''' <summary>
    ''' The data object must already be sited in a designer whose container is an IDesignerHost,
    ''' because every other method reaches the host through gBindingSource.Site.Container.
    ''' </summary>
    Public Sub New(ByRef pBindingSource As afDataObject)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        gBindingSource = pBindingSource
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub afDataObjectDesignerDlgFieldList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call GetFields()
        Call LoadTargetDropDown()
    End Sub
    Private Sub cInsertControlsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cInsertControlsButton.Click
        Try
            Dim vHost As System.ComponentModel.Design.IDesignerHost
            vHost = CType(gBindingSource.Site.Container, System.ComponentModel.Design.IDesignerHost)

            ' Nothing is inserted when there is no host or the designer is still loading; any
            ' failure is reported in a message box prefixed with the dialog's name.
            If Not vHost Is Nothing AndAlso Not vHost.Loading Then
                Dim vParentControl As Control = CType(vHost.Container.Components(0), Control)
                For Each c As Object In vHost.Container.Components
                    If TypeOf (c) Is SplitContainer Then
                        If CType(c, SplitContainer).Name = "SplitContainer" Then
                            vParentControl = CType(c, SplitContainer).Panel1
                            Exit For
                        End If
                    End If
                Next
                ' The selected TargetItem's Value is the container object that becomes the parent
                ' of the new controls.
                Call AddControls(vHost, CType(cTarget.SelectedItem, TargetItem).Value)
            End If

        Catch ex As Exception
            XtraMessageBox.Show("afDataObjectDesignerDlgFieldList: " & ex.Message)
        End Try
    End Sub
    Private Sub LoadTargetDropDown()
        Dim c As Object
        Dim vHost As System.ComponentModel.Design.IDesignerHost
        vHost = CType(gBindingSource.Site.Container, System.ComponentModel.Design.IDesignerHost)


        ' Component 0 of the designer container is treated as the root form and is always the
        ' first target.
        cTarget.Items.Add(New TargetItem("Form", vHost.Container.Components(0)))
        cTarget.SelectedIndex = 0
        For Each c In vHost.Container.Components
            If TypeOf (c) Is SplitContainer Then
                cTarget.Items.Add(New TargetItem(CType(c, SplitContainer).Name, CType(c, SplitContainer).Panel1))
                ' Only standard SplitContainers move the selection, so the last one found becomes
                ' the default target, and new controls go into its Panel1.
                cTarget.SelectedIndex = cTarget.Items.Count - 1
            ElseIf TypeOf (c) Is DevExpress.XtraEditors.SplitContainerControl Then
                cTarget.Items.Add(New TargetItem(CType(c, DevExpress.XtraEditors.SplitContainerControl).Name, CType(c, DevExpress.XtraEditors.SplitContainerControl).Panel1))
            ElseIf TypeOf (c) Is TabPage Then
                cTarget.Items.Add(New TargetItem(CType(c, TabPage).Name, c))
            ElseIf TypeOf (c) Is DevExpress.XtraTab.XtraTabPage Then
                cTarget.Items.Add(New TargetItem(CType(c, DevExpress.XtraTab.XtraTabPage).Name, c))
            ElseIf TypeOf (c) Is GroupBox Then
                cTarget.Items.Add(New TargetItem(CType(c, GroupBox).Name, c))
            ElseIf TypeOf (c) Is Panel Then
                cTarget.Items.Add(New TargetItem(CType(c, Panel).Name, c))
            ElseIf TypeOf (c) Is DevExpress.XtraEditors.PanelControl Then
                cTarget.Items.Add(New TargetItem(CType(c, DevExpress.XtraEditors.PanelControl).Name, c))
            ElseIf TypeOf (c) Is DevExpress.XtraEditors.GroupControl Then
                cTarget.Items.Add(New TargetItem(CType(c, DevExpress.XtraEditors.GroupControl).Name, c))
            End If
        Next

    End Sub

    Private Sub cDoneButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cDoneButton.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Shows each column by its alias when it has a non-empty one, otherwise by its name;
    ''' AddToParentControl matches on this same string to find the column again.
    ''' </summary>
    Private Sub GetFields()
        Dim vColumns As Braletix.Common.Data.Columns.afSelectColumnCollection = gBindingSource.RecordSource.SelectColumns

        For Each vColumn As Braletix.Common.Data.Columns.afSelectColumn In vColumns
            If vColumn.FieldAlias IsNot Nothing AndAlso vColumn.FieldAlias <> "" Then
                cFieldList.Items.Add(vColumn.FieldAlias)
            Else
                cFieldList.Items.Add(vColumn.Name)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Places selected fields in a column of rows 26 pixels apart, with the position taken from the
    ''' two track bars.
    ''' </summary>
    Private Sub AddControls(ByRef pHost As System.ComponentModel.Design.IDesignerHost, ByVal pParentControl As Control)
        Const cRowGap As Integer = 26

        Dim vControl As System.ComponentModel.Component = Nothing
        Dim vLabelX As Integer, vLabelY As Integer
        Dim vNewLabelX As Integer = 10
        Dim vNewLabelY As Integer = 33
        Dim vControlX As Integer = 115
        Dim vControlY As Integer = 30

        ' Each step of the X track bar moves the layout 240 pixels right; for example, a value of
        ' 1 puts labels at 250 and editors at 335.
        vNewLabelX = 10 + (cTrackBarX.Value * 240)
        vControlX = vNewLabelX + 85


        ' The Y track bar is inverted, so higher values place rows nearer the top; a value of 10
        ' gives label Y 13 and editor Y 10, and the next row gives 39 and 36.
        vNewLabelY = 13 + ((10 - cTrackBarY.Value) * cRowGap)
        vControlY = vNewLabelY - 3

        With cFieldList.SelectedIndices
            ' All components created for this click share one designer transaction, so they form
            ' one undo unit.
            Using vTransaction As ComponentModel.Design.DesignerTransaction = pHost.CreateTransaction("Creating new controls")
                For Each vIndex As Integer In cFieldList.SelectedIndices
                    Call AddToParentControl(pParentControl, cFieldList.Items(vIndex).ToString, vNewLabelX, vNewLabelY, vControlX, vControlY)
                    vNewLabelY += cRowGap
                    vControlY += cRowGap
                Next
                vTransaction.Commit()
            End Using
            ' Inserted fields are removed from the list after the commit; iterating backwards
            ' keeps the indices still to be visited valid while items are removed.
            For vIndex As Integer = cFieldList.Items.Count - 1 To 0 Step -1
                If cFieldList.SelectedItems.Contains(cFieldList.Items(vIndex)) Then
                    cFieldList.Items.RemoveAt(vIndex)
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Creates one label and one editor for the column whose display name equals pName; if no
    ''' column matches, nothing is created.
    ''' </summary>
    Private Sub AddToParentControl(ByVal pParentControl As Control, ByVal pName As String, ByVal pLabelX As Integer, ByVal pLabelY As Integer, ByVal pControlX As Integer, ByVal pControlY As Integer)
        Dim vControl As Control
        Dim vControlName As String
        Dim vLabelText As String
        Dim vHost As System.ComponentModel.Design.IDesignerHost
        vHost = CType(gBindingSource.Site.Container, System.ComponentModel.Design.IDesignerHost)
        Dim vLabel As New DevExpress.XtraEditors.LabelControl
        Dim vLabelDesigner As ComponentModel.Design.IComponentInitializer = Nothing
        Dim vDesigner As ComponentModel.Design.IComponentInitializer = Nothing

        vControlName = pName

        ' The X positions are recomputed from the track bar with the same formula as the caller,
        ' while the Y positions passed in are kept.
        pLabelX = 10 + (cTrackBarX.Value * 240)
        pControlX = pLabelX + 85
        For Each vColumn As Braletix.Common.Data.Columns.afSelectColumn In gBindingSource.RecordSource.SelectColumns
            If If(String.IsNullOrEmpty(vColumn.FieldAlias), vColumn.Name, vColumn.FieldAlias) = pName Then

                If Not String.IsNullOrEmpty(vColumn.FieldAlias) Then
                    vControlName = vColumn.FieldAlias
                End If

                vLabelText = vControlName
                ' Label names follow the pattern c<field>Label, made unique by
                ' GetUniqueControlName.
                vControlName = Me.GetUniqueControlName("c" & vLabelText & "Label", 0)
                vLabel = CType(vHost.CreateComponent(GetType(DevExpress.XtraEditors.LabelControl)), DevExpress.XtraEditors.LabelControl)
                pParentControl.Controls.Add(vLabel)
                vLabelDesigner = CType(vHost.GetDesigner(vLabel), ComponentModel.Design.IComponentInitializer)
                ' The designer initializes the new component after it is parented, so the text,
                ' alignment, size and position set below are applied after that step.
                vLabelDesigner.InitializeNewComponent(Nothing)
                vLabel.Text = vLabelText & ":"
                vLabel.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
                vLabel.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
                vLabel.Width = 80
                vLabel.Left = pLabelX
                vLabel.Top = pLabelY
                ' The label is named through its site, which renames the component in the
                ' designer.
                vLabel.Site.Name = vControlName

                vControlName = Me.GetUniqueControlName("c" & vLabelText, 0)

                ' Editor type follows the column's DbType: DateTime gives a DateEdit, Boolean a
                ' CheckEdit, String with Size -1 a MemoEdit, and all else a TextEdit.
                Select Case vColumn.DataType
                    Case DbType.DateTime
                        vControl = CType(vHost.CreateComponent(GetType(DevExpress.XtraEditors.DateEdit)), DevExpress.XtraEditors.DateEdit)
                    Case DbType.Boolean
                        vControl = CType(vHost.CreateComponent(GetType(DevExpress.XtraEditors.CheckEdit)), DevExpress.XtraEditors.CheckEdit)
                    Case DbType.String
                        If vColumn.Size = -1 Then
                            vControl = CType(vHost.CreateComponent(GetType(DevExpress.XtraEditors.MemoEdit)), DevExpress.XtraEditors.MemoEdit)
                        Else
                            vControl = CType(vHost.CreateComponent(GetType(DevExpress.XtraEditors.TextEdit)), DevExpress.XtraEditors.TextEdit)
                        End If
                    Case Else
                        vControl = CType(vHost.CreateComponent(GetType(DevExpress.XtraEditors.TextEdit)), DevExpress.XtraEditors.TextEdit)
                End Select

                pParentControl.Controls.Add(vControl)
                vDesigner = CType(vHost.GetDesigner(vControl), ComponentModel.Design.IComponentInitializer)
                vDesigner.InitializeNewComponent(Nothing)

                ' Sizes are set after designer initialization: CheckEdit is 30 wide with no
                ' caption, DateEdit is 85, the memo is 150 by 72, and other editors are 150.
                Select Case vColumn.DataType
                    Case DbType.Boolean
                        With CType(vControl, DevExpress.XtraEditors.CheckEdit)
                            .Properties.Caption = ""
                        End With
                        vControl.Width = 30
                    Case DbType.DateTime
                        With CType(vControl, DevExpress.XtraEditors.DateEdit)
                            .Width = 85
                            ' Display format, edit format and edit mask all use the same
                            ' gDateFormat pattern.
                            .Properties.DisplayFormat.FormatString = gDateFormat
                            .Properties.EditFormat.FormatString = gDateFormat
                            .Properties.EditMask = gDateFormat
                        End With
                    Case DbType.String
                        If vColumn.Size = -1 Then
                            vControl.Width = 150
                            vControl.Height = 72
                        Else
                            vControl.Width = 150
                        End If
                    Case Else
                        vControl.Width = 150
                End Select

                ' TextEdit-type editors show the bracketed field name, for example [Name], as
                ' their design-time value.
                If TypeOf (vControl) Is DevExpress.XtraEditors.TextEdit Then
                    CType(vControl, DevExpress.XtraEditors.TextEdit).EditValue = "[" & vLabelText & "]"
                End If
                ' EditValue is bound to the data object using the display name (the alias when
                ' set) as the data member.
                vControl.DataBindings.Add("EditValue", gBindingSource, vLabelText)

                vControl.Left = pControlX
                vControl.Top = pControlY
                vControl.Site.Name = vControlName
                ' Only the first column with a matching display name is used.
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Tries the suggested name, then the name with 1, 2 and so on appended, recursing until it
    ''' finds a name that is free.
    ''' </summary>
    Private Function GetUniqueControlName(ByVal pSuggestedName As String, ByVal vNumber As Integer) As String
        Dim vTempName As String
        Dim vParentControl As Control
        Dim vHost As System.ComponentModel.Design.IDesignerHost
        vHost = CType(gBindingSource.Site.Container, System.ComponentModel.Design.IDesignerHost)
        vParentControl = CType(vHost.Container.Components(0), Control)

        vTempName = pSuggestedName + IIf(vNumber = 0, "", vNumber.ToString)
        ' Existing names are searched recursively from the root form (component 0), not only
        ' within the target container.
        If vParentControl.Controls.Find(vTempName, True).Length > 0 Then
            vTempName = Me.GetUniqueControlName(pSuggestedName, vNumber + 1)
        ElseIf vTempName.Equals("cType", StringComparison.InvariantCultureIgnoreCase) Then
            vTempName = Me.GetUniqueControlName(pSuggestedName, vNumber + 1)
        End If
        Return vTempName
    End Function
    ''' <summary>
    ''' Holds the data object being designed; it is set in the constructor and read by every method.
    ''' </summary>
    Private gBindingSource As afDataObject
    ''' <summary>
    ''' Date pattern applied to every DateEdit this dialog creates.
    ''' </summary>
    Private Const gDateFormat As String = "dd-MMM-yyyy"
End Class
End Namespace
