Namespace Common.MailInterface
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditPersonsFilters
    Inherits Braletix.Win.Forms.afDialog

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.AfFilterBuilder1 = New Braletix.Win.Controls.afFilterBuilder
        Me.SuspendLayout()
        '
        'AfFilterBuilder1
        '
        Me.AfFilterBuilder1.BackColor = System.Drawing.Color.Transparent
        Me.AfFilterBuilder1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AfFilterBuilder1.FilterName = ""
        Me.AfFilterBuilder1.FilterString = ""
        Me.AfFilterBuilder1.Location = New System.Drawing.Point(0, 0)
        Me.AfFilterBuilder1.Name = "AfFilterBuilder1"
        Me.AfFilterBuilder1.Size = New System.Drawing.Size(605, 374)
        Me.AfFilterBuilder1.TabIndex = 0
        Me.AfFilterBuilder1.ViewName = "atbv_CRM_Persons"
        '
        'EditPersonsFilters
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(605, 374)
        Me.Controls.Add(Me.AfFilterBuilder1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "EditPersonsFilters"
        Me.Text = "EditPersonsFilters"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents AfFilterBuilder1 As Braletix.Win.Controls.afFilterBuilder
End Class
End Namespace
