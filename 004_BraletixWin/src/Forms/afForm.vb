Imports System.ComponentModel
Imports DevExpress.XtraBars

Namespace Forms
    ''' <summary>
    ''' Base of the library's forms: an XtraForm with a BarManager holding a main menu bar and a
    ''' tool bar at the top, the four dock controls, and the names CR3 opened it under.
    ''' </summary>
    Public Class afForm
        Inherits DevExpress.XtraEditors.XtraForm

        ''' <summary>
        ''' Owns the BarManager made in the constructor and is disposed with the form. It is
        ''' separate from any "components" container that derived forms declare.
        ''' </summary>
        Private afComponents As New Container
        ''' <summary>
        ''' These are public WithEvents fields, so forms built on this class can add items to the
        ''' bars and handle their events.
        ''' </summary>
        Public WithEvents BarManager As DevExpress.XtraBars.BarManager
        Public WithEvents MainBar As DevExpress.XtraBars.Bar
        Public WithEvents ToolBar As DevExpress.XtraBars.Bar
        Public WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
        Public WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
        Public WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
        Public WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl

        ''' <summary>
        ''' The project and form names start as empty strings, while CR3TargetName starts as
        ''' Nothing.
        ''' </summary>
        Private gCR3ProjectName As String = ""
        Private gCR3FormName As String = ""
        Private gCR3TargetName As String
        Private gDomainIndependant As Boolean

        Public Sub New()
            MyBase.New()
            BarManager = New DevExpress.XtraBars.BarManager(afComponents)
            MainBar = New DevExpress.XtraBars.Bar
            ToolBar = New DevExpress.XtraBars.Bar
            barDockControlTop = New DevExpress.XtraBars.BarDockControl
            barDockControlBottom = New DevExpress.XtraBars.BarDockControl
            barDockControlLeft = New DevExpress.XtraBars.BarDockControl
            barDockControlRight = New DevExpress.XtraBars.BarDockControl
            ' BeginInit/EndInit and Suspend/ResumeLayout bracket the setup, so the manager and
            ' layout act on the bars only once the setup is complete.
            CType(BarManager, ISupportInitialize).BeginInit()
            SuspendLayout()
            MainBar.BarName = "MainBar"
            MainBar.Text = "Main menu"
            MainBar.DockStyle = BarDockStyle.Top
            ' DockRow 0 and 1 put the main menu above the tool bar, both on the top dock.
            MainBar.DockRow = 0
            ToolBar.BarName = "ToolBar"
            ToolBar.Text = "Tools"
            ToolBar.DockStyle = BarDockStyle.Top
            ToolBar.DockRow = 1
            BarManager.Bars.AddRange(New DevExpress.XtraBars.Bar() {MainBar, ToolBar})
            BarManager.MainMenu = MainBar
            barDockControlTop.Dock = DockStyle.Top
            barDockControlBottom.Dock = DockStyle.Bottom
            barDockControlLeft.Dock = DockStyle.Left
            barDockControlRight.Dock = DockStyle.Right
            BarManager.DockControls.AddRange(New DevExpress.XtraBars.BarDockControl() {barDockControlTop, barDockControlBottom, barDockControlLeft, barDockControlRight})
            ' The dock controls are registered before the manager is bound to the form.
            BarManager.Form = Me
            ' The top dock control is added last, so it docks first and spans the full width; left
            ' and right then fit between top and bottom.
            Controls.Add(barDockControlLeft)
            Controls.Add(barDockControlRight)
            Controls.Add(barDockControlBottom)
            Controls.Add(barDockControlTop)
            CType(BarManager, ISupportInitialize).EndInit()
            ' ResumeLayout(False) resumes layout without forcing an immediate layout pass.
            ResumeLayout(False)
        End Sub

        ''' <summary>The project CR3 opened this form from.</summary>
        <Browsable(False)> Public Property CR3ProjectName() As String
            Get
                Return gCR3ProjectName
            End Get
            Set(ByVal value As String)
                gCR3ProjectName = value
            End Set
        End Property

        ''' <summary>The form name CR3 opened this form under.</summary>
        <Browsable(False)> Public Property CR3FormName() As String
            Get
                Return gCR3FormName
            End Get
            Set(ByVal value As String)
                gCR3FormName = value
            End Set
        End Property

        ''' <summary>The target (record) CR3 opened this form for.</summary>
        <Browsable(False)> Public Property CR3TargetName() As String
            Get
                Return gCR3TargetName
            End Get
            Set(ByVal value As String)
                gCR3TargetName = value
            End Set
        End Property

        ''' <summary>True when the form stays open and unchanged on a domain change.</summary>
        <DefaultValue(False)> Public Property DomainIndependant() As Boolean
            Get
                Return gDomainIndependant
            End Get
            Set(ByVal value As Boolean)
                gDomainIndependant = value
            End Set
        End Property

        ''' <summary>
        ''' The components of the form: those of every "components" container that the form's
        ''' classes declare, then the form's own.
        ''' </summary>
        <Browsable(False)> Public ReadOnly Property ComponentCollection() As List(Of IComponent)
            Get
                ' Each read builds a new list, walking from the runtime type upward and stopping
                ' before afForm, so a plain afForm lists only its own components.
                Dim lList As New List(Of IComponent)
                Dim lType As Type = Me.GetType
                While lType IsNot Nothing AndAlso lType IsNot GetType(afForm)
                    ' DeclaredOnly reads each class's own "components" field, so a field of that
                    ' name is visited once per level. A field that is Nothing or not an IContainer
                    ' is skipped.
                    Dim lField As Reflection.FieldInfo = lType.GetField("components", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.DeclaredOnly)
                    If lField IsNot Nothing AndAlso TypeOf lField.GetValue(Me) Is IContainer Then
                        For Each lComponent As IComponent In CType(lField.GetValue(Me), IContainer).Components
                            ' A component already listed from a more derived level is not added
                            ' again. For example, Form2 inheriting Form1 inheriting afForm gives
                            ' Form2's components, then Form1's, then the BarManager.
                            If Not lList.Contains(lComponent) Then lList.Add(lComponent)
                        Next
                    End If
                    lType = lType.BaseType
                End While
                ' The form's own components come last, added without the duplicate check.
                For Each lComponent As IComponent In afComponents.Components
                    lList.Add(lComponent)
                Next
                Return lList
            End Get
        End Property

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' Disposing afComponents disposes the BarManager it contains.
            If disposing Then afComponents.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Namespace
