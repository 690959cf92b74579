' A dialog for browsing PNG icons below an icons root folder, filtering them by name and pixel
' size, and returning the chosen images. When the dialog is shown, the root comes from the
' constructor or, failing that, from the current user's registry, and its subfolders fill a list.
' Picking a subfolder, pressing Enter in the search or max-count box, or switching to large-icon
' view reloads the icons. LoadImages fills the 16- or 24-pixel image list in step with the list
' view, so each item's ImageIndex points at its own image. OK copies the selected images into
' SelectedIcons and records the chosen size in gIconSize.
Imports Braletix.Win.Forms
Imports Braletix.Win.CR3
Imports System.IO
Imports Microsoft.Win32
Imports Braletix.Common

Namespace Controls.Utils.afImageCollection

    Public Class afImageLocator
        Inherits afDialog

        ''' <summary>
        ''' Every subkey built by BuildRegistryPath starts with this root, opened under the current
        ''' user.
        ''' </summary>
        Friend Shared ReadOnly RegistryRoot = "SOFTWARE\Omega AS\VelrevanR3"

        Private gImageList16 As New ImageList
        Private gImageList24 As New ImageList With {.ImageSize = New System.Drawing.Size(24, 24)}
        Private gText As String
        Private gIcons As Collection
        ''' <summary>
        ''' The caller sets this to restrict sizes, and OK overwrites it with the size actually
        ''' picked, so it can be read after the dialog closes.
        ''' </summary>
        Public gIconSize As SupportedIconSizes
        Private gIconsFolder As String
        ''' <summary>
        ''' Starts True so that selection events raised while LoadFolders fills the folder list
        ''' start no image loads. LoadFolders clears it when done.
        ''' </summary>
        Private gLoadingFolder As Boolean = True

        ''' <summary>
        ''' Passing a folder skips the registry lookup, because LoadFolders reads the registry only
        ''' when gIconsFolder is Nothing.
        ''' </summary>
        Sub New(ByVal pIconSize As SupportedIconSizes, ByVal pIconsFolder As String)
            gIconSize = pIconSize
            gIconsFolder = pIconsFolder
            InitializeComponent()
        End Sub


        Sub New(ByVal pIconSize As SupportedIconSizes)
            gIconSize = pIconSize

            ' Dieser Aufruf ist für den Designer erforderlich.
            InitializeComponent()

        End Sub

        ''' <summary>
        ''' Small and Large equal the pixel widths LoadImages tests. All leaves the size choice to
        ''' the user.
        ''' </summary>
        Enum SupportedIconSizes
            All = -1
            Small = 16
            Large = 24
        End Enum

        Public Property SelectedIcons() As Collection
            Get
                ' Created on first use and never cleared here, so each OK adds to the same
                ' collection.
                If gIcons Is Nothing Then gIcons = New Collection
                Return gIcons
            End Get
            Set(ByVal value As Collection)
                gIcons = value
            End Set
        End Property

        Private Overloads Sub cButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cButtonOK.Click
            Dim pStream As IO.Stream = Nothing

            ' Only the image list matching the current radio index was filled, so each item's
            ' ImageIndex is valid in that list alone.
            If cRadioIconSize.SelectedIndex = 0 Then
                For Each itm As ListViewItem In ListView1.SelectedItems
                    SelectedIcons.Add(gImageList16.Images(itm.ImageIndex))
                Next
                gIconSize = SupportedIconSizes.Small
            Else
                gIconSize = SupportedIconSizes.Large
                For Each itm As ListViewItem In ListView1.SelectedItems
                    SelectedIcons.Add(gImageList24.Images(itm.ImageIndex))
                Next
            End If
            If pStream IsNot Nothing Then pStream.Close()

            DialogResult = Windows.Forms.DialogResult.OK
            Close()
        End Sub

        Private Overloads Sub cButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cButtonCancel.Click
            DialogResult = Windows.Forms.DialogResult.Cancel
            Close()
        End Sub

        Private Sub cSearch_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cSearch.KeyUp
            If e.KeyCode = Keys.Enter Then
                ' Enter clears the folder selection and searches the whole root tree.
                cFolderList.SelectedIndex = -1
                LoadImages(Nothing)
            ElseIf e.KeyCode = Keys.Down Then
                ListView1.Focus()
            End If
        End Sub

        Private Sub LabelControl4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelControl4.Click
            Process.Start("http://downloads.example/glyfx-aero-9")
        End Sub

        Private Sub LoadImages(ByVal pFolder As String)

            gText = Text
            Text = gText & " (Loading....)"
            Dim i As Integer = 0

            ListView1.Items.Clear()
            gImageList16.Images.Clear()
            gImageList24.Images.Clear()

            Try
                ' Nothing concatenates as an empty string, so pFolder Nothing searches from the
                ' root. With search text "arrow", the pattern becomes "*arrow*.png".
                Dim vFiles As String() = IO.Directory.GetFiles(gIconsFolder & pFolder, IIf(cSearch.EditValue IsNot Nothing, "*" & cSearch.EditValue & "*.png", "*.png"), SearchOption.AllDirectories)
                For vIndex As Integer = 0 To vFiles.Length - 1
                    ' i counts only added images. With a maximum of 50, the loop stops after 50
                    ' matching icons, not 50 files. i also stays equal to the next image-list
                    ' index handed to Items.Add.
                    If i = cMaxRec.EditValue Then
                        Exit For
                    End If
                    Dim vInfo As New FileInfo(vFiles(vIndex))
                    If IO.File.Exists(vFiles(0)) AndAlso vInfo.Length > 0 Then
                        ' The image read from the file is released at End Using, so the list
                        ' keeps a copy and the file is not held open.
                        Using x As Image = Image.FromFile(vFiles(vIndex))

                            ' A file whose width fits neither the chosen size is skipped, so a
                            ' 32-pixel PNG is never listed.
                            If x.Width = 16 And cRadioIconSize.SelectedIndex = 0 Then
                                gImageList16.Images.Add(New Bitmap(x))
                                ListView1.Items.Add(vInfo.Name, i)
                                i += 1
                            ElseIf x.Width = 24 And cRadioIconSize.SelectedIndex = 1 Then
                                gImageList24.Images.Add(New Bitmap(x))
                                ListView1.Items.Add(vInfo.Name, i)
                                i += 1
                            End If

                        End Using
                    End If
                Next
            Catch ex As Exception
                ' Denied access shows a fixed message and any other error goes to HandleException.
                ' Either way the title is restored afterwards.
                If TypeOf (ex) Is UnauthorizedAccessException Then
                    HandleException("No access to selected or underlying folders.", "Image Locator", False, True)
                Else
                    HandleException(ex)
                End If
            End Try
            Text = gText
        End Sub


        Private Sub RadioGroup1_EditValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cRadioListView.EditValueChanged
            ' Large-icon view reloads the current folder, while list view only changes the
            ' display.
            If sender.SelectedIndex = 0 Then
                ListView1.View = View.LargeIcon
                LoadImages(cFolderList.SelectedItem)
            Else
                ListView1.View = View.List
            End If

        End Sub

        Private Sub ImageLocator_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
            ' Lets the form paint before the folder scan runs.
            Application.DoEvents()

            gText = Text
            LoadFolders()
            cFolderList.SelectedIndex = -1
            Text = gText
            ListView1.SmallImageList = gImageList16
            ListView1.LargeImageList = gImageList24

            ' A fixed size selects the matching radio entry and locks it.
            Select Case gIconSize
                Case SupportedIconSizes.All
                    cRadioIconSize.Enabled = True
                Case SupportedIconSizes.Small
                    cRadioIconSize.SelectedIndex = 0
                    cRadioIconSize.Enabled = False
                Case SupportedIconSizes.Large
                    cRadioIconSize.SelectedIndex = 1
                    cRadioIconSize.Enabled = False
            End Select
        End Sub

        Private Sub ListBoxControl1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cFolderList.SelectedValueChanged
            ' Ignored while LoadFolders is filling the list.
            If Not gLoadingFolder Then LoadImages(cFolderList.SelectedValue)
        End Sub

        Private Sub cMaxRec_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cMaxRec.KeyDown
            If e.KeyCode = Keys.Enter Then LoadImages(Nothing)
        End Sub

        Private Sub LoadFolders()
            If gIconsFolder Is Nothing Then LoadFolderPath()
            gLoadingFolder = True
            ' Only top-level subfolders are listed. LoadImages later searches each one
            ' recursively.
            For Each pSup As String In IO.Directory.GetDirectories(gIconsFolder)
                cFolderList.Items.Add(Path.GetFileName(pSup))
            Next
            gLoadingFolder = False
        End Sub

        Private Sub LoadFolderPath()
            ' CreateSubKey opens or creates the key, and missing values fall back to "false" and
            ' an empty string.
            Using vKey = Registry.CurrentUser.CreateSubKey(BuildRegistryPath("ObjectProperties\Sys.WinClient.CR3Projects"))
                Dim useService As Boolean = Convert.ToBoolean(vKey.GetValue("UseServiceInPath", "false"))
                Dim pPath = vKey.GetValue("SourceControlFolder", String.Empty)

                ' With the flag set, the service name sits between the source folder and the
                ' library path, giving e.g. source\Name\Libraries/CR3 Icons/.
                If useService Then
                    gIconsFolder = String.Join(Path.DirectorySeparatorChar, pPath, UserSession.Service.Name, "Libraries/CR3 Icons/")
                Else
                    gIconsFolder = Path.Combine(pPath, "Libraries/CR3 Icons/")
                End If
            End Using
        End Sub

        Public Shared Function BuildRegistryPath(ByVal pSubKey As String) As String
            Return RegistryRoot & "\" & pSubKey
        End Function

        Private Sub ListView1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseDoubleClick
            ' A double-click acts as OK with the current selection.
            cButtonOK_Click(Nothing, Nothing)
        End Sub

    End Class
End Namespace
