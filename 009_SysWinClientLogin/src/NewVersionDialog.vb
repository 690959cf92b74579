''' <summary>Shown while a new version of the program is downloaded.</summary>
Public Class NewVersionDialog
    Inherits Form

    ''' <summary>
    ''' With the control box off, the title bar has no close button or system menu. The label fills
    ''' the client area and keeps its text centred.
    ''' </summary>
    Public Sub New()
        Me.Text = Application.ProductName
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ControlBox = False
        Me.ClientSize = New Size(320, 70)
        Me.Controls.Add(New Label With {.Text = "Downloading the new version, please wait...", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter})
    End Sub
End Class
