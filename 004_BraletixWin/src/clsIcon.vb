''' <summary>
''' The image that stands for a file type: a page with the extension written on it.
''' </summary>
Public NotInheritable Class clsIcon

    Public Enum IconSize
        Large
        Small
    End Enum

    Private Sub New()
    End Sub

    ''' <summary>The icon of files with Extension (with or without the dot).</summary>
    Public Shared Function GetDefaultIcon(ByVal Extension As String, ByVal Size As IconSize, ByVal FileName As String) As Bitmap
        Return Icons.Draw(Extension, If(Size = IconSize.Large, 32, 16))
    End Function
End Class

''' <summary>The images of file types, drawn by the program.</summary>
Public NotInheritable Class Icons

    Private Sub New()
    End Sub

    Public Shared Function GetIconByExtension(ByVal Extension As String, ByVal Large As Boolean) As Image
        Return Draw(Extension, If(Large, 32, 16))
    End Function

    Friend Shared Function Draw(ByVal Extension As String, ByVal Size As Integer) As Bitmap
        Dim lImage As New Bitmap(Size, Size)
        Using g As Graphics = Graphics.FromImage(lImage)
            Dim lPage As New Rectangle(Size \ 8, 0, Size - Size \ 4 - 1, Size - 1)
            g.FillRectangle(Brushes.White, lPage)
            g.DrawRectangle(Pens.Gray, lPage)
            Dim lText As String = If(Extension, "").TrimStart("."c).ToUpperInvariant
            If lText.Length > 4 Then lText = lText.Substring(0, 4)
            Using lFont As New Font(FontFamily.GenericSansSerif, Math.Max(4.0F, Size / 4.5F), FontStyle.Bold, GraphicsUnit.Pixel)
                Dim lFormat As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                g.DrawString(lText, lFont, Brushes.DarkBlue, New RectangleF(0, 0, Size, Size), lFormat)
            End Using
        End Using
        Return lImage
    End Function
End Class
