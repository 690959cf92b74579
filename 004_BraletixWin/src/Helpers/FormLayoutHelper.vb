Imports Microsoft.Win32

Namespace Helpers
    ''' <summary>
    ''' Keeps a form's position, size and window state in the registry under a key: restored when
    ''' PreserveLayout is called, saved when the form closes.
    ''' </summary>
    Public NotInheritable Class FormLayoutHelper

        ''' <summary>
        ''' Each option adds to the one before it: position, then size, then the maximized state.
        ''' </summary>
        Public Enum LayoutOptions
            Position
            PositionAndSize
            PositionSizeAndWindowState
        End Enum

        ''' <summary>
        ''' Key is appended as a subkey path under the current user's hive.
        ''' </summary>
        Private Const cRegistryRoot As String = "Software\Braletix\FormLayouts\"

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Call this before the form is first shown, since StartPosition is only applied then. Each
        ''' call adds one more FormClosing handler.
        ''' </summary>
        Public Shared Sub PreserveLayout(ByVal Form As Form, ByVal Key As String, ByVal Options As LayoutOptions)
            Restore(Form, Key, Options)
            AddHandler Form.FormClosing, Sub(sender As Object, e As FormClosingEventArgs) Save(Form, Key, Options)
        End Sub

        Private Shared Sub Restore(ByVal Form As Form, ByVal Key As String, ByVal Options As LayoutOptions)
            ' A missing key, as on the first run, leaves the form as designed. A missing value
            ' falls back to the form's current one.
            Using lKey As RegistryKey = Registry.CurrentUser.OpenSubKey(cRegistryRoot & Key)
                If lKey Is Nothing Then Return
                Dim lBounds As New Rectangle(CInt(lKey.GetValue("Left", Form.Left)), CInt(lKey.GetValue("Top", Form.Top)), CInt(lKey.GetValue("Width", Form.Width)), CInt(lKey.GetValue("Height", Form.Height)))
                ' A position off every screen (a screen removed since) is not restored.
                Dim lVisible As Boolean = False
                ' A saved rectangle counts as visible when it overlaps any screen's working area.
                ' For example, (-2000, 100, 800, 600) on one screen at (0, 0, 1920, 1040) overlaps
                ' none, so nothing is restored.
                For Each lScreen As Screen In Screen.AllScreens
                    If lScreen.WorkingArea.IntersectsWith(lBounds) Then lVisible = True
                Next
                If Not lVisible Then Return
                Form.StartPosition = FormStartPosition.Manual
                Form.Location = lBounds.Location
                If Options <> LayoutOptions.Position Then Form.Size = lBounds.Size
                If Options = LayoutOptions.PositionSizeAndWindowState AndAlso CInt(lKey.GetValue("WindowState", 0)) = FormWindowState.Maximized Then
                    Form.WindowState = FormWindowState.Maximized
                End If
            End Using
        End Sub

        Private Shared Sub Save(ByVal Form As Form, ByVal Key As String, ByVal Options As LayoutOptions)
            Using lKey As RegistryKey = Registry.CurrentUser.CreateSubKey(cRegistryRoot & Key)
                ' For a maximized or minimized form, RestoreBounds gives its normal bounds, so
                ' those are saved. All values are written whatever the Options.
                Dim lBounds As Rectangle = If(Form.WindowState = FormWindowState.Normal, Form.Bounds, Form.RestoreBounds)
                lKey.SetValue("Left", lBounds.Left)
                lKey.SetValue("Top", lBounds.Top)
                lKey.SetValue("Width", lBounds.Width)
                lKey.SetValue("Height", lBounds.Height)
                ' A minimized state is stored as Normal, so the form never reopens minimized.
                lKey.SetValue("WindowState", CInt(If(Form.WindowState = FormWindowState.Minimized, FormWindowState.Normal, Form.WindowState)))
            End Using
        End Sub
    End Class
End Namespace
