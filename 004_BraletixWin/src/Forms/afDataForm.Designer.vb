Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class afDataForm
    Inherits afForm

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(afDataForm))
        Me.DataNavigator = New Braletix.Win.Controls.afDataNavigatorControl
        Me.cDirtyIndicatorButton = New DevExpress.XtraEditors.SimpleButton
        CType(Me.BarManager, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolBar
        '
        Me.ToolBar.OptionsBar.AllowRename = True
        '
        'MainBar
        '
        Me.MainBar.OptionsBar.MultiLine = True
        Me.MainBar.OptionsBar.UseWholeRow = True
        '
        'DataNavigator
        '
        Me.DataNavigator.DataSource = Nothing
        Me.DataNavigator.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DataNavigator.FilterString = Nothing
        Me.DataNavigator.Location = New System.Drawing.Point(0, 338)
        Me.DataNavigator.Name = "DataNavigator"
        Me.DataNavigator.Size = New System.Drawing.Size(592, 28)
        Me.DataNavigator.TabIndex = 4
        '
        'cDirtyIndicatorButton
        '
        Me.cDirtyIndicatorButton.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.cDirtyIndicatorButton.Image = CType(resources.GetObject("cDirtyIndicatorButton.Image"), System.Drawing.Image)
        Me.cDirtyIndicatorButton.Location = New System.Drawing.Point(12, 55)
        Me.cDirtyIndicatorButton.Name = "cDirtyIndicatorButton"
        Me.cDirtyIndicatorButton.Size = New System.Drawing.Size(20, 20)
        Me.cDirtyIndicatorButton.TabIndex = 6
        Me.cDirtyIndicatorButton.ToolTip = "Save Record"
        '
        'afDataForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(592, 366)
        Me.Controls.Add(Me.cDirtyIndicatorButton)
        Me.Controls.Add(Me.DataNavigator)
        Me.Name = "afDataForm"
        Me.Text = "afDataForm"
        Me.Controls.SetChildIndex(Me.barDockControlTop, 0)
        Me.Controls.SetChildIndex(Me.barDockControlBottom, 0)
        Me.Controls.SetChildIndex(Me.barDockControlRight, 0)
        Me.Controls.SetChildIndex(Me.barDockControlLeft, 0)
        Me.Controls.SetChildIndex(Me.DataNavigator, 0)
        Me.Controls.SetChildIndex(Me.cDirtyIndicatorButton, 0)
        CType(Me.BarManager, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cDirtyIndicatorButton As DevExpress.XtraEditors.SimpleButton
    Public WithEvents DataNavigator As Braletix.Win.Controls.afDataNavigatorControl

End Class
End Namespace
